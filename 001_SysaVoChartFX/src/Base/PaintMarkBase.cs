using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	public partial class PaintMarkBase
	{
		internal IGraphicsEx m_gx;
		internal int m_nCurSer;
		internal int m_nCurVal;
		internal AttributesBase m_attributesThis;
		internal I3DX m_px3D;
		internal bool IsTypeEx(ChartTypeEx p0) { throw new NotImplementedException(); }
		internal CultureInfo m_cultureInfo;
		internal PaintMarkFlags m_flags;
		internal bool m_bDetecting;
		internal Brush m_brushFill;
		internal Pen m_penBorder;
		internal Pen m_penMarker;
		internal Pen m_penMarkerLeft;
		internal bool m_b3DViewVal;
		internal bool IsType(ChartType p0) { throw new NotImplementedException(); }
		internal HighlightModes m_modeHighlight;
		public virtual void EndPaint() { throw new NotImplementedException(); }
		public virtual void Restore() { throw new NotImplementedException(); }
		internal bool IsMulti(MultiFlag p0) { throw new NotImplementedException(); }
		internal int m_nHighlightPoint;
		internal int m_nHighlightSeries;
		public virtual void DrawMarkerAsLegend(int xMarker, int yMarker, int nMarkerSize, int nMarkerHeight, bool bLine) { throw new NotImplementedException(); }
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
		public virtual Color DimmedColor(Color clr) { throw new NotImplementedException(); }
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
		public virtual bool BeginPaint(bool bAxis) { throw new NotImplementedException(); }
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
		public virtual bool DimNonHighlighted(int nSeries, int nPoint, bool bNext) { throw new NotImplementedException(); }
		public virtual IUIObject GetDefaultUIObject() { throw new NotImplementedException(); }
		public virtual bool IsHighlighted(int nSeries, int nPoint, bool bNext) { throw new NotImplementedException(); }
		internal bool m_bConnected;
		public virtual void BeginLoop() { throw new NotImplementedException(); }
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
		public virtual void EndLoop(int nChangeSeries, int nChangePoint) { throw new NotImplementedException(); }
		internal Region m_regionClip;
		internal Region m_regionFull;
		internal int m_dFactor;
		internal int m_xyLastIndex;
		internal int m_xyLastValue;
		internal int m_nOldHidden;
		public virtual void ShowPointLabel(ref Point p2D, bool bDelayedLabel) { throw new NotImplementedException(); }
		internal int m_xLabelOffset;
		internal int m_xLabelUserOffset;
		internal int m_yLabelOffset;
		internal int m_yLabelUserOffset;
		internal DT m_wLabelAlign;
		public virtual int GetMarkerPos(int dataIndex, int series, int point, out double dataValue) { throw new NotImplementedException(); }
		internal void ClipSkylineY(ref RECT p0, ref RECT p1, ref IntPoint[] p2, ref int p3, int p4) { throw new NotImplementedException(); }
		internal void ClipSkylineX(ref RECT p0, ref RECT p1, ref IntPoint[] p2, ref int p3, int p4) { throw new NotImplementedException(); }
		public virtual void GetPointPos() { throw new NotImplementedException(); }
		internal double m_dMarkerValue;
		public virtual void InitPercentageLabel(out PercLabelInfo percLabel) { throw new NotImplementedException(); }
		public virtual string GetPercentageLabel(PercLabelInfo percLabel, double dRel) { throw new NotImplementedException(); }
		public virtual void SelectSeries(int nSeries) { throw new NotImplementedException(); }
		public virtual bool SelectPoint(int nSeries, int nPoint, bool bNext) { throw new NotImplementedException(); }
		internal int m_cyLabel;
		public virtual void SelectObjects(bool trueChange) { throw new NotImplementedException(); }
		internal bool m_bBorders;
		public virtual Color GetBorderColor(BorderEffect borderEffect, Color clr) { throw new NotImplementedException(); }
		public virtual Pen CreateBorderPen(Color clr, BorderEffect borderEffect, out bool bDisposePen) { throw new NotImplementedException(); }
		public virtual IAxisBase MultiAxis(PaintMarkBase pms, int axis) { throw new NotImplementedException(); }
		public virtual Color BackColor { get; }
		public virtual Color AreaColor { get; }
		public virtual void DrawMarker(int x, int y, int z, int nRadius) { throw new NotImplementedException(); }
		public virtual void DrawMarker(int x, int y, int z) { throw new NotImplementedException(); }
		internal MarkerShape GetMarkerShape(int p0, MarkerShape p1) { throw new NotImplementedException(); }
		public virtual Pen CreatePen(ref LineInfo line, ElementColor elem) { throw new NotImplementedException(); }
		public virtual int GetReqSeries(int nSeries) { throw new NotImplementedException(); }
		public virtual int XScrToPrn(int n) { throw new NotImplementedException(); }
		public virtual bool DetectCheck() { throw new NotImplementedException(); }
		public virtual void ResetDetect() { throw new NotImplementedException(); }
		internal int m_xDetect;
		internal int m_yDetect;
		internal bool m_bHitMarker;
		internal bool m_bAutoBrush;
		internal bool m_bAutoPen;
		internal BrushPenProvider m_provider;
		internal Brush m_brushFill2;
		internal Pen m_penBorder2;
	}
}
