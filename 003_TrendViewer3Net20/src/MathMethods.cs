using System;

namespace TrendViewer3.Net20
{
    /// <summary>Static class implementing math methods.</summary>
    internal sealed class MathMethods
    {
        /// <summary>Rounds a value.</summary>
        /// <param name="x">Value to be rounded.</param>
        /// <returns>The rounded number.</returns>
        public int RoundUp(double x)
        {
            double dbl = x < 0 ? -0.5 : 0.5;
            return (int)(x + dbl);
        }
    }
}
