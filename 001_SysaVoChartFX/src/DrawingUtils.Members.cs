using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal partial class DrawingUtils
	{
		/// <summary>
		/// The margin strips between the control and the chart, indexed by DockArea: Left, Top,
		/// Right and Bottom each run along the chart's side, None is the whole control. The
		/// bottom nHeight pixels of the control are kept out of both.
		/// </summary>
		internal static Rectangle[] SK(ref RECT rcControl, ref RECT rcChart, int nHeight)
		{
			int bottom = rcControl.bottom - nHeight;
			Rectangle[] r = new Rectangle[5];
			r[(int)DockArea.Left] = Rectangle.FromLTRB(rcControl.left, rcChart.top, Math.Max(rcControl.left, rcChart.left), rcChart.bottom);
			r[(int)DockArea.Top] = Rectangle.FromLTRB(rcChart.left, rcControl.top, rcChart.right, Math.Max(rcControl.top, rcChart.top));
			r[(int)DockArea.Right] = Rectangle.FromLTRB(rcChart.right, rcChart.top, Math.Max(rcChart.right, rcControl.right), rcChart.bottom);
			r[(int)DockArea.Bottom] = Rectangle.FromLTRB(rcChart.left, rcChart.bottom, rcChart.right, Math.Max(rcChart.bottom, bottom));
			r[(int)DockArea.None] = Rectangle.FromLTRB(rcControl.left, rcControl.top, rcControl.right, bottom);
			return r;
		}
	}
}
