using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// The page renderer of printing: it lays the frame out for a page, draws the chart into it
	/// and restores the screen layout afterwards (the three steps of FrameBase.LayoutAndPaint).
	/// </summary>
	internal partial class GraphStd
	{
		ChartCore m_chart;

		internal GraphStd(ChartCore chart)
		{
			m_chart = chart;
		}

		/// <summary>
		/// Back to the screen: the lightweight layout of the last page run, then the scales are
		/// recomputed for the control.
		/// </summary>
		internal void ComputeCharts(object gx, LayoutFlag flags)
		{
			m_chart.acx.SetAutoMarginFlag(false);
			m_chart.aea.RecalcLayoutPass(gx as IGraphicsEx, flags);
			m_chart.acx.m_dwFlags |= ScaleFlags.Recalc | ScaleFlags.CalcScale | ScaleFlags.Decimate;
			m_chart.acx.PendingSetProp |= SetPropFlag.SetMarginsMask;
		}

		internal void ComputePage(IGraphicsEx gx, ref Rectangle r, PaintBar paintBar, out LayoutFlag flags, out LayoutFlag flagsLightWeight)
		{
			m_chart.acx.m_dwFlags |= ScaleFlags.Recalc | ScaleFlags.CalcScale | ScaleFlags.Decimate;
			m_chart.acx.PendingSetProp |= SetPropFlag.SetMarginsMask;
			m_chart.aea.ComputeLayoutFlags(gx, ref r, paintBar, out flags, out flagsLightWeight);
			Rectangle rc = m_chart.aea.mainRect;
			m_chart.acx.RenderPendingLayers(gx, false, ref rc, 0);
			// the axes' steps too, which the paging reads before the page is painted
			MarkerPaint pm = new MarkerPaint(m_chart, false, true);
			pm.m_gx = gx;
			m_chart.acx.ScalePass(pm);
		}

		internal void DrawPageFromRatio(IGraphicsEx gx, ref Rectangle r, PaintBar paintBar, LayoutFlag flags)
		{
			m_chart.aea.PaintClientArea(gx, ref r, paintBar, flags);
		}
	}
}
