/*
 * Builds a test trend from sine waves, and lifts each sample index by its own share of the y
 * range. The call order matters: SetStartValue and SetSample come first, CalcParam then computes
 * the step, amplitudes and frequencies, and only after that do GetXValue and Execute give usable
 * values.
 */
using System;

namespace LANTAVIA.Libraries.TrendLib
{
	public class CCurveSinusGroup : CCurvePolynom
	{
		private double m_A0, m_A1, m_A2;
		private double m_F1, m_F2, m_F3;
		private double m_O, m_Sample, m_MaxSamples;

		private void Init()
		{
			m_Sample = 0;
			m_A0 = m_A1 = m_A2 = 0;
			m_F1 = m_F2 = m_F3 = 0;
			m_O = 0;
			m_XFirst = 0;
			m_XStep = 0;
		}
		private CCurveSinusGroup() : base() { }
		public CCurveSinusGroup(double xMin, double xMax, double yMin, double yMax) : base(xMin, xMax, yMin, yMax)
		{
			m_MaxSamples = 1;
			Init();
		}
		public CCurveSinusGroup(double xMin, double xMax, double yMin, double yMax, int samples) : base(xMin, xMax, yMin, yMax)
		{
			m_MaxSamples = (double)samples;
			Init();
		}
		public CCurveSinusGroup(CTRange<double> xRange, CTRange<double> yRange) : base(xRange, yRange)
		{
			m_MaxSamples = 1;
			Init();
		}
		public CCurveSinusGroup(CTRange<double> xRange, CTRange<double> yRange, int samples) : base(xRange, yRange)
		{
			m_MaxSamples = (double)samples;
			Init();
		}

		public override void SetStartValue(double value)
		{
			m_XFirst = value;
		}
		public override void SetStartValue(double xActualMin, double xActualMax)
		{
			// Starts two range widths before the actual minimum: a minimum of 10 and a maximum of
			// 20 give 3*10 - 2*20 = -10, which is then raised to the x range minimum.
			m_XFirst = 3.0 * xActualMin - 2.0 * xActualMax;
			double min = m_XRange.GetMin();
			if (m_XFirst < min)
				m_XFirst = min;
		}
		public override void SetSample(int sample)
		{
			// A sample at or above the sample count is ignored, and the previous sample stays in
			// place.
			if (sample < m_MaxSamples) m_Sample = sample;
		}


		public override void CalcParam(int xCount)
		{
			double xDiff = m_XRange.GetDiff();
			double xMax = m_XRange.GetMax();
			// The curve spans three widths from m_XFirst, and the width shrinks when that would
			// pass xMax: start 0, xMax 30 and width 15 become width 10, which gives a step of 0.1
			// for xCount 300.
			if ((m_XFirst + 3.0 * xDiff) > xMax) xDiff = (xMax - m_XFirst) / 3.0;
			m_XStep = 3.0 * xDiff / (double)xCount;

			double yDiff = m_YRange.GetDiff();
			double yMin = m_YRange.GetMin();

			// For sample 0, A2 is 20, A1 is 8, A0 is yDiff/280 and the offset is yMin plus
			// 0.1*yDiff.
			m_A2 = (m_Sample + 2.0) * 10;
			m_A1 = ((m_Sample + 1.0) / 5.0) * 2.0 * m_A2;
			m_A0 = 0.2 * yDiff / (2 * (m_A1 + m_A2));
			m_O = m_A0 * (m_A1 + m_A2) + yMin + m_Sample * yDiff / m_MaxSamples;

			m_F1 = (10.0 + m_Sample * 5.0) / (m_XStep * xCount + 1.0);
			// For sample 0, F2 and F3 are zero, so both shifted sines equal 1 and Execute reduces
			// to a single sine around the offset.
			m_F2 = m_F1 * (m_Sample) / 20.0;
			m_F3 = m_F2 * ((m_Sample * m_Sample) + 10.0) * 5.0;
		}

		public override double Execute(double xValue)
		{
			return m_O + m_A0 * (m_A1 * Math.Sin(m_F1 * xValue) + m_A2 * Math.Sin(m_F2 * xValue + Math.PI / 2) * Math.Sin(m_F3 * xValue + Math.PI / 2));
		}


	}
}
