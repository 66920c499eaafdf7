using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// The scale and layout state of a chart that axes, galleries and painters read: the chart and
	/// control rectangles, pixel origins and signs of both directions, the 3D depth, the visible
	/// series and points. ChartDisplayInfo fills it in.
	/// </summary>
	internal partial class ScaleInfoBase
	{
		internal ScaleFlags m_dwFlags;
		internal RECT m_rcChart;
		internal bool m_bHorizontal;
		internal int m_zDesp;
		internal int m_nNumMark;
		internal GalleryProp m_dwTypeProp;
		internal bool m_bUseXData;
		internal int m_nScrollPos;
		internal int m_nVisibleSeries;
		internal ChartCore m_Container;
		internal int m_nDepth;
		internal int m_nFirstSer;
		internal int m_nLastSer;
		internal int m_xyDist;
		internal RECT m_rcControl;
		internal int m_zMax;
		internal int m_iXsig;
		internal int m_nValidated;
		internal int m_nLogX;
		internal int m_nLogY;
		internal int m_nRemainder;
		internal int m_xyIncre;
		internal int m_zIncre;
		internal int m_nSideBySide;
		internal int m_nFirstVal;
		internal int m_nLastVal;
		internal int m_xyMin;
		internal int m_iSig;
		internal int m_xyXMin;
		internal int m_zWall;
		internal int m_zSig;
		internal int m_x3DSig;
		internal PaneCollection ayg;
		internal bool m_bMultiStacked;
		internal int m_xyMax;
		internal int m_xyXMax;
		internal int m_xWall;

		/// <summary>
		/// Something beside the plot changed (a bar shown or hidden, labels): the scale is
		/// recalculated at the next paint and the chart is told what changed.
		/// </summary>
		internal void Q4(SetPropFlag flags)
		{
			m_dwFlags |= ScaleFlags.Recalc;
			if (m_Container != null)
				m_Container.OnSetProp(flags);
		}

		/// <summary>
		/// The room of the sides named in flags must be measured again before the next paint.
		/// </summary>
		internal void UpdateMargin(SetPropFlag flags)
		{
			m_dwFlags |= ScaleFlags.Recalc;
			if (m_Container != null)
				m_Container.OnSetProp(flags | SetPropFlag.CalcMargins | SetPropFlag.Invalidate);
		}

		/// <summary>
		/// The first paint pass: the control rectangle becomes known, so scale and margins, which
		/// could not be computed before it, are calculated now and the plot rectangle laid out
		/// (ChartDisplayInfo.LayoutPlot); the axes' scale pass follows in the paint.
		/// </summary>
		internal void PW(IGraphicsEx gx, ref Rectangle rc, bool bShowValScale)
		{
			m_rcControl = new RECT(rc.Left, rc.Top, rc.Right, rc.Bottom);
			m_dwFlags |= ScaleFlags.Validate | ScaleFlags.CalcScale | ScaleFlags.Recalc;
			m_dwFlags &= ~ScaleFlags.Decimate;
			ChartDisplayInfo chart = this as ChartDisplayInfo;
			if (chart != null)
				chart.LayoutPlot();
		}

		/// <summary>
		/// The pixel where each axis's minimum lies and the direction values grow from the plot
		/// rectangle: values up and categories to the right, or on a horizontal chart values to
		/// the right and categories up.
		/// </summary>
		internal void SetAxisOrigins()
		{
			if (!m_bHorizontal)
			{
				m_xyMin = m_rcChart.bottom;
				m_xyMax = m_rcChart.top;
				m_iSig = -1;
				m_xyXMin = m_rcChart.left;
				m_xyXMax = m_rcChart.right;
				m_iXsig = 1;
			}
			else
			{
				m_xyMin = m_rcChart.left;
				m_xyMax = m_rcChart.right;
				m_iSig = 1;
				m_xyXMin = m_rcChart.bottom;
				m_xyXMax = m_rcChart.top;
				m_iXsig = -1;
			}
		}

		/// <summary>Without a chart to read data from, the mask is the text.</summary>
		public virtual string GetInfoString(PaintMarkBase pms, string mask, HitType hitType, int nSeriesInfo, int nPointInfo, GetInfoStringFlag flags, object tag)
		{
			return mask ?? string.Empty;
		}

		public virtual Color GetSeriesColor(int series)
		{
			return Color.Empty;
		}

		/// <summary>Without a palette the colour asked for is the colour given.</summary>
		public virtual Color GetElementColor(ElementColor elem, Color color)
		{
			return color;
		}

		public virtual string GetPostBackURL(string sArgs)
		{
			return null;
		}
	}
}
