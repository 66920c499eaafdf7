/*
 * Event data for an axis label. It holds the axis and a label text that handlers may replace, and
 * it records whether they assigned a new one.
 */
namespace SysaVo.ChartFX
{
	using System;

	/// <include file='Doc/AxisLabelEventArgs.xml' path='doc/member[@name="T:SysaVo.ChartFX.AxisLabelEventArgs"]/*' />
	public sealed class AxisLabelEventArgs : EventArgs
	{
		private Axis m_axis;
		internal string labelText;
		internal bool labelChanged;

		internal AxisLabelEventArgs(Axis axis, string label)
		{
			m_axis = axis;
			labelText = label;
			labelChanged = false;
		}

		/// <include file='Doc/AxisLabelEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.AxisLabelEventArgs.Label"]/*' />
		public string Label
		{
			get
			{
				return labelText;
			}
			// Any assignment sets labelChanged, even one that stores the same text or null, so the
			// flag shows that a handler wrote the label, not that the text differs.
			set
			{
				labelText = value;
				labelChanged = true;
			}
		}

		/// <include file='Doc/AxisLabelEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.AxisLabelEventArgs.Axis"]/*' />
		public Axis Axis
		{
			get
			{
				return m_axis;
			}
		}
	}
}
