/*
 * Bundles numeric constants named after the C math header macros together with small helper
 * functions. The helpers are instance methods, so a CMathLib object is needed to call them.
 */
using System;

namespace LANTAVIA.Libraries.Core
{
	public class CMathLib
	{
		public const int M_FALSE = 0;
		public const int M_TRUE = 1;

		public const double M_1_PI = 0.31830988618379067154;
		public const double M_2_PI = 0.63661977236758134308;
		public const double M_PI_2 = 1.57079632679489661923;
		public const double M_PI_4 = 0.78539816339744830962;
		public const double M_1_SQRTPI = 0.56418958354775628695;
		public const double M_2_SQRTPI = 1.12837916709551257390;
		public const double M_E = 2.71828182845904523536;
		public const double M_LOG2E = 1.4426950408889634074;
		public const double M_LOG10E = 0.43429448190325182765;
		public const double M_LN2 = 0.69314718055994530942;
		public const double M_LN10 = 2.30258509299404568402;
		public const double M_SQRT2 = 1.41421356237309504880;
		/// <summary>
		/// One divided by the square root of two.
		/// </summary>
		public const double M_SQRT_2 = 0.7071067811865475244;

		public double sqr(double x) { return x * x; }

		public double sign(double x) { if (x > 0) return 1; if (x < 0) return -1; return 0; }

		public double asinh(double x) { return Math.Log(x + Math.Sqrt(x * x + 1)); }

		/// <summary>
		/// Defined only for x of at least 1; below that the square root argument is negative and
		/// Math.Sqrt returns NaN.
		/// </summary>
		public double acosh(double x) { return Math.Log(x + Math.Sqrt(x * x - 1)); }

		/// <summary>
		/// Defined for x strictly between -1 and 1; at 1 the division gives infinity.
		/// </summary>
		public double atanh(double x) { return .5 * Math.Log((1 + x) / (1 - x)); }

		public double deg(double x) { return (x * 180 / Math.PI); }

		public double rad(double x) { return (x * Math.PI / 180); }

		/// <summary>
		/// Rounds halves away from zero, so 2.5 gives 3 and -2.5 gives -3.
		/// </summary>
		public int round(double x)
		{
			if (x >= 0) x = Math.Floor(x + 0.5);
			else x = Math.Ceiling(x - 0.5);

			return (int)x;
		}

		/// <summary>
		/// Adds a half in the direction of the sign and lets the int cast truncate toward zero, so
		/// 2.4 gives 2 and -2.6 gives -3.
		/// </summary>
		public int roundup(double x)
		{
			double add = (x < 0.0) ? -0.5 : +0.5;

			return (int)(x + add);
		}

		/// <summary>
		/// Replaces zero or negative input with 0.0001, so the result never drops below about
		/// -9.21.
		/// </summary>
		public double safelog(double x)
		{
			if (x <= 0) x = 0.0001;

			return Math.Log(x);
		}
	}
}
