using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Resources;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;
using ToolBar = SysaVo.ChartFX.Base.ToolBar;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// The chart's engine: it creates and owns the parts (data, attributes, axes, titles, bars,
	/// settings), routes property changes to them and persists them.
	/// </summary>
	public partial class ChartCore : UserControl, IContainerX, IFrameClient, IAdornmentHost, IChartData
	{
		// for internal use only, see api_chartcore (prefix according to file of usage)
		internal const int FileVersionCurrent = 30;
		internal const string FileSignature = "CHARTFX";

		internal ColorPalette acd;
		internal GlobalAttributes ade;
		internal AxisCollection adc;
		internal ChartPaintFlags acj;
		internal CultureInfo acr = CultureInfo.CurrentCulture;
		internal ChartDisplayInfo acx;
		internal SeriesData abp;
		internal Axis ada;				// main Y axis
		internal Axis adb;				// X axis
		internal Axis m_axisY2;
		internal Axis m_axisZ;
		internal Line acf;
		internal ExtensionManager adr;
		internal ChartTypeEx abt;
		internal LegendBox adw;			// values legend (ChartType.mLegendBox)
		internal LegendBox adx;			// series legend (ChartType.mDataLegendBox)
		internal ToolBar aec;
		internal ToolBar aed;
		internal DataEditor adz;
		internal UserLegendBox ady;
		internal CommandBar aeb;
		internal FrameBase aea;
		internal Link acs;
		internal IGalleryType[] adf;
		internal SeriesAttributesCollection adg;
		internal PointAttributesCollection adh;
		internal TitleCollection ias;
		internal ConstantLineCollection adi;
		internal StripeCollection m_stripes;
		internal PaneCollection adk;
		internal ConditionalAttributesCollection m_conditional;
		internal HighlightSettings m_highlightSettings;
		internal HighlightGridSettings m_highlightGrid;
		internal RealTimeSettings m_realTime;
		internal DataSourceSettings m_dataSourceSettings;
		internal Printer m_printer;
		internal DevStudioAdornment m_devStudio;
		internal DataLabelList m_dataLabels;
		internal GraphStd pGraphStd;
		internal ChartProp Prop;
		internal I3DX abz;
		internal ChartLicense act;
		// The bits that let the properties dialog offer 3D, rotation, the gallery, gridlines and the
		// scale (min, max, step, log), and the commands (toolbar, menus) theirs: UpdateCommandStates
		// and the right-click menus set each command's Enabled from them. The axes read bit 8
		// (GalleryGantt) too: a zoomed axis shows its scroll bar (AxisBase.ReservesLabelSpace).
		internal const ChartStyle DialogStyle = (ChartStyle) 0x2000 | ChartStyle.UseDefaultGalleryForSeries | ChartStyle.XY | ChartStyle.NoRange | ChartStyle.Stacked | ChartStyle.TickMarks | (ChartStyle) 0x2000000 | ChartStyle.GalleryGantt
			| ChartStyle.AllowEdit | ChartStyle.ScrollUp | ChartStyle.Periods3D | ChartStyle.Color | ChartStyle.LegendTitle | ChartStyle.GalleryExtended
			| ChartStyle.Font | ChartStyle.SeriesTypeMixedProps | ChartStyle.AxisXLabelsProps | ChartStyle.ReverseSeriesData;
		internal ChartStyle m_ChartStyle = DialogStyle;
		internal ChartStyleEx m_ChartStyleEx;
		internal IAdornment acz;
		internal Color InsideColor = Color.White;
		internal Color BorderColor = Color.Black;
		internal Color PointLabelColor = Color.Black;
		internal Color m_backColor = Color.White;
		internal Color aca { get { return m_backColor; } set { m_backColor = value; } }	// background (menus, dialog)
		internal Color acb { get { return InsideColor; } set { InsideColor = value; } }	// plot area
		internal Size m_exportSize;
		internal bool ShowTips = true;
		internal bool AllowDrag;
		internal bool Scrollable;
		internal bool Cluster;
		internal int abx = 10;			// 3D depth offset of the axes
		internal int abs = 100;			// 3D depth in percent
		internal int acp;
		internal int acq;
		internal string acg;
		internal string acm;
		internal Font aby;
		// The all-series setting a point falls back on when neither it nor its series sets one.
		internal bool PointLabels { get { return ade.IsType(ChartType.PointLabels); } }
		internal bool IsDesignMode { get { return DesignMode; } }
		internal string m_designTimeData;
		internal AxesStyle AxesStyle;
		internal SmoothFlags SmoothFlags;
		internal string m_paletteName = "Default";
		internal IDisplayInfo m_displayInfoOverride;
		internal static ResourceSet acv = LoadResources();

		internal new ChartCore Layout { get { return this; } }
		internal ChartCore m_chart { get { return this; } }
		internal new void OnMouseEnter(EventArgs e) { base.OnMouseEnter(e); }
		internal new void OnMouseLeave(EventArgs e) { base.OnMouseLeave(e); }

		// one state, several names: the callers of each file reach it under their own name
		internal ChartDisplayInfo m_chi { get { return acx; } set { acx = value; } }
		internal ChartDisplayInfo pDisplayInfo { get { return acx; } }
		internal ChartDisplayInfo m_protected { get { return acx; } }
		internal IDisplayInfo m_DisplayInfo { get { return acx; } }
		internal ContainerFrame m_form { get { return aea as ContainerFrame; } set { aea = value; } }
		internal ContainerFrame Area { get { return aea as ContainerFrame; } }
		internal GlobalAttributes GlobalAttributes { get { return ade; } }
		internal SeriesData abo { get { return abp; } }
		internal SeriesData ChartArea { get { return abp; } }
		internal SeriesData Data { get { return abp; } }
		internal SeriesData seriesData { get { return abp; } }
		internal SeriesData ValueStore { get { return abp; } }
		internal IData dataobj { get { return abp; } }
		internal CultureInfo CultureInfo { get { return acr; } }
		internal CultureInfo CurrentCulture { get { return acr; } }
		internal CultureInfo m_ci { get { return acr; } }
		internal IFormatProvider NumberTranslator { get { return acr; } }
		internal ChartPaintFlags ItemStatus { get { return acj; } set { acj = value; } }
		internal AxisCollection XAxes { get { return adc; } }
		internal AxisCollection axes { get { return adc; } }
		internal AxisCollection m_rgAxis { get { return adc; } }
		internal ICollection awcAll { get { return new Axis[] { ada, m_axisY2, adb }; } }
		internal Axis pcAxisX { get { return adb; } }
		internal AxisBase AxisXInternal { get { return adb; } }
		internal AxisBase AxisYInternal { get { return ada; } }
		internal Axis AxisXDepth { get { return ada; } }
		internal Axis AxisZ { get { return m_axisZ; } }
		internal ChartLicense m_lic { get { return act; } set { act = value; } }
		internal ChartLicense m_licenseMgr { get { return act; } }
		internal IHighlightManager Highlight { get { return m_highlightSettings; } }
		internal IHighlightManager m_highlighter { get { return m_highlightSettings; } }
		internal CommandBar Commands { get { return ChartBarHelper.GetOrCreateCommandBar(this, false); } }
		internal ICommandBar m_oCommandBar { get { return Commands; } }
		internal ChartTypeEx m_nChartType { get { return abt; } set { abt = value; } }
		internal ChartTypeEx TypeEx { get { return abt; } set { abt = value; } }
		internal TitleCollection adj { get { return ias; } }
		internal ColorPalette palette { get { return acd; } }
		internal DataEditor adn { get { return adz; } }
		public LabelList SerLeg { get { return abp.SeriesLabels; } }
		internal LabelList SerKey { get { return abp.ValueLabels; } }
		internal LabelList Legend
		{
			get
			{
				// the X axis gets its point labels when data first brings some; they are stored
				// as the values are (a real-time buffer's ring)
				if (adb.labels == null)
				{
					adb.labels = new LabelList(acx, true);
					abp.PointLabels = adb.labels;
				}
				return adb.labels;
			}
		}
		internal LabelList KeyLeg
		{
			get
			{
				if (adb.keyLabels == null)
					adb.keyLabels = new LabelList(acx);
				return adb.keyLabels;
			}
		}
		internal LabelList SeriesLabels { get { return abp.SeriesLabels; } }
		internal LabelList SeriesKeyLabels { get { return abp.ValueLabels; } }
		internal LabelList adu { get { return abp.SeriesLabels; } }
		internal UserLegendBox UserLegendBoxObj
		{
			get
			{
				if (ady == null)
					ChartBarHelper.UpdateBarType(this, true, false, null, ChartType.mUserLegendBox);
				return ady;
			}
		}
		internal ILink Link { get { return acs; } }
		internal Font DefaultAxisFont { get { return Font; } }
		internal Font defaultFont { get { return Font; } }
		internal Font adt { get { return Font; } }
		internal LegendBox LegendBox { get { return adw; } }
		// no mask of the chart's own: a point's label is its value in the Y axis's format (its
		// custom format included), not that format read as a mask
		internal string PointLabelFormat { get { return null; } }
		internal int AxesFlags { get { return (int) AxesStyle; } }
		internal int StyleFlags { get { return (int) m_ChartStyle; } }
		internal object PlotObject { get { return acx; } }

		#region construction

		/// <summary>
		/// Creates the parts nothing else constructs. Axes and the display info come first, since
		/// the attributes and the data read them when they are built.
		/// </summary>
		internal void CreateCoreComponents()
		{
			if (acx == null)
				acx = new ChartDisplayInfo((Chart) this);
			acd = new ColorPalette(m_paletteName);
			// the axes' own order: primary Y, secondary Y, X (a series' YAxis is its index)
			adc = AxisCollection.CreateStandard();
			ada = adc[0];
			m_axisY2 = adc[1];
			adb = adc[2];
			m_axisZ = new Axis();
			abz = new Chart3DRenderer();
			m_highlightSettings = new HighlightSettings(this);
			ade = new GlobalAttributes(this);
			abp = new SeriesData(this);
			m_realTime = new RealTimeSettings(abp);
			abp.RealTime = m_realTime;
			adg = new SeriesAttributesCollection(ade);
			adh = new PointAttributesCollection(ade);
			ias = new TitleCollection();
			adi = new ConstantLineCollection();
			m_stripes = new StripeCollection();
			adk = new PaneCollection();
			m_conditional = new ConditionalAttributesCollection();
			m_dataSourceSettings = new DataSourceSettings(this);
			adr = new ExtensionManager(this);
			pGraphStd = new GraphStd(this);
			Prop = new ChartProp();
			abp.SeriesLabels = new LabelList(acx);
			abp.ValueLabels = new LabelList(acx);
			abp.PointLabels = adb.labels;
			m_dataLabels = new DataLabelList(adb, abp);
			acx.Panes = adk;
			acx.m_Container = this;
			foreach (object part in new object[] { adb, ada, m_axisY2, m_axisZ, adg, adh, ias, adi, m_stripes, adk, m_conditional, abp.SeriesLabels, abp.ValueLabels })
				DrawingUtils.SetDisplayInfoRecursive(part, acx);
			acx.UpdateHorizontalFlag();
		}

		internal void CreateLazyParts()
		{
			if (m_printer == null)
			{
				m_printer = new Printer(this);
				DrawingUtils.SetDisplayInfoRecursive(m_printer, acx);
			}
		}

		/// <summary>The parts that hold fonts, brushes or handlers are released with the chart.</summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (aea != null)
					aea.ReleaseAdornments();
				if (ade != null)
					((IDisposable) ade).Dispose();
				if (m_highlightSettings != null)
					m_highlightSettings.Dispose();
				IDisposable view = abz as IDisposable;
				if (view != null)
					view.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>The X values as labels of the point axis (an axis showing X data reads them).</summary>
		internal ILabelList XValueLabels { get { return m_dataLabels; } }

		#endregion

		#region resources

		/// <summary>
		/// The library's embedded resources, keyed by name: strings, images and palette blobs.
		/// </summary>
		static ResourceSet LoadResources()
		{
			Assembly asm = typeof(ChartCore).Assembly;
			Stream s = asm.GetManifestResourceStream("SysaVo.ChartFX.Resources.resources");
			if (s == null)
				return null;
			return new ImageResourceSet(s);
		}

		/// <summary>
		/// Pictures are kept as PNG bytes (a plain .resx builds them for net48 without a
		/// serializer); asked for by their name "*.png" they come back as images.
		/// </summary>
		sealed class ImageResourceSet : ResourceSet
		{
			internal ImageResourceSet(Stream s) : base(s)
			{
			}

			public override object GetObject(string name, bool ignoreCase)
			{
				object o = base.GetObject(name, ignoreCase);
				byte[] bytes = o as byte[];
				if (bytes != null && name.EndsWith(".png", StringComparison.OrdinalIgnoreCase))
					return new Bitmap(new MemoryStream(bytes));
				return o;
			}
		}

		internal string F9(string key)
		{
			return GetLocalizedString(key);
		}

		internal string GetResourceString(string key)
		{
			return GetLocalizedString(key);
		}

		internal string lcl_GetLocalRes(string key)
		{
			return GetLocalizedString(key);
		}

		/// <summary>
		/// A key that no resource holds comes back as the key itself, so a missing string shows
		/// its name rather than nothing.
		/// </summary>
		internal string GetLocalizedString(string key)
		{
			if (acv == null || key == null)
				return key;
			string s = acv.GetString(key);
			return s != null ? s : key;
		}

		internal ResourceSet F7(string name, object type)
		{
			return F7(name, type as Type);
		}

		/// <summary>
		/// A named sub-resource (a dialog layout, the command table) is an embedded resource of
		/// its own; with a type, that ResourceSet type reads it.
		/// </summary>
		internal ResourceSet F7(string name, Type type)
		{
			Stream s = typeof(ChartCore).Assembly.GetManifestResourceStream("SysaVo.ChartFX." + name + ".resources");
			if (s == null)
				return null;
			if (type == null || type == typeof(ResourceSet))
				return new ResourceSet(s);
			return (ResourceSet) Activator.CreateInstance(type, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { s }, null);
		}

		#endregion

		#region data

		public int NSeries
		{
			get { return abp.SeriesCount; }
			set
			{
				if (value == abp.SeriesCount)
					return;
				OpenData(DataAccessMode.Values, value, abp.PointCount);
				CloseData(DataAccessMode.Values);
			}
		}

		public int NValues
		{
			get { return abp.PointCount; }
			set
			{
				if (value == abp.PointCount)
					return;
				OpenData(DataAccessMode.Values, abp.SeriesCount, value);
				CloseData(DataAccessMode.Values);
			}
		}

		internal void OpenData(DataAccessMode mode, int nSeries, int nPoints)
		{
			abp.OpenData(mode, nSeries, nPoints);
		}

		internal void CloseData(DataAccessMode mode)
		{
			abp.CloseData(mode);
			adg.EnsureSeriesCount(Math.Max(0, abp.SeriesCount - 1));
		}

		internal bool m_dualData;

		/// <summary>
		/// Two values per point (initial values beside the values, or set so): a point then
		/// cannot be dragged to a new value.
		/// </summary>
		bool IChartData.DualData
		{
			get { return m_dualData || abp.IniValues2.HasData; }
			set { m_dualData = value; }
		}

		internal void ClearData(ClearDataFlag flags)
		{
			abp.ClearData(flags);
			OnSetProp(SetPropFlag.DataProp | SetPropFlag.AxisProp);
		}

		/// <summary>
		/// SeriesData reports its interaction state here: data that was set or resized asks for
		/// a new scale and layout at the next paint.
		/// </summary>
		internal void F4(InteractionFlags flags)
		{
			if ((flags & (InteractionFlags.DataSet | InteractionFlags.PointChanged | InteractionFlags.DataChanged | InteractionFlags.Cleared)) != 0)
				acx.m_dwFlags |= ScaleFlags.CalcScale | ScaleFlags.Recalc | ScaleFlags.Decimate;
		}

		public object DataSource
		{
			get { return m_dataSourceSettings.DataSource; }
			set { m_dataSourceSettings.DataSource = value; }
		}

		#endregion

		#region attributes

		internal bool F0(object paint, MultiFlag flag)
		{
			PaintMarkBase pm = paint as PaintMarkBase;
			return F0(pm, flag);
		}

		/// <summary>
		/// True when some series overrides the attribute; the painter carries its own mask.
		/// </summary>
		internal bool F0(PaintMarkBase pm, MultiFlag flag)
		{
			MultiFlag mask = pm != null ? pm.m_dwMultiMask : (ade.aut | ade.MultiMask);
			return (mask & flag) != 0;
		}

		internal SeriesAttributes F1(MarkerPaint pm, int nSeries, MultiFlag flag)
		{
			return F1((PaintMarkBase) pm, nSeries, flag);
		}

		/// <summary>
		/// The attributes that decide the flag for a series: its own when the flag is set per
		/// series, the chart's default series otherwise.
		/// </summary>
		internal SeriesAttributes F1(PaintMarkBase pm, int nSeries, MultiFlag flag)
		{
			if (nSeries >= 0 && F0(pm, flag))
				return adg.GetSeriesOrDefault(nSeries);
			SeriesAttributes sa = adg.GetSeriesOrNull(nSeries < 0 ? 0 : nSeries);
			return sa != null ? sa : ade.DefaultSeries;
		}

		internal SeriesAttributes F2(int nSeries, MultiFlag flag)
		{
			return nSeries < 0 ? ade.DefaultSeries : adg[nSeries];
		}

		internal SeriesAttributes F2(int nSeries, int flag)
		{
			return F2(nSeries, (MultiFlag) flag);
		}

		internal SeriesAttributes GetSeriesAttributes(int nSeries, MultiFlag flag)
		{
			return F1(null, nSeries, flag);
		}

		internal SeriesAttributes GetAttributes(int nSeries, MultiFlag flag)
		{
			return F1(null, nSeries, flag);
		}

		internal bool GetFlag(object paint, MultiFlag flag)
		{
			return F0(paint, flag);
		}

		internal Axis F3(object paint, int nSeries)
		{
			return F3(paint as PaintMarkBase, nSeries);
		}

		/// <summary>The Y axis a series is drawn against.</summary>
		internal Axis F3(PaintMarkBase pm, int nSeries)
		{
			SeriesAttributes sa = nSeries >= 0 ? adg.GetSeriesOrNull(nSeries) : null;
			Axis axis = sa != null ? adc.KB((short) sa.YAxis) : null;
			if (axis != null)
				return axis;
			return ada;
		}

		/// <summary>
		/// Clears the per-series bits of every attribute up to last that no series overrides any
		/// more.
		/// </summary>
		internal void FQ(AttributeCode last)
		{
			foreach (AttributeCode ac in Enum.GetValues(typeof(AttributeCode)))
			{
				if (ac > last || (int) ac < 0)
					continue;
				MultiFlag f;
				try
				{
					f = GlobalAttributes.FlagFor(ac);
				}
				catch (IndexOutOfRangeException)
				{
					continue;
				}
				if (f == 0)
					continue;
				bool used = false;
				foreach (SeriesAttributes sa in adg)
				{
					if (sa.GetAttribute(ac) != null)
					{
						used = true;
						break;
					}
				}
				if (!used)
				{
					ade.aut &= ~f;
					ade.MultiMask &= ~f;
				}
			}
		}

		/// <summary>Gallery of one series, or of all series with -1.</summary>
		internal void EG(int nSeries, int gallery)
		{
			if (nSeries < 0)
				ade.SetSeriesGalleryCore(ade.DefaultSeries, -1, (Gallery) gallery, false, false);
			else
				ade.SetSeriesGallery(nSeries, (Gallery) gallery, true, false);
		}

		internal bool EY(ChartStyle style)
		{
			return (m_ChartStyle & style) != 0;
		}

		internal bool EX(ChartTypeEx type)
		{
			return (abt & type) != 0;
		}

		internal bool EZ(ChartStyleEx style)
		{
			return (m_ChartStyleEx & style) != 0;
		}

		internal Font ES(Font font)
		{
			return font != null ? font : Font;
		}

		/// <summary>
		/// The chart keeps no URL table of its own (ImgMap and PostBackURL are read and dropped,
		/// see Chart.SerializeOptions), so the link's own FinalUrl always decides.
		/// </summary>
		internal string G2(Link link, int nSeries, int nPoint)
		{
			return null;
		}

		internal EvaluatorFlags FA()
		{
			return EvaluatorFlags.None;
		}

		#endregion

		#region property change routing

		internal void OnSetProp(object flags)
		{
			OnSetProp((SetPropFlag) flags);
		}

		/// <summary>
		/// Every change of a property ends here: the display info learns which margins and
		/// scales to recompute, legends rebuild their contents, the frame lays out again and
		/// the chart repaints.
		/// </summary>
		internal void OnSetProp(SetPropFlag flags)
		{
			if (acx == null)
				return;
			if ((flags & ~(SetPropFlag.Repaint | SetPropFlag.Invalidate | SetPropFlag.ChartRepaint | SetPropFlag.REPAINT)) != 0)
			{
				acx.PendingSetProp |= SetPropFlag.SetMarginsMask;
				acx.m_dwFlags |= ScaleFlags.Recalc | ScaleFlags.Decimate;
			}
			if ((flags & (SetPropFlag.AxisProp | SetPropFlag.DataProp | SetPropFlag.Gallery | SetPropFlag.Scale)) != 0)
				acx.m_dwFlags |= ScaleFlags.CalcScale;
			if ((flags & (SetPropFlag.Gallery | SetPropFlag.AxisProp)) != 0)
				acx.UpdateHorizontalFlag();
			// a series' colour (al) shows in the legend's swatch too
			if ((flags & (SetPropFlag.Legend | SetPropFlag.Series | SetPropFlag.al | SetPropFlag.Labels | SetPropFlag.DataProp | SetPropFlag.Gallery)) != 0)
				RefreshLegendContents();
			NotifyUI(flags);
			if ((acj & ChartPaintFlags.DoingDataBinding) != 0)
				return;
			if (aea != null && (flags & (SetPropFlag.Layout | SetPropFlag.NewLayout | SetPropFlag.LegendBox)) != 0 && IsHandleCreated)
				aea.RecalcLayout(null, LayoutFlag.None);
			Repaint();
		}

		/// <summary>The user interface that shows the chart's state follows a change.</summary>
		internal virtual void NotifyUI(SetPropFlag flags)
		{
		}

		/// <summary>Pending property flags that the next layout must apply.</summary>
		internal void EH(SetPropFlag flags)
		{
			acx.PendingSetProp |= flags;
			acx.m_dwFlags |= ScaleFlags.Decimate;
		}

		/// <summary>The command table is about to be rebuilt: the bars that show it repaint.</summary>
		internal void EI()
		{
			if (aec != null)
				aec.Invalidate();
			if (aed != null)
				aed.Invalidate();
		}

		internal void RefreshLegendContents()
		{
			if (adw != null)
				adw.ResetCache();
			if (adx != null)
				adx.ResetCache();
		}

		internal void Recalculate()
		{
			acx.m_dwFlags |= ScaleFlags.CalcScale | ScaleFlags.Recalc | ScaleFlags.Decimate;
			adc.Recalculate();
			Repaint();
		}

		internal virtual void Repaint()
		{
			if (m_inPaint == 0 && IsHandleCreated)
				base.Invalidate(true);
		}

		internal virtual void EL(string tip)
		{
		}

		internal virtual void EJ(int nPoint, GalleryProp type, bool bAxis, bool bAbove, int size)
		{
			Repaint();
		}

		internal virtual void EK(int nIncr, bool bScroll, bool bAxis)
		{
			Repaint();
		}

		#endregion

		#region public properties

		[Browsable(false)]
		public CultureInfo Culture
		{
			get { return acr; }
			set
			{
				acr = value != null ? value : CultureInfo.CurrentCulture;
				OnSetProp(SetPropFlag.AxisFormat | SetPropFlag.Labels);
			}
		}

		public Gallery Gallery
		{
			get { return ade.m_nGallery; }
			set
			{
				if (value != ade.m_nGallery)
					EG(-1, (int) value);
			}
		}

		public TitleCollection Titles { get { return ias; } }
		public Axis AxisX { get { return adb; } }
		public Axis AxisY { get { return ada; } }
		public Axis AxisY2 { get { return m_axisY2; } }
		public SeriesAttributesCollection Series { get { return adg; } }
		public PointAttributesCollection Point { get { return adh; } }
		public ConstantLineCollection ConstantLines { get { return adi; } }
		public StripeCollection Stripes { get { return m_stripes; } }
		public PaneCollection Panes { get { return adk; } }
		public ConditionalAttributesCollection ConditionalAttributes { get { return m_conditional; } }
		public HighlightSettings HighlightSettings { get { return m_highlightSettings; } }
		public RealTimeSettings RealTimeSettings { get { return m_realTime; } }
		public DataSourceSettings DataSourceSettings { get { return m_dataSourceSettings; } }
		public ExtensionManager Extensions { get { return adr; } }
		public Printer Printer { get { CreateLazyParts(); return m_printer; } }

		/// <summary>How the data editor grid highlights; made with the data editor it serves.</summary>
		public HighlightGridSettings DataEditorHighlight
		{
			get
			{
				if (m_highlightGrid == null)
					m_highlightGrid = new HighlightGridSettings(adz as IHighlightListener);
				return m_highlightGrid;
			}
		}

		public DataTypeCollection DataType { get { return m_dataSourceSettings.DataType; } }

		public DataStyle DataStyle
		{
			get { return m_dataSourceSettings.DataStyle; }
			set { m_dataSourceSettings.DataStyle = value; }
		}

		public string DesignTimeData
		{
			get { return m_designTimeData; }
			set { m_designTimeData = value; }
		}

		public MarkerShape MarkerShape
		{
			get { return ade.m_nMarkerShape; }
			set { ade.m_nMarkerShape = value; OnSetProp(SetPropFlag.Series | SetPropFlag.Legend); }
		}

		public short MarkerSize
		{
			get { return ade.m_nMarkerSize; }
			set { ade.m_nMarkerSize = value; OnSetProp(SetPropFlag.Series | SetPropFlag.Legend); }
		}

		public int LineWidth
		{
			get { return ade.m_Border.Width; }
			set { ade.m_Border.Width = value; OnSetProp(SetPropFlag.Series); }
		}

		public BorderEffect BorderEffect
		{
			get { return ade.m_nBorderEffect; }
			set { ade.m_nBorderEffect = value; OnSetProp(SetPropFlag.Series); }
		}

		public IAdornment BorderObject
		{
			get { return aea.Adornment; }
			set { aea.Adornment = value; OnSetProp(SetPropFlag.Layout); }
		}

		public Stacked Stacked
		{
			get { return ade.m_nStacked; }
			set { ade.m_nStacked = value; OnSetProp(SetPropFlag.AxisProp | SetPropFlag.Series); }
		}

		public bool Chart3D
		{
			get { return (ade.m_dwTypeMask & ChartType.Z) != 0; }
			set
			{
				if (value)
					ade.m_dwTypeMask |= ChartType.Z;
				else
					ade.m_dwTypeMask &= ~ChartType.Z;
				// the renderer projects depth only when it is told to
				abz.Show3D = value;
				// SeriesProps: the toolbar's 3D and rotate commands follow it
				OnSetProp(SetPropFlag.AxisProp | SetPropFlag.Layout | SetPropFlag.SeriesProps);
			}
		}

		public bool View3D
		{
			get { return abz.Show3DView; }
			set { abz.Show3DView = value; OnSetProp(SetPropFlag.AxisProp | SetPropFlag.Layout | SetPropFlag.SeriesProps); }
		}

		public int AngleX
		{
			get { return abz.AngleX; }
			set { abz.AngleX = value; OnSetProp(SetPropFlag.Layout); }
		}

		public int AngleY
		{
			get { return abz.AngleY; }
			set { abz.AngleY = value; OnSetProp(SetPropFlag.Layout); }
		}

		public string Palette
		{
			get { return m_paletteName; }
			set
			{
				m_paletteName = value;
				acd = new ColorPalette(value);
				OnSetProp(SetPropFlag.Series | SetPropFlag.Legend);
			}
		}

		/// <summary>The palettes the options offer: those the library ships.</summary>
		public string[] PaletteNames { get; set; } = new string[] { "Default" };

		public bool SerLegBox
		{
			get { return ChartBarHelper.IsBarVisible(adx); }
			set { ChartBarHelper.UpdateBarType(this, value || adx != null, value, adx, ChartType.mDataLegendBox); }
		}

		public LegendBox SerLegBoxObj
		{
			get
			{
				if (adx == null)
					ChartBarHelper.UpdateBarType(this, true, false, null, ChartType.mDataLegendBox);
				return adx;
			}
		}

		public bool LegendBoxVisible
		{
			get { return ChartBarHelper.IsBarVisible(adw); }
			set { ChartBarHelper.UpdateBarType(this, value || adw != null, value, adw, ChartType.mLegendBox); }
		}

		public LegendBox LegendBoxObj
		{
			get
			{
				if (adw == null)
					ChartBarHelper.UpdateBarType(this, true, false, null, ChartType.mLegendBox);
				return adw;
			}
		}

		public bool ToolBar
		{
			get { return ChartBarHelper.IsBarVisible(aec); }
			set { ChartBarHelper.UpdateBarType(this, value || aec != null, value, aec, ChartType.mToolBar); }
		}

		/// <summary>The toolbar, created hidden on first use.</summary>
		public ToolBar ToolBarObj
		{
			get
			{
				if (aec == null)
					ChartBarHelper.UpdateBarType(this, true, false, null, ChartType.mToolBar);
				return aec;
			}
		}

		public bool DataEditor
		{
			get { return ChartBarHelper.IsBarVisible(adz); }
			set { ChartBarHelper.UpdateBarType(this, value || adz != null, value, adz, ChartType.mDataEditor); }
		}

		internal IBarClient DataEditorObj
		{
			get { return adz; }
		}

		public override Color BackColor
		{
			get { return m_backColor; }
			set
			{
				m_backColor = value;
				OnSetProp(SetPropFlag.Repaint);
			}
		}

		#endregion

		#region layout and painting through the frame

		void IAdornmentHost.RecalcLayout(bool bRepaint)
		{
			if (aea == null)
				return;
			aea.RecalcLayout(null, LayoutFlag.None);
			if (bRepaint)
				Repaint();
		}

		void IAdornmentHost.PaintBackground(ref PaintInfo pi, ref Rectangle r, ToolBorder border)
		{
			DrawingUtils.DrawAdornmentFallback(ref pi, ref r, aea != null ? aea.backAdornment : null, BackColor);
		}

		/// <summary>
		/// Puts an adornment back into the frame: bBack selects the border, otherwise it becomes
		/// the background.
		/// </summary>
		internal void Invoke(IAdornment adornment, bool bBack)
		{
			if (bBack)
				aea.Adornment = adornment;
			else
				aea.AdornmentBack = adornment;
			Repaint();
		}

		public void GetAdornmentInfo(ref AdornmentInfo info)
		{
			info.host = this;
			info.clrBack = BackColor;
			info.clrExternal = Parent != null ? Parent.BackColor : SystemColors.Control;
			info.adornmentBack = aea != null ? aea.backAdornment : null;
		}

		public virtual void LayoutClient(BarLayoutEventArgs e, LayoutClientState state)
		{
			if (state != LayoutClientState.Begin)
				acx.m_dwFlags |= ScaleFlags.Decimate;
		}

		public new void Invalidate()
		{
			if (m_inPaint == 0)
				base.Invalidate(true);
		}

		// while the chart paints, changes the paint itself makes (an axis that measures its
		// labels) ask for no new paint, or the chart would paint without end
		internal int m_inPaint;

		public IBar CreateKnownBar(int id)
		{
			return ChartBarHelper.CreateBar(this, (ChartType) id);
		}

		/// <summary>Draws the chart itself into r (export, printing, metafile).</summary>
		public void PaintClient(PaintBar bars, IGraphicsEx gx, ref Rectangle r)
		{
			acx.m_dwFlags |= ScaleFlags.Decimate;
			acx.PendingSetProp |= SetPropFlag.SetMarginsMask;
			m_inPaint++;
			try
			{
				acx.RenderPendingLayers(gx, false, ref r, 0);
			}
			finally
			{
				m_inPaint--;
			}
			EM(bars, gx, ref r);
		}

		public IDisplayInfo DisplayInfo
		{
			get { return m_displayInfoOverride != null ? m_displayInfoOverride : acx; }
			set { m_displayInfoOverride = value; }
		}

		internal virtual void EM(PaintBar bars, IGraphicsEx gx, ref Rectangle r)
		{
		}

		public void NavigateToUrl(string str, string target, bool combine)
		{
			try
			{
				System.Diagnostics.Process.Start(str);
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// While the licence is marked invalid the chart carries the upgrade notice as its
		/// background; once it is valid again the notice gives the previous background back.
		/// </summary>
		internal void ApplyLicense()
		{
			bool restricted = act != null && act.R0();
			if (restricted && m_devStudio == null && Area != null)
			{
				m_devStudio = new DevStudioAdornment(this);
				m_devStudio.Attach();
			}
			else if (!restricted && m_devStudio != null)
			{
				DevStudioAdornment notice = m_devStudio;
				m_devStudio = null;
				notice.Detach();
			}
			acx.m_dwFlags |= ScaleFlags.Decimate;
			Repaint();
		}

		#endregion

		#region persistence

		internal void PersistChart(bool save, InfoDeserializer po, bool bAll)
		{
			PersistChart(save, (IPersistBase) po, bAll);
		}

		internal void PersistChart(bool save, InfoSerializer po, bool bAll)
		{
			PersistChart(save, (IPersistBase) po, bAll);
		}

		/// <summary>
		/// One routine writes and reads, so the field order of both directions is the same. The
		/// version comes first and decides the layout of what follows; bAll adds the data.
		/// </summary>
		// a collection: its items are written (XML without index, binary after its type) and read back
		const ObjFlags ListFlags = ObjFlags.NonEnumerated | ObjFlags.List | ObjFlags.Collection;

		internal void PersistChart(bool save, IPersistBase po, bool bAll)
		{
			if (acx == null || ade == null)
				CreateCoreComponents();
			int nVersion = FileVersionCurrent;
			po.Serialize("FileVersion", ref nVersion, 0);
			po.FileVersion = nVersion;
			if (save)
				po.FileMask = (int) (FileMask.Lines_n_Scales | FileMask.Labels | FileMask.Header | FileMask.Scale | FileMask.Title);
			int nMask = po.FileMask;
			po.Serialize("FileMask", ref nMask, 0);
			po.FileMask = nMask;
			po.Flags |= PersFlags.Properties;

			ade = (GlobalAttributes) Keep(po.Serialize("Global", ade, null, ObjFlags.None), ade);
			// the legend boxes (bars of the frame, which a deserialized chart lacks): a file makes
			// and shows those its type mask shows, then each bar reads its own state, shown or not
			if (aea != null)
			{
				if (!save)
				{
					ChartBarHelper.UpdateBarType(this, true, ade.IsType(ChartType.mLegendBox), adw, ChartType.mLegendBox);
					ChartBarHelper.UpdateBarType(this, true, ade.IsType(ChartType.mDataLegendBox), adx, ChartType.mDataLegendBox);
				}
				ChartBarHelper.SerializeLegendBox(this, po, !save, "LegendBox", adw, ChartType.mLegendBox);
				ChartBarHelper.SerializeLegendBox(this, po, !save, "SerLegBox", adx, ChartType.mDataLegendBox);
			}
			adb = (Axis) Keep(po.Serialize("AxisX", adb, null, ObjFlags.None), adb);
			ada = (Axis) Keep(po.Serialize("AxisY", ada, null, ObjFlags.None), ada);
			m_axisY2 = (Axis) Keep(po.Serialize("AxisY2", m_axisY2, null, ObjFlags.None), m_axisY2);
			ias = (TitleCollection) Keep(po.Serialize("Titles", ias, null, ListFlags), ias);
			adg = (SeriesAttributesCollection) Keep(po.Serialize("Series", adg, null, ListFlags), adg);
			adi = (ConstantLineCollection) Keep(po.Serialize("ConstantLines", adi, null, ListFlags), adi);
			m_stripes = (StripeCollection) Keep(po.Serialize("Stripes", m_stripes, null, ListFlags), m_stripes);
			adh = (PointAttributesCollection) Keep(po.Serialize("Points", adh, null, ListFlags), adh);
			m_conditional = (ConditionalAttributesCollection) Keep(po.Serialize("ConditionalAttributes", m_conditional, null, ListFlags), m_conditional);
			adk = (PaneCollection) Keep(po.Serialize("Panes", adk, null, ListFlags), adk);
			abz = (I3DX) Keep(po.Serialize("View", abz, null, ObjFlags.None), abz);

			Color clr = m_backColor;
			po.Serialize("BackColor", ref clr, Color.White);
			m_backColor = clr;
			po.Serialize("InsideColor", ref InsideColor, Color.White);
			int style = (int) m_ChartStyle;
			po.Serialize("Style", ref style, (int) DialogStyle);
			m_ChartStyle = (ChartStyle) style;
			string pal = m_paletteName;
			po.Serialize("Palette", ref pal, "Default");
			if (pal != m_paletteName)
			{
				m_paletteName = pal;
				acd = new ColorPalette(pal);
			}

			bool bData = bAll;
			po.Serialize("HasData", ref bData, false);
			if (bData)
			{
				abp = (SeriesData) Keep(po.Serialize("Data", abp, null, ObjFlags.None), abp);
				abp.SeriesLabels = (LabelList) Keep(po.Serialize("SeriesLabels", abp.SeriesLabels, null, ListFlags), abp.SeriesLabels);
				adb.labels = (LabelList) po.Serialize("PointLabels", adb.labels, null, ListFlags);
				abp.PointLabels = adb.labels;
			}
			SerializeOptions(po, !save);
			if (!save)
			{
				abp.Chart = this;
				abp.Plot = acx;
				ade.Chart = this;
				adc[0] = ada;
				adc[1] = m_axisY2;
				adc[2] = adb;
				foreach (object part in new object[] { adb, ada, m_axisY2, adg, ias, adi, m_stripes, adh, m_conditional, adk, abp.SeriesLabels, adb.labels })
					DrawingUtils.SetDisplayInfoRecursive(part, acx);
				adg.EnsureSeriesCount(Math.Max(0, abp.SeriesCount - 1));
				// data read in goes the way of OpenData/CloseData, as a bind's, so a data extension hears of it
				if (bData)
				{
					OpenData(DataAccessMode.Values, (int) DataAccessMode.Unchanged, (int) DataAccessMode.Unchanged);
					CloseData(DataAccessMode.Values);
				}
				OnSetProp(SetPropFlag.General);
			}
		}

		/// <summary>A reader may hand back a new part; without one the chart keeps its own.</summary>
		static object Keep(object read, object own)
		{
			return read != null ? read : own;
		}

		internal virtual void SerializeOptions(IPersistBase po, bool load)
		{
		}

		/// <summary>
		/// A reader creates no new part for a type the chart already owns: it reads into the
		/// chart's own.
		/// </summary>
		void OnCreateSerializedObject(object sender, EventArgs args)
		{
			CreateSerializedObjectEventArgs e = args as CreateSerializedObjectEventArgs;
			if (e == null || e.Type == null)
				return;
			if (e.Type == typeof(GlobalAttributes))
				e.Object = ade;
			else if (e.Type == typeof(SeriesData))
				e.Object = abp;
			else if (e.Type == typeof(TitleCollection))
				e.Object = ias;
			else if (e.Type == typeof(SeriesAttributesCollection))
				e.Object = adg;
			else if (e.Type == typeof(Chart3DRenderer))
				e.Object = abz;
			else if (e.Type == typeof(SeriesAttributes))
				e.Object = new SeriesAttributes(ade, adg.Count);
		}

		/// <summary>The size of an exported picture; empty means the size of the control.</summary>
		[Browsable(false)]
		public Size ExportSize
		{
			get { return m_exportSize; }
			set { m_exportSize = value; }
		}

		internal Image Export(FileFormat format, System.IO.IsolatedStorage.IsolatedStorageFileStream stream)
		{
			return Export(format, (Stream) stream);
		}

		/// <summary>
		/// Writes the chart in the format asked for; a picture format also gives the image back.
		/// </summary>
		public Image Export(FileFormat format, Stream stream)
		{
			switch (format)
			{
				case FileFormat.Auto:
				case FileFormat.Binary:
				case FileFormat.BinaryTemplate:
				{
					BinaryPersister bp = new BinaryPersister(stream);
					bp.Start(this, FileSignature, PersFlags.File, null);
					PersistChart(true, bp, format != FileFormat.BinaryTemplate);
					bp.End();
					return null;
				}
				case FileFormat.XML:
				{
					XmlPersistWriter xw = new XmlPersistWriter(stream, CultureInfo.InvariantCulture);
					xw.Start(this, FileSignature, PersFlags.File | PersFlags.XmlFormat, null);
					xw.Flags |= PersFlags.Named;	// attributes as elements of their names
					PersistChart(true, xw, true);
					xw.End();
					return null;
				}
				case FileFormat.Text:
				{
					StreamWriter sw = new StreamWriter(stream);
					WriteText(sw);
					sw.Flush();
					return null;
				}
				case FileFormat.Metafile:
				{
					Image img = GetMetafile(stream);
					return img;
				}
				default:
				{
					Image img = GetExportedImage(null);
					img.Save(stream, ImageFormat.Png);
					return img;
				}
			}
		}

		public Image Export(string fileName)
		{
			Image img = GetExportedImage(null);
			if (fileName != null)
				img.Save(fileName, ImageFormat.Png);
			return img;
		}

		/// <summary>
		/// The chart drawn into a bitmap of ExportSize, or of the control's size when ExportSize
		/// is empty.
		/// </summary>
		internal Image GetExportedImage(string unused)
		{
			Size sz = ExportSize.IsEmpty ? Size : ExportSize;
			if (sz.Width <= 0 || sz.Height <= 0)
				sz = new Size(Math.Max(1, sz.Width), Math.Max(1, sz.Height));
			Image img = aea.CreateBitmap(sz);
			// the chart is laid out into the bitmap now: its next paint lays it out for the screen
			// again, where the mouse finds the scroll bars
			Repaint();
			return img;
		}

		Image GetMetafile(Stream stream)
		{
			Size sz = ExportSize.IsEmpty ? Size : ExportSize;
			using (Graphics g = CreateGraphics())
			{
				IntPtr hdc = g.GetHdc();
				Metafile mf = new Metafile(stream, hdc, new Rectangle(0, 0, sz.Width, sz.Height), MetafileFrameUnit.Pixel);
				g.ReleaseHdc(hdc);
				return aea.DrawToMetafile(mf, sz);
			}
		}

		/// <summary>
		/// Tab separated: a header of series labels, then a row per point with its label and the
		/// values of every series.
		/// </summary>
		void WriteText(TextWriter w)
		{
			IDataArray values = (IDataArray) abp.Values;
			LabelList serLabels = abp.SeriesLabels;
			LabelList pointLabels = adb.labels;
			w.Write("");
			for (int s = 0; s < abp.SeriesCount; s++)
				w.Write("\t" + (serLabels != null && s < serLabels.Count ? serLabels[s] : ""));
			w.WriteLine();
			for (int p = 0; p < abp.PointCount; p++)
			{
				w.Write(pointLabels != null && p < pointLabels.Count ? pointLabels[p] : "");
				for (int s = 0; s < abp.SeriesCount; s++)
					w.Write("\t" + values[s, p].ToString(acr));
				w.WriteLine();
			}
		}

		internal void Import(FileFormat format, System.IO.IsolatedStorage.IsolatedStorageFileStream stream)
		{
			Import(format, (Stream) stream);
		}

		public void Import(FileFormat format, Stream stream)
		{
			switch (format)
			{
				case FileFormat.Auto:
				case FileFormat.Binary:
				case FileFormat.BinaryTemplate:
				{
					BinaryPersistReader br = new BinaryPersistReader(stream);
					if (!br.Start(this, FileSignature, PersFlags.File, new EventHandler(OnCreateSerializedObject)))
						throw new FormatException("Not a chart file");
					PersistChart(false, br, format != FileFormat.BinaryTemplate);
					br.End();
					break;
				}
				case FileFormat.XML:
				{
					XmlPersistReader xr = new XmlPersistReader(stream, this, CultureInfo.InvariantCulture);
					if (!xr.Start(this, FileSignature, PersFlags.File | PersFlags.XmlFormat, new EventHandler(OnCreateSerializedObject)))
						throw new FormatException("Not a chart file");
					// into the chart's own parts, which keep what the file leaves out as their default;
					// an axis is left out as visible, so each starts shown (a new chart's AxisY2 is hidden)
					xr.Flags |= PersFlags.Named | PersFlags.ProtectDefaultValues;
					foreach (Axis axis in new Axis[] { adb, ada, m_axisY2 })
						axis.style &= ~AxisStyle.Hide;
					PersistChart(false, xr, true);
					xr.End();
					break;
				}
				case FileFormat.Text:
					DataSource = new TextProvider(new StreamReader(stream));
					break;
				default:
					throw new NotSupportedException(format.ToString());
			}
		}

		#endregion

		#region event raisers

		protected internal virtual void OnPrePaint(WHEventArgs e) { }
		protected internal virtual void OnPostPaint(WHEventArgs e) { }
		protected internal virtual void OnGetAxisLabel(AxisLabelEventArgs e) { }
		protected internal virtual void OnGetPointLabel(PointLabelEventArgs e) { }
		protected internal virtual void OnPrePaintMarker(PaintMarkerEventArgs e) { }
		protected internal virtual void OnPaintMarker(PaintMarkerEventArgs e) { }
		protected internal virtual void OnProcessUrl(IUIObject uiObject) { }
		protected internal virtual void OnDoubleClick(MouseEventArgsX args) { }
		protected internal virtual void OnMouseDown(MouseEventArgsX args) { }
		protected internal virtual void OnMouseUp(MouseEventArgsX args) { }
		protected internal virtual void OnMouseMove(MouseEventArgsX args) { }
		protected internal virtual void OnUserScroll(AxisEventArgs e) { }
		protected internal virtual void OnInternalCommand(CommandUIEventArgs e) { }
		protected internal virtual void OnUserCommand(CommandUIEventArgs e) { }
		protected internal virtual void OnChangedByUser(ChangedByUserEventArgs e) { }
		protected internal virtual void OnDataChangedByUser(PointLabelEventArgs e) { }
		protected internal virtual void OnGetTip(GetTipEventArgs e) { }
		protected internal virtual void OnConditionalAttributes(ConditionalAttributesEventArgs e) { }
		protected internal virtual void OnAttributesChanged(EventArgs e) { }

		#endregion
	}
}
