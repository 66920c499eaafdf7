/*
 * Event data naming a series and a point, with an attributes value; handlers may change all three.
 */
namespace SysaVo.ChartFX
{
	using System;

	public sealed class ConditionalAttributesEventArgs : EventArgs
	{
		private int m_nSeries;
		private int m_nPoint;
		private int m_nAttributes;

		internal ConditionalAttributesEventArgs(int series, int point)
		{
			// Attributes starts at -1 until a handler assigns it, while series and point take the
			// constructor values.
			m_nAttributes = -1;
			m_nSeries = series;
			m_nPoint = point;
		}

		public int Series
		{
			get
			{
				return m_nSeries;
			}
			set
			{
				m_nSeries = value;
			}
		}

		public int Point
		{
			get
			{
				return m_nPoint;
			}
			set
			{
				m_nPoint = value;
			}
		}

		public int Attributes
		{
			get
			{
				return m_nAttributes;
			}
			set
			{
				m_nAttributes = value;
			}
		}
	}
}
