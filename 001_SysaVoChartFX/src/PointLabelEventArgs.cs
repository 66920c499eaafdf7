/*
 * Event data for labeling a single data point. It carries the series and point indexes, the axis
 * involved, a replaceable label text and a Handled flag. Both labelChanged and HandledFlag start
 * false.
 */
namespace SysaVo.ChartFX
{
	using System;
	using System.Drawing;

	/// <include file='Doc/PointLabelEventArgs.xml' path='doc/member[@name="T:SysaVo.ChartFX.PointLabelEventArgs"]/*' />
	public sealed class PointLabelEventArgs : EventArgs
	{
		private int m_nSeriesIndex;
		private int m_nPointIndex;
		private Axis m_axis;
		/// <summary>
		/// labelText and labelChanged are internal, so code elsewhere in the assembly can read the
		/// final text and whether it was assigned without going through Label.
		/// </summary>
		internal string labelText;
		internal bool HandledFlag;
		internal bool labelChanged;

		internal PointLabelEventArgs(string label, int series, int point, Axis axis)
		{
			labelText = label;
			m_nSeriesIndex = series;
			m_nPointIndex = point;
			labelChanged = false;
			HandledFlag = false;
			m_axis = axis;
		}

		/// <include file='Doc/PointLabelEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.PointLabelEventArgs.Label"]/*' />
		public string Label
		{
			get
			{
				return labelText;
			}
			// Assigning Label sets labelChanged, even for the current text or null. Assigning
			// Handled does not touch labelChanged, so the two flags are independent.
			set
			{
				labelText = value;
				labelChanged = true;
			}
		}

		/// <include file='Doc/PointLabelEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.PointLabelEventArgs.Series"]/*' />
		public int Series
		{
			get
			{
				return m_nSeriesIndex;
			}
		}

		/// <include file='Doc/PointLabelEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.PointLabelEventArgs.Point"]/*' />
		public int Point
		{
			get
			{
				return m_nPointIndex;
			}
		}

		/// <include file='Doc/PointLabelEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.PointLabelEventArgs.Handled"]/*' />
		public bool Handled
		{
			get
			{
				return HandledFlag;
			}
			set
			{
				HandledFlag = value;
			}
		}

		/// <include file='Doc/PointLabelEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.PointLabelEventArgs.Axis"]/*' />
		public Axis Axis
		{
			get
			{
				return m_axis;
			}
		}
	}
}
