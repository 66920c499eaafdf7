/*
 * Abstract base that holds the state a gallery's paint pass works from: the graphics wrapper, the
 * current series and point, the 3D projector, pens and brushes, scale and axis data, clip regions
 * and label offsets. Subclasses supply abstract hooks for painting, markers, highlighting and
 * labels. IGalleryType.Paint and IAxisBase.CalculateStep receive an instance, and MultiAxis
 * returns an IAxisBase. The concrete helpers test flag masks, give each series its own marker
 * shape, and find where a segment crosses a horizontal or vertical line.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	public abstract partial class PaintMarkBase
	{
		internal IGraphicsEx m_gx;
		internal int m_nCurSer;
		internal int m_nCurVal;
		internal AttributesBase m_attributesThis;
		internal I3DX m_px3D;
		internal CultureInfo m_cultureInfo;
		internal PaintMarkFlags m_flags;
		internal bool m_bDetecting;
		internal Brush m_brushFill;
		internal Pen m_penBorder;
		internal Pen m_penMarker;
		internal Pen m_penMarkerLeft;
		internal bool m_b3DViewVal;
		internal HighlightModes m_modeHighlight;
		public abstract void EndPaint();
		public abstract void Restore();
		internal int m_nHighlightPoint;
		internal int m_nHighlightSeries;
		public abstract void DrawMarkerAsLegend(int xMarker, int yMarker, int nMarkerSize, int nMarkerHeight, bool bLine);
		internal int m_nFirstSer;
		internal int m_nLastSer;
		internal bool m_bAxis;
		internal GalleryProp m_dwTypeProp;
		internal int m_xyIncre;
		internal int m_xyIndex;
		internal int m_nIndex;
		internal double m_dXValue;
		internal Point3D m_p3DMarker;
		internal int m_zWidth;
		internal Font m_fontLabels;
		public abstract Color DimmedColor(Color clr);
		internal ScaleInfoBase m_scaleInfo;
		internal IData m_data;
		internal int m_nDepth;
		internal int m_nSideBySide;
		internal IHighlightManager m_highlightManager;
		internal int m_nValidated;
		internal Stacked m_nStackedVal;
		internal int m_nDepthVal;
		internal ChartTypeEx m_dwTypeExVal;
		internal MultiFlag m_dwMultiMask;
		internal Axis m_axis;
		internal Axis m_axisX;
		internal int m_nSerie;
		internal int m_nPoint;
		public abstract bool BeginPaint(bool bAxis);
		internal Rectangle m_rcChart;
		internal bool m_bFirst;
		internal int m_nOldSer;
		internal int m_nOldVal;
		internal int m_nFirstVal;
		internal int m_nLastVal;
		internal int m_zIncre;
		internal int m_nCluster;
		internal int m_nSide;
		internal int m_nThisCluster;
		internal int m_xyValue;
		internal Brush m_brushClipped;
		internal int m_nValues;
		internal double m_dxMin;
		internal double m_dxMax;
		internal int m_xyMin;
		internal int m_xyMax;
		internal int m_xyXMin;
		internal int m_xyXMax;
		internal Font m_fontPoint;
		internal DrawText m_udtLabels;
		internal DrawText m_udtLabelsInvert;
		internal Bitmap m_bitmapDetect;
		internal GraphicsEx m_gxUtil;
		public abstract bool DimNonHighlighted(int nSeries, int nPoint, bool bNext);
		public abstract IUIObject GetDefaultUIObject();
		public abstract bool IsHighlighted(int nSeries, int nPoint, bool bNext);
		internal bool m_bConnected;
		public abstract void BeginLoop();
		internal Outside m_nClipped;
		internal Outside m_nOldClipped;
		internal int m_nHidden;
		internal ACCUMFLAG m_nAccumulate;
		internal double m_dAcumMin;
		internal double m_dAcumMax;
		internal double m_dTotalSeries;
		internal MarkerShape m_nOriginalMarkerShape;
		internal bool m_bPaint;
		internal int m_xyDist;
		internal int m_xyWidth;
		internal double m_dTotalValue;
		internal double m_fZero;
		internal double m_dMax;
		internal double m_dMin;
		internal int m_xyZero;
		internal double m_dValue;
		internal int m_zDist;
		public abstract void EndLoop(int nChangeSeries, int nChangePoint);
		internal Region m_regionClip;
		internal Region m_regionFull;
		internal int m_dFactor;
		internal int m_xyLastIndex;
		internal int m_xyLastValue;
		internal int m_nOldHidden;
		public abstract void ShowPointLabel(ref Point p2D, bool bDelayedLabel);
		internal int m_xLabelOffset;
		internal int m_xLabelUserOffset;
		internal int m_yLabelOffset;
		internal int m_yLabelUserOffset;
		internal DT m_wLabelAlign;
		public abstract int GetMarkerPos(int dataIndex, int series, int point, out double dataValue);
		public abstract void GetPointPos();
		internal double m_dMarkerValue;
		public abstract void InitPercentageLabel(out PercLabelInfo percLabel);
		public abstract string GetPercentageLabel(PercLabelInfo percLabel, double dRel);
		public abstract void SelectSeries(int nSeries);
		public abstract bool SelectPoint(int nSeries, int nPoint, bool bNext);
		internal int m_cyLabel;
		public abstract void SelectObjects(bool trueChange);
		internal bool m_bBorders;
		public abstract Color GetBorderColor(BorderEffect borderEffect, Color clr);
		public abstract Pen CreateBorderPen(Color clr, BorderEffect borderEffect, out bool bDisposePen);
		public abstract IAxisBase MultiAxis(PaintMarkBase pms, int axis);
		public abstract Color BackColor { get; }
		public abstract Color AreaColor { get; }
		public abstract void DrawMarker(int x, int y, int z, int nRadius);
		public abstract void DrawMarker(int x, int y, int z);
		public abstract Pen CreatePen(ref LineInfo line, ElementColor elem);
		public abstract int GetReqSeries(int nSeries);
		public abstract int XScrToPrn(int n);
		public abstract bool DetectCheck();
		public abstract void ResetDetect();
		internal int m_xDetect;
		internal int m_yDetect;
		internal bool m_bHitMarker;
		internal bool m_bAutoBrush;
		internal bool m_bAutoPen;
		internal BrushPenProvider m_provider;
		internal Brush m_brushFill2;
		internal Pen m_penBorder2;

		/// <summary>
		/// True when any bit of type is set in the current attributes' type mask. A mask that
		/// combines several types matches if it shares even one bit. m_attributesThis must be
		/// assigned before this is called.
		/// </summary>
		internal bool IsType(ChartType type)
		{
			return (m_attributesThis.m_dwTypeMask & type) != 0;
		}

		/// <summary>
		/// Same bit test as IsType, against m_dwTypeExVal.
		/// </summary>
		internal bool IsTypeEx(ChartTypeEx type)
		{
			return (m_dwTypeExVal & type) != 0;
		}

		/// <summary>
		/// Same bit test as IsType, against m_dwMultiMask.
		/// </summary>
		internal bool IsMulti(MultiFlag flag)
		{
			return (m_dwMultiMask & flag) != 0;
		}

		// The shapes MarkerShape.Many hands out, one per series in turn.
		static readonly MarkerShape[] s_seriesShapes = new MarkerShape[] {
			MarkerShape.Square, MarkerShape.Circle, MarkerShape.Triangle, MarkerShape.Diamond,
			MarkerShape.Cross, MarkerShape.TriangleUp, MarkerShape.Linecross, MarkerShape.Solid_Circle };

		/// <summary>
		/// Any shape other than Many is returned unchanged. For Many, the series index is taken
		/// modulo the table length. Series 10 gives 10 % 8 = 2, which is Triangle. Series -3 gives
		/// 3, which is Diamond.
		/// </summary>
		internal MarkerShape GetMarkerShape(int nSeries, MarkerShape shape)
		{
			if (shape != MarkerShape.Many)
				return shape;
			return s_seriesShapes[Math.Abs(nSeries) % s_seriesShapes.Length];
		}

		/// <summary>
		/// Adds the point where the segment from (seg.left, seg.top) to (seg.right, seg.bottom)
		/// crosses the horizontal line at y, when it lies inside the bounds (right and bottom
		/// exclusive).
		/// </summary>
		internal void ClipSkylineY(ref RECT seg, ref RECT bounds, ref IntPoint[] pInfo, ref int nInfoCnt, int y)
		{
			// A horizontal segment never crosses y at a single point, and skipping it also avoids
			// dividing by zero. Points stop once nInfoCnt reaches Length - 1, so the last slot of
			// pInfo is never written here. With Length 10, at most 9 points are stored.
			if (seg.bottom == seg.top || nInfoCnt >= pInfo.Length - 1)
				return;

			// Linear interpolation along the segment. From (0,0) to (10,20) at y = 5: 5 * 10 / 20
			// = 2.5, and Math.Round rounds to even, so x = 2. y is not checked against the
			// segment's own span, so the point can lie on its extension; only bounds limits it.
			int x = seg.left + (int)Math.Round((double)(y - seg.top) * (seg.right - seg.left) / (seg.bottom - seg.top));
			// Bounds are half-open, so a point on the right or bottom edge is rejected.
			if (x < bounds.left || x >= bounds.right || y < bounds.top || y >= bounds.bottom)
				return;

			pInfo[nInfoCnt].X = x;
			pInfo[nInfoCnt].Y = y;
			nInfoCnt++;
		}

		/// <summary>
		/// As ClipSkylineY, for the vertical line at x.
		/// </summary>
		internal void ClipSkylineX(ref RECT seg, ref RECT bounds, ref IntPoint[] pInfo, ref int nInfoCnt, int x)
		{
			// A vertical segment is skipped for the same reason as in ClipSkylineY. The same
			// capacity rule applies.
			if (seg.right == seg.left || nInfoCnt >= pInfo.Length - 1)
				return;

			// From (0,0) to (20,10) at x = 5: 5 * 10 / 20 = 2.5, which rounds to even, so y = 2.
			int y = seg.top + (int)Math.Round((double)(x - seg.left) * (seg.bottom - seg.top) / (seg.right - seg.left));
			if (x < bounds.left || x >= bounds.right || y < bounds.top || y >= bounds.bottom)
				return;

			pInfo[nInfoCnt].X = x;
			pInfo[nInfoCnt].Y = y;
			nInfoCnt++;
		}
	}
}
