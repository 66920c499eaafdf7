/*
 * Event data that carries only the Axis it was built with, which handlers can read but not
 * replace.
 */
namespace SysaVo.ChartFX
{
	using System;

	public sealed class AxisEventArgs : EventArgs
	{
		private Axis m_axis;

		internal AxisEventArgs(Axis axis)
		{
			m_axis = axis;
		}

		public Axis Axis
		{
			get
			{
				return m_axis;
			}
		}
	}
}
