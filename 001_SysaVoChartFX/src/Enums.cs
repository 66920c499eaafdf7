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
	public enum AxesStyle
	{
		Outline = 0,
		Frame = 1,
		FullFrame = 2,
		Inside = 3,
	}

	public enum AxisFormat
	{
		// Number kinds first, date kinds from Date on: ScaleFactory, ValueFormat.IsDateFormat and
		// the axis page (0..4 numbers, 5..8 dates) compare against that order.
		FreeFloatingPoint = 0,
		None = 0,
		FreeDecimal = 1,
		Currency = 2,
		Scientific = 3,
		DoublePrecision = 3,
		Percent = 4,
		Percentage = 4,
		Date = 5,
		ShortDate = 5,
		LongDate = 6,
		Time = 7,
		DateTime = 8,
		Both = 8,
	}

	public enum AxisItem
	{
		PRIMARY_Y = 0,
		SECONDARY_Y = 1,
		AxisX = 2,
	}

	public enum AxisPosition
	{
		Default = 0,
		Far = 1,
	}

	[Flags]
	public enum AxisStyle
	{
		// The bits of the default style 0xE03828 (AxisBase) are AutoScale, ForceZeroInScaling,
		// KeepConstantStep, AutomaticTextOrientation, KeepGridStep, Fixed, PaintZero, FloatAtZero.
		NonNegativeStart = 0x1,
		HideLabels = 0x2,
		TicksMinor = 0x4,
		AutoScale = 0x8,
		Notify = 0x10,
		ForceZeroInScaling = 0x20,
		Hide = 0x40,
		Staggered = 0x80,
		Interlaced = 0x100,
		Inverted = 0x200,
		DiagonalX = 0x400,
		KeepConstantStep = 0x800,
		AutomaticTextOrientation = 0x1000,
		KeepGridStep = 0x2000,
		YConstant = 0x4000,
		FullRoundScale = 0x8000,
		HideText = 0x10000,
		IgnoreLabels = 0x20000,
		NoAxis = 0x40000,
		ReverseStack = 0x80000,
		GridFront = 0x100000,
		Fixed = 0x200000,
		PaintZero = 0x400000,
		FloatAtZero = 0x800000,
		InvertAxis = Inverted,
		WaveProc = 0x1000000,
		None = 0,
		ZoomDiscrete = 0x2000000,
		NoBlockGen = 0x4000000,
	}

	public enum BorderEffect
	{
		// None is 0: the painters test "nBorder != 0", and the options page maps the combo index
		// to the value, so the values run without gaps.
		None = 0,
		Raised = 1,
		Sunken = 2,
		Flat = 3,
		Highlighted = 4,
		ThreeD = 5,
		Shadow = 6,
		Dark = Flat,				// the painters ask it for a darker border of the fill (GetBorderEffectColor)
		Etched = 8,
		Inset = 9,
		FlatShadow = 10,
		ThreeDEdged = 11,
		Vertical = Dark,			// the series' default: a darker outline, which the price ticks are drawn with
		NONE = None,
	}

	[Flags]
	public enum ChartStyle
	{
		AllowEdit = 0x1,
		ScrollUp = 0x2,
		Periods3D = 0x4,
		GalleryGantt = 0x8,
		Color = 0x10,
		LegendTitle = 0x20,
		GalleryExtended = 0x40,
		Font = 0x80,
		SeriesTypeMixedProps = 0x100,
		AxisXLabelsProps = 0x200,
		PaletteGradient = 0x400,
		ReverseSeriesData = 0x800,
		AllowPointEditing = 0x1000,
		UseDefaultGalleryForData = 0x2000,
		UseDefaultGalleryForSeries = 0x4000,
		XY = 0x8000,
		NoRange = 0x10000,
		Stacked = 0x20000,
		TickMarks = 0x40000,
	}

	/// <summary>
	/// The type mask of the chart and of each series. PointAttributes and the legacy persistence
	/// read it as a 32-bit value, so every flag a series can set lies below bit 32; the spellings
	/// different files use for one flag share its value.
	/// </summary>
	[Flags]
	public enum ChartType : long
	{
		// The default mask: a line gallery draws its line in the series colour (Data) unless a
		// series or point clears the bit.
		Std = 1L << 0 | Data,
		Custom = 1L << 1,
		Border = 1L << 2,			// persisted inverted: the "Border" setting is true when this bit is clear
		NoBorder = Border,
		PointLabels = 1L << 3,
		Label = PointLabels,
		eLess3DAngle = PointLabels,
		Gallery3D = 1L << 4,
		Chart3D = Gallery3D,
		Z = Gallery3D,
		Area = Gallery3D,
		Gantt = Gallery3D,			// the toolbar's 3D command is checked by it (UpdateCommandStates)
		ToolBar = 1L << 5,
		MenuBar = 1L << 6,
		SerLegBox = 1L << 7,
		LegendBox = 1L << 8,
		UserLegendBox = 1L << 9,
		DataEditor = 1L << 10,
		MultipleColors = 1L << 11,
		Ascending = 1L << 12,
		eNoDraw = 1L << 13,
		HiddenInLegend = eNoDraw,
		Surface = 1L << 14,
		ExtendedAttributes = 1L << 15,
		eNoMarkers = ExtendedAttributes,
		SideBySide = 1L << 16,
		Bar = 1L << 17,
		Horizontal = Bar,
		PaintOverride = 1L << 18,
		Mesh = 1L << 19,
		Manhattan = 1L << 20,
		OneSerie = 1L << 21,
		Scatter = 1L << 22,
		Line = 1L << 23,
		Data = Line,
		ZValue = 1L << 24,
		Picture = 1L << 25,
		Connector = 1L << 26,
		Exemption = 1L << 27,
		XY = 1L << 28,
		Categorized = 1L << 29,
		Polar = Gallery3D,			// the line and Pareto painting test this bit for the 3D ribbon
		InternalBorder = 1L << 31,
		Radar = 1L << 32,
		Pie3D = 1L << 33,
		Pie = 1L << 34,
		NoPy3D = Gallery3D,			// the pyramid and radar painting make room for the oblique depth on this bit
		NoLg3D = 1L << 36,
		// The kinds of bar: a shown bar sets its kind in the chart's mask (written as 32 bits) and
		// is saved with its kind as an int ID, so each is the bit of its visibility setting.
		mLegendBox = LegendBox,
		mToolBar = ToolBar,
		mDataLegendBox = SerLegBox,
		mDataEditor = DataEditor,
		mUserLegendBox = UserLegendBox,
		mAnnEditToolBar = 1L << 30,
	}

	[Flags]
	public enum ChartTypeEx
	{
		ShadedPie = 0x1,
		Candle = 0x2,
		TitleInverted = 0x4,
		UseAxisDefaults = 0x8,
		Annotation = 0x10,
		GrayChart = 0x20,
		XML = 0x40,
		Surface = 0x80,
		OLAP = 0x100,
		Legend = 0x200,
		LegendData = 0x400,
		SuppressLighting = 0x800,
		CanvasOutline = 0x1000,
		FoldingLines = 0x2000,
		NoDisplay = 0x4000,
		AllowDataDraging = 0x8000,
		None = 0,
		Swap2Buttons = 0x10000,
		NoMinMax = 0x20000,
	}

	[Flags]
	public enum ClearDataFlag
	{
		All = Values | XValues | IniValues,
		Values = 0x2,
		XValues = 0x4,
		IniValues = 0x8,
	}

	/// <summary>
	/// Built-in command IDs. The table Tools.Commands holds each at position ID - LegendBox, so
	/// LegendBox is the first ID of the range the command bar reserves (0x7300) and the groups
	/// (Stacked0, Appearance2D, ColorsScheme2, AxisXScroll, AxisYScroll, BarOptionsTop) stay
	/// contiguous. The colour-list names that objects handle under their own name share one ID.
	/// </summary>
	public enum CommandID
	{
		LegendBox = 0x7300,
		Font = 0x7301,
		EditText = 0x7302,
		ExportFile = 0x7303,
		TitleMenu = 0x7304,
		SeriesTypeMixedProps = 0x7305,
		LegendBoxVisible = 0x7306,
		GridPrincipal = 0x7307,
		PrintPreview = 0x7308,
		Print = 0x7309,
		GridWhole = 0x730a,
		LegendTitleBox = 0x730b,
		SetPropsExtra = 0x730c,
		Smooth = 0x730d,
		LegendPopup = 0x730e,
		Palette = 0x730f,
		AxisX = 0x7310,
		AxisY = 0x7311,
		Grid = 0x7312,
		Properties = 0x7313,
		CopyToClipboard = 0x7314,
		SeriesColor = 0x7316,
		ShowLegend = SeriesColor,
		Line = SeriesColor,
		fxPalette = SeriesColor,
		Plot = 0x7317,
		LegendText = 0x7318,
		Text = LegendText,
		FontColor = LegendText,
		RightDepth = 0x7319,
		BottomDepth = 0x731a,
		Gridlines = 0x731b,
		SeriesBox = 0x731c,
		LabelsBox = 0x731d,
		GalleryList = 0x731e,
		Title = 0x731f,
		TitleBox = 0x7320,
		LabelsPopup = 0x7324,
		ChartMenu = 0x7325,
		LegendTitlePopup = 0x7326,
		GridSeriesMinor = 0x7327,
		Area = 0x7328,
		Slope = 0x7329,
		Shadows = 0x732b,
		GalleryFirst = 0x732c,
		Stacked0 = 0x7340,
		Appearance2D = 0x7343,
		ColorsScheme2 = 0x7347,
		ImportFile = 0x734c,
		Borders = 0x734d,
		GalleryPopup = 0x734e,
		GalleryGantt = 0x734f,
		BackgroundFill = 0x7350,
		PaletteName = 0x7351,
		AxisYVertical = 0x7352,
		SeriesTypeLine = 0x7353,
		GalleryStacked = 0x7354,
		SeriesAttr = 0x7355,
		GalleryPies = 0x7356,
		GalleryError = 0x7357,
		GalleryOHLC = 0x7358,
		GalleryPareto = 0x7359,
		Bubbles = 0x735a,
		View_ShowValuesOnPoints = 0x735d,
		Set = 0x735e,
		PointSkins = 0x7360,
		PointSkinsAll = 0x7361,
		ToolBarPlacement = 0x7367,
		BarOptionsTop = 0x7368,
		BarOptionsLeft = 0x7369,
		BarOptionsBottom = 0x736a,
		BarOptionsRight = 0x736b,
		ShowText = 0x736c,
		ClassOptions = 0x736d,
		AxisXScroll = 0x736e,
		AxisYScroll = 0x7374,
		UserLast = 0x75ff,
	}

	/// <summary>
	/// Context menus by their position in the command table; NONE shows no menu.
	/// </summary>
	public enum CommandMenu
	{
		NONE = -1,
		PointCtx = 91,
		Stripe = 95,
	}

	[Flags]
	public enum DataAccessMode
	{
		AddPoints = 0x1,
		ByRows = 0x2,
		// the channels: SeriesData stores Y, X and initial values under AnyPtY/AnyPtX/AnyPtIni
		Values = AnyPtY,
		XValues = AnyPtX,
		IniValues = AnyPtIni,
		AnyPt = AnyPtX | AnyPtIni | AnyPtY,
		AnyPtX = 0x40,
		AnyPtIni = 0x80,
		AnyPtY = 0x100,
		SubImage = 0x200,
		AppendPoint = 0x400,
		// count sentinels passed instead of a series or point count (SeriesData.OpenData)
		Unknown = -1,
		Unchanged = -2,
		AppendHead = 0x2000,
		AppendTail = 0x4000,
		ValuesOnly = 0x8000,
		NoRefresh = 0x10000,
		UseXData = 0x20000,
		AdjustAxis = 0x40000,
		ScrollLast = 0x80000,
	}

	public enum DataElement
	{
		UseYAsEntry = 0,
		UseX = 1,
	}

	[Flags]
	public enum DataStyle
	{
		None = 0,
		OxSerLabel = 0x1,
		OneKeyCol = 0x2,
		LastKeyCol = 0x4,
		YLabels = 0x8,
		Rows = 0x10,
		Stacking = 0x20,
		ClearLabels = 0x40,
		// the names the program gives: ByPoint keeps the series legends it set itself (it casts
		// 64 for it), the wide table of a series per value column is the standard binding
		ByPoint = ClearLabels,
		WideStandard = None,
		Shadows = None,
	}

	// the program writes the column types as numbers too: -2 unused, 1 label, 2 value, 3 X value
	public enum DataType
	{
		Unresolved = 0,
		Label = 1,
		Value = 2,
		XValue = 3,
		IniValue = 4,
		NotUsed = -2,
		KeyLabel = 6,
		SeriesIndex = 7,
		PointIndex = 8,
		Category = NotUsed,
		X = XValue,
		Y = Value,
	}

	public enum DockArea
	{
		Left = 0,
		Top = 1,
		Right = 2,
		Bottom = 3,
		None = 4,
	}

	[Flags]
	public enum Docked
	{
		// One bit for a horizontal bar (Top, Bottom), one for a vertical bar (Left, Right) and
		// one for the far side, so that "& Top", "& Left" and the masks below test the orientation.
		Top = 0x1,
		Left = 0x2,
		Bottom = 0x5,
		Right = 0x6,
		Floating = 0x10,
		Hidden = 0x20,
		Limits = 0x40,
		HCenter = 0x80,
		FillWithWeight = 0x1,
		FillWithMinSize = 0x2,
		FillWithMaxSize = 0x4,
		FillWithMinMaxSize = 0x4,
		Vertical = 0x2,
		Horz = 0x1,
		Vert = 0x2,
	}

	[Flags]
	public enum FileMask
	{
		AddUnknownBars = 0x1,
		Lines_n_Scales = 0x2,
		Labels = 0x4,
		Header = 0x8,
		Scale = 0x10,
		Title = 0x20,
	}

	/// <summary>
	/// The built-in galleries run from 1 to Gantt (20): the chart caches one gallery object per
	/// value in a table of 20. Names that spell the same gallery share its value. Surface is 10,
	/// the row Surface.GetProperties tells apart from Contour.
	/// </summary>
	public enum Gallery
	{
		Line = 1,
		Lines = Line,
		Area = 2,
		Scatter = 3,
		Error = Scatter,
		Pie = 4,
		Curve = 5,
		Pareto = 6,
		Step = 7,
		StepLine = Step,
		HighLow = 8,
		HiLow = HighLow,
		Cylinder = 9,
		Surface = 10,
		Radar = 11,
		Doughnut = 12,
		Pyramid = 13,
		PyramidRect = Pyramid,
		Bubble = 14,
		OpenHighLowClose = 15,
		Candle = OpenHighLowClose,
		PointFigure = OpenHighLowClose,
		Candlestick = 16,
		HiLowOpen = Candlestick,
		OpenHL = Candlestick,
		Contour = 17,
		CurveArea = 18,
		Bar = 19,
		Gantt = Bar,
	}

	public enum HighlightSpeed
	{
	}

	[Flags]
	public enum HitType
	{
		Legend = 0x1,
		LegendToolMask = 0x2,
		ConstantLine = 0x4,
		AttributesBase = 0x8,
		Title = 0x10,
		Series = 0x20,
		DataPoint = 0x40,
		None = 0,
		Inside = 0x80,
		ToolDraw = 0x100,
		ToolZoom = 0x200,
		XData = 0x400,
		Tailed = 0x800,
		Between = 0x1000,
		FixtureSubtext = 0x2000,
		Axis = 0x4000,
		AxisScrollBar = 0x8000,
		LegendBox = 0x10000,
		STRIPE = 0x20000,
		Point = 0x40000,
	}

	public enum ImageMode
	{
		Stretch = 0,
		Copy = 1,
		Fill = 2,
		Center = 3,
		LightBack = 4,
	}

	// the point label alignment is kept as DT (AttributesBase.m_wLabelAlign) and cast to this
	[Flags]
	public enum LabelAlign
	{
		Right = 0x1,
		Left = 0x2,
		VCenter = 0x40,
		Center = 0x80,
		Top = 0x100,
		Bottom = 0x200,
	}

	[Flags]
	public enum LegendBoxFlag
	{
		ShowMenu = 0x1,
		Wrap = 0x2,
		WrapAlign = 0x4,
		MarksAtBeginning = 0x8,
		ShowOverlays = 0x10,
		ShowIndividual = 0x20,
		UsePoints = 0x40,
	}

	public enum MarkerShape
	{
		None = 0,
		Round = Circle,
		Rect = Square,
		Picture = Image,
		Many = 4,
		Square = 5,
		Circle = 6,
		Triangle = 7,
		Diamond = 8,
		Solid_Circle = 9,
		LineVert = 10,
		LineHoriz = 11,
		Linecross = 12,
		Cross = 13,
		TriangleUp = 14,
		Image = 15,
		Shadow = 16,
	}

	public enum Orientation
	{
		Default = 0,
		Landscape = 1,
		Portrait = 2,
	}

	[Flags]
	public enum RealTimeStyle
	{
		Point = 0x1,
		Scroll = 0x2,
		ShowOnBar = 0x4,
	}

	public enum Scheme
	{
		None = 0,
		Solid = None,
		WhiteOut = 3,
		Pattern = 4,
		Hatch = Pattern,
		Bilinear = 5,
		OpenPattern = 6,
		ClosedPattern = 7,
		Gradient = 8,
		SunGlass = 9,
		Rainbow = 10,
	}

	public enum Shadow
	{
		Phong = 0,
		None = 1,
	}

	public enum Stacked
	{
		None = 0,
		NotStacked = None,
		Stacked = 1,
		Simple = Stacked,
		Percent = 2,
		Full = Percent,
	}

	public enum TickMark
	{
		Line = 0,
		None = 1,
		NotSet = 2,
		Outside = 3,
		Inside = 4,
		Cross = 5,
	}

	[Flags]
	public enum TitleFlag
	{
		MeasureDA = 0x1,
		PaintDA = 0x2,
		Clientarea = 0x4,
		DefaultOnly = 0x8,
		Detached = 0x10,
		MBI = 0x20,
		RAND = 0x40,
		Positioned = 0x80,
		FollowAxis = 0x100,
	}

	public enum ToolAlignment
	{
		Center = 0,
		Floating = 1,
		Left = 2,
		Right = 3,
		Spread = 4,
	}

	public enum ToolBorder
	{
		None = 0,
		Raised = 1,
		Etched = 2,
	}

	public enum YAxis
	{
		// The value is the index of the Y axis in the chart's axis collection.
		YAxis = 0,
		Main = 0,
		Primary = 0,
		PrimaryY = 0,
		Secondary = 1,
		SecondaryY = 1,
	}

	public enum EvaluatorFlags
	{
		None = 0,
	}

	public enum DataProviderEx
	{
		Resolution = 0,
	}
}
