using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public sealed partial class PaneCollection
	{
		/// <summary>
		/// Pane titles are drawn inside the plot, so only the title that is hit answers; the
		/// margin rectangles are not needed for that.
		/// </summary>
		internal IUIObject RT(MarkerPaint paint, Rectangle[] clips)
		{
			foreach (Pane pane in this)
			{
				if (pane.TitleElement == null || pane.PaneWeight == 0)
					continue;
				pane.PaintTitle(paint);
				if (paint.DetectCheck())
					return pane.TitleElement;
			}
			return null;
		}

		/// <summary>
		/// Layout pass: the panes share the plot's length (its width on a horizontal chart, its
		/// height otherwise) by weight. They take nothing from the margins.
		/// </summary>
		internal void RR(SetPropFlag flags, ref Rectangle r, IGraphicsEx gx)
		{
			ChartDisplayInfo di = displayInfo as ChartDisplayInfo;
			if (Count == 0 || di == null)
				return;
			Rectangle rc = (Rectangle) di.m_rcChart;
			LayoutPanes(gx, di.m_bHorizontal ? rc.Width : rc.Height);
		}
	}
}
