using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal sealed partial class ChartDisplayInfo
	{
		/// <summary>
		/// The chart's layout pass, run by PW once the control rectangle is known: the data's
		/// scale, the plot rectangle inside the margins, and the counts of series, points and
		/// clusters the painters walk. The axes' own pass (ScalePass) follows in the paint.
		/// </summary>
		internal void LayoutPlot()
		{
			ChartCore chart = OwnerChart;
			if (chart == null || chart.ade == null || chart.abp == null)
				return;
			m_dwTypeProp = chart.ade.m_dwTypeProp;
			UpdateHorizontalFlag();
			m_bUseXData = HasPointData;
			m_bMultiStacked = chart.F0(null, MultiFlag.Stacked);
			// a change the scan makes is this pass's own: the axes are told nothing (no new paint)
			chart.m_inPaint++;
			try
			{
				if ((m_dwFlags & ScaleFlags.CalcScale) != 0)
				{
					chart.adc.SuspendUpdate();
					chart.abp.UpdateAutoScale();
					chart.adc.ResumeUpdate();
					chart.adc.K7();
					m_dwFlags &= ~ScaleFlags.CalcScale;
				}
				PendingSetProp |= SetPropFlag.SetMarginsMask;
				Size szNear = Size.Empty, szFar = Size.Empty;
				((IDisplayInfo) this).GetMargins(ref szNear, ref szFar);
				m_rcChart = new RECT(m_rcControl.left + szNear.Width, m_rcControl.top + szNear.Height, m_rcControl.right - szFar.Width, m_rcControl.bottom - szFar.Height);
			}
			finally
			{
				chart.m_inPaint--;
			}

			int nSeries = chart.abp.SeriesCount;
			m_nNumMark = MarksInView(chart.adb);
			// the values legend, drawn before the scale pass in an export, lists from the view too
			SetScrollPosition(chart.adb.isScrolling && !m_bUseXData ? (int) (chart.adb.visibleMin - chart.adb.scaledMin) : 0);
			m_nVisibleSeries = 0;
			for (int i = 0; i < nSeries; i++)
				if (chart.F2(i, MultiFlag.NoHidden).Visible)
					m_nVisibleSeries++;

			// Unstacked bars stand side by side in their slot, or one behind another in 3D when
			// the chart clusters them (MarkerPaint.AdvanceCluster walks both counts).
			int nPerMarker = Math.Max(1, chart.ade.DefaultSeries.GetSeriesCount());
			int nClusters = Math.Max(1, m_nVisibleSeries / nPerMarker);
			bool bStacked = chart.ade.m_nStacked != Stacked.None && (m_dwTypeProp & GalleryProp.SupportStacked) != 0;
			bool bSides = (m_dwTypeProp & GalleryProp.Bar) != 0 && (m_dwTypeProp & GalleryProp.NoSideBySide) == 0 && !bStacked && !m_bMultiStacked;
			bool bCluster = chart.Cluster && chart.Chart3D;
			// a surface's series are rows in depth, whatever Cluster says (a pyramid's, without axes,
			// stand in cells of their own)
			m_nDepth = bSides && bCluster || (m_dwTypeProp & (GalleryProp.MultiCluster | GalleryProp.HasAxes)) == (GalleryProp.MultiCluster | GalleryProp.HasAxes) ? nClusters : 1;
			m_nSideBySide = bSides && !bCluster ? nClusters : 1;

			// 3D: the depth the series take; seen at 45 degrees it shifts the back of the plot
			// right and up, so the front face gives up that room.
			m_zDesp = 0;
			m_zMax = 0;
			m_zSig = m_x3DSig = 1;
			m_zWall = 0;
			if (chart.Chart3D && (m_dwTypeProp & GalleryProp.HasAxes) != 0 && (m_dwTypeProp & GalleryProp.No3D) == 0)
			{
				// half a point's slot for each row of depth, at most a quarter of the plot
				int nSlot = Math.Max(1, m_rcChart.Width / Math.Max(1, m_nNumMark));
				m_zMax = DrawingUtils.MultiplyDivide(Math.Min(nSlot * m_nDepth / 2, m_rcChart.Width / 4), chart.abs, 100);
				if (!chart.View3D)
				{
					m_zDesp = (int) (m_zMax * 0.7071);
					m_rcChart.right -= m_zDesp;
					m_rcChart.top += m_zDesp;
				}
			}
			m_xWall = m_rcChart.left;
		}

		/// <summary>
		/// The points in view: all of them, or zoomed those in the view as the scale pass snaps it
		/// (both ends down to whole categories), so the layout before that pass counts them too.
		/// </summary>
		int MarksInView(Axis x)
		{
			if (!x.isScrolling || m_bUseXData)
				return OwnerChart.abp.PointCount;
			return (int) (DrawingUtils.FloorWithTolerance(Math.Abs(x.visibleMax - x.scaledMin)) - DrawingUtils.FloorWithTolerance(Math.Abs(x.visibleMin - x.scaledMin)));
		}

		/// <summary>
		/// The axes' scale pass over the plot rectangle, then what the painters read from it: the
		/// width of a point's slot and the order in which series and points are drawn.
		/// </summary>
		internal void ScalePass(MarkerPaint pm)
		{
			ChartCore chart = OwnerChart;
			chart.m_inPaint++;
			try
			{
				// the panes share the plot the layout has just set (their margin pass came before it)
				Rectangle rPanes = Rectangle.Empty;
				chart.adk.RR(PendingSetProp, ref rPanes, pm.m_gx);
				chart.adc.UpdateScale(pm);
			}
			finally
			{
				chart.m_inPaint--;
			}
			Axis x = chart.adb;
			m_nNumMark = MarksInView(x);
			double dist = m_bUseXData ? (double) (m_bHorizontal ? m_rcChart.Height : m_rcChart.Width) / Math.Max(1, m_nNumMark) : Math.Abs(x.pixelFactor);
			m_xyDist = Math.Max(1, (int) dist);
			m_nRemainder = dist - Math.Floor(dist) > 1e-9 ? 1 : 0;
			SetDrawOrder(pm, 0, Math.Max(0, chart.abp.SeriesCount - 1));
		}
	}
}
