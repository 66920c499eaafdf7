using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;
using ToolBar = SysaVo.ChartFX.Base.ToolBar;

namespace SysaVo.ChartFX
{
	public partial class ChartCore : UserControl, IContainerX, IFrameClient, IAdornmentHost
	{
		internal ColorPalette acd;
		internal GlobalAttributes ade;
		internal AxisCollection adc;
		internal ChartPaintFlags acj;
		internal CultureInfo acr;
		void IAdornmentHost.RecalcLayout(bool bRepaint) { throw new NotImplementedException(); }
		void IAdornmentHost.PaintBackground(ref PaintInfo pi, ref Rectangle r, ToolBorder border) { throw new NotImplementedException(); }
		internal new ChartCore Layout { get { return this; } }
		internal void Invoke(IAdornment adornment, bool bBack) { throw new NotImplementedException(); }
		internal new void OnMouseEnter(EventArgs e) { base.OnMouseEnter(e); }
		internal new void OnMouseLeave(EventArgs e) { base.OnMouseLeave(e); }
		internal CultureInfo CultureInfo { get { return acr; } }
		internal CultureInfo CurrentCulture { get { return acr; } }
		internal CultureInfo m_ci { get { return acr; } }
		public CultureInfo Culture { get { return acr; } set { acr = value; } }
		internal string F9(string p0) { throw new NotImplementedException(); }
		internal LabelList SerLeg;
		internal ChartDisplayInfo acx;
		internal IFormatProvider NumberTranslator;
		internal ChartPaintFlags ItemStatus;
		internal void OnSetProp(object p0) { throw new NotImplementedException(); }
		internal void OnSetProp(SetPropFlag p0) { throw new NotImplementedException(); }
		internal ChartProp Prop;
		internal SeriesData ChartArea;
		internal Axis AxisXDepth;
		internal Axis AxisX;
		internal LabelList Legend;
		internal LabelList SerKey;
		internal LabelList KeyLeg;
		internal AxisCollection XAxes;
		internal void OpenData(DataAccessMode p0, int p1, int p2) { throw new NotImplementedException(); }
		internal void CloseData(DataAccessMode p0) { throw new NotImplementedException(); }
		internal SeriesData abp;
		internal bool IsDesignMode;
		internal int NSeries;
		internal static System.Resources.ResourceSet acv;
		internal CommandBar Commands;
		internal IHighlightManager Highlight;
		internal Axis ada;
		internal void F4(InteractionFlags p0) { throw new NotImplementedException(); }
		internal Axis adb;
		internal Line acf;
		internal void EJ(int p0, GalleryProp p1, bool p2, bool p3, int p4) { throw new NotImplementedException(); }
		internal void EK(int p0, bool p1, bool p2) { throw new NotImplementedException(); }
		internal bool F0(object p0, MultiFlag p1) { throw new NotImplementedException(); }
		internal bool F0(PaintMarkBase p0, MultiFlag p1) { throw new NotImplementedException(); }
		internal Axis F3(object p0, int p1) { throw new NotImplementedException(); }
		internal Axis F3(PaintMarkBase p0, int p1) { throw new NotImplementedException(); }
		internal DataEditor adn;
		internal SeriesData abo;
		internal ExtensionManager adr;
		internal SeriesAttributes F2(int p0, MultiFlag p1) { throw new NotImplementedException(); }
		internal SeriesAttributes F2(int p0, int p1) { throw new NotImplementedException(); }
		internal object DataSource;
		internal ChartTypeEx abt;
		internal LegendBox adw;
		internal ToolBar aec;
		internal LegendBox adx;
		internal FrameBase aea;
		internal DataEditor adz;
		internal UserLegendBox ady;
		internal ToolBar aed;
		internal CommandBar aeb;
		internal System.Resources.ResourceSet F7(string p0, object p1) { throw new NotImplementedException(); }
		internal System.Resources.ResourceSet F7(string p0, Type p1) { throw new NotImplementedException(); }
		internal void EI() { throw new NotImplementedException(); }
		internal void EH(SetPropFlag p0) { throw new NotImplementedException(); }
		internal Link acs;
		internal IGalleryType[] adf;
		internal SeriesAttributesCollection adg;
		internal PointAttributesCollection Point;
		internal IData dataobj;
		internal UserLegendBox UserLegendBoxObj;
		internal void OnAttributesChanged(EventArgs p0) { throw new NotImplementedException(); }
		internal void OnConditionalAttributes(ConditionalAttributesEventArgs p0) { throw new NotImplementedException(); }
		internal string G2(Link p0, int p1, int p2) { throw new NotImplementedException(); }
		internal Color BorderColor;
		internal Color PointLabelColor;
		internal ChartCore m_chart { get { return this; } }
		internal void Recalculate() { throw new NotImplementedException(); }
		internal void RefreshLegendContents() { throw new NotImplementedException(); }
		internal PointAttributesCollection adh;
		internal bool ShowTips;
		internal SeriesAttributes F1(MarkerPaint p0, int p1, MultiFlag p2) { throw new NotImplementedException(); }
		internal SeriesAttributes F1(PaintMarkBase p0, int p1, MultiFlag p2) { throw new NotImplementedException(); }
		internal I3DX abz;
		internal Color InsideColor;
		internal bool EY(ChartStyle p0) { throw new NotImplementedException(); }
		internal bool Chart3D;
		internal Stacked Stacked;
		internal bool View3D;
		internal Image Export(FileFormat p0, Stream p1) { throw new NotImplementedException(); }
		internal Image Export(FileFormat p0, System.IO.IsolatedStorage.IsolatedStorageFileStream p1) { throw new NotImplementedException(); }
		internal Image Export(string p0) { throw new NotImplementedException(); }
		internal int abx;
		internal bool Scrollable;
		internal IDisplayInfo m_DisplayInfo;
		internal ICommandBar m_oCommandBar;
		internal TitleCollection ias;
		internal string lcl_GetLocalRes(string p0) { throw new NotImplementedException(); }
		internal ChartTypeEx m_nChartType;
		internal ChartStyle m_ChartStyle;
		internal ICollection awcAll;
		internal ChartDisplayInfo pDisplayInfo;
		internal GraphStd pGraphStd;
		internal Axis pcAxisX;
		internal ContainerFrame Area;
		internal string GetLocalizedString(string p0) { throw new NotImplementedException(); }
		internal ChartLicense m_licenseMgr;
		internal void ApplyLicense() { throw new NotImplementedException(); }
		internal ChartDisplayInfo m_protected;
		internal Color m_backColor;
		internal Size ExportSize;
		internal Image GetExportedImage(string p0) { throw new NotImplementedException(); }
		internal void OnProcessUrl(IUIObject p0) { throw new NotImplementedException(); }
		internal object PointLabels;
		internal SeriesAttributesCollection Series;
		internal string acm;
		internal void EG(int p0, int p1) { throw new NotImplementedException(); }
		internal bool AllowDrag;
		internal void OnDataChangedByUser(PointLabelEventArgs p0) { throw new NotImplementedException(); }
		internal void EL(string p0) { throw new NotImplementedException(); }
		internal ILink Link;
		internal int abs;
		internal void OnPrePaintMarker(PaintMarkerEventArgs p0) { throw new NotImplementedException(); }
		internal void OnPaintMarker(PaintMarkerEventArgs p0) { throw new NotImplementedException(); }
		internal string acg;
		internal Font ES(Font p0) { throw new NotImplementedException(); }
		internal int acq;
		internal int acp;
		internal Font aby;
		internal IAdornment acz;
		internal void FQ(AttributeCode p0) { throw new NotImplementedException(); }
		internal bool Cluster;
		internal AxesStyle AxesStyle;
		internal int AngleX;
		internal int AngleY;
		internal SmoothFlags SmoothFlags;
		internal string Palette;
		internal Color aca;
		internal Color acb;
		public string[] PaletteNames { get; set; }
		public void NavigateToUrl(string str, string target, bool combine) { throw new NotImplementedException(); }
		public void GetAdornmentInfo(ref AdornmentInfo p0) { throw new NotImplementedException(); }
		public void LayoutClient(BarLayoutEventArgs p0, LayoutClientState p1) { throw new NotImplementedException(); }
		public void Invalidate() { throw new NotImplementedException(); }
		public IBar CreateKnownBar(int p0) { throw new NotImplementedException(); }
		public void PaintClient(PaintBar p0, IGraphicsEx p1, ref Rectangle p2) { throw new NotImplementedException(); }
		public IDisplayInfo DisplayInfo { get; set; }
	}
}
