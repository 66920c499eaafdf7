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
		Date = 0,
		None = 1,
		Percent = 2,
		Percentage = 3,
		Scientific = 4,
		Time = 5,
		DateTime = 6,
		LongDate = 7,
		FreeFloatingPoint = 8,
		FreeDecimal = 9,
		Currency = 10,
		ShortDate = 11,
		Both = 12,
		DoublePrecision = 13,
	}

	public enum AxisItem
	{
		AxisX = 0,
		PRIMARY_Y = 1,
	}

	public enum AxisPosition
	{
		Default = 0,
		Far = 1,
	}

	[Flags]
	public enum AxisStyle
	{
		NonNegativeStart = 0x1,
		KeepConstantStep = 0x2,
		KeepGridStep = 0x4,
		AutomaticTextOrientation = 0x8,
		HideLabels = 0x10,
		TicksMinor = 0x20,
		AutoScale = 0x40,
		Notify = 0x80,
		Hide = 0x100,
		ForceZeroInScaling = 0x200,
		Staggered = 0x400,
		Interlaced = 0x800,
		Inverted = 0x1000,
		DiagonalX = 0x2000,
		YConstant = 0x4000,
		FullRoundScale = 0x8000,
		FloatAtZero = 0x10000,
		HideText = 0x20000,
		IgnoreLabels = 0x40000,
		NoAxis = 0x80000,
		ReverseStack = 0x100000,
		Fixed = 0x200000,
		GridFront = 0x400000,
		PaintZero = 0x800000,
		InvertAxis = Inverted,
		WaveProc = 0x1000000,
		None = 0,
		ZoomDiscrete = 0x2000000,
		NoBlockGen = 0x4000000,
	}

	public enum BorderEffect
	{
		Sunken = 0,
		Flat = 1,
		Raised = 2,
		Highlighted = 3,
		Vertical = 4,
		Inset = 5,
		ThreeD = 6,
		Shadow = 7,
		Dark = 8,
		None = 9,
		NONE = 10,
		Etched = 11,
		FlatShadow = 12,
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

	[Flags]
	public enum ChartType : long
	{
		Std = 1L << 0,
		Custom = 1L << 1,
		Border = 1L << 2,
		PointLabels = 1L << 3,
		Gallery3D = 1L << 4,
		ToolBar = 1L << 5,
		MenuBar = 1L << 6,
		SerLegBox = 1L << 7,
		LegendBox = 1L << 8,
		UserLegendBox = 1L << 9,
		DataEditor = 1L << 10,
		MultipleColors = 1L << 11,
		Ascending = 1L << 12,
		eNoDraw = 1L << 13,
		Surface = 1L << 14,
		mLegendBox = 1L << 15,
		mToolBar = 1L << 16,
		mDataLegendBox = 1L << 17,
		mDataEditor = 1L << 18,
		mUserLegendBox = 1L << 19,
		mAnnEditToolBar = 1L << 20,
		HiddenInLegend = 1L << 21,
		ExtendedAttributes = 1L << 22,
		InternalBorder = 1L << 23,
		Area = 1L << 24,
		Gantt = 1L << 25,
		Mesh = 1L << 26,
		Manhattan = 1L << 27,
		Scatter = 1L << 28,
		Bar = 1L << 29,
		XY = 1L << 30,
		Categorized = 1L << 31,
		Connector = 1L << 32,
		// the 3D flag has one bit: the legacy "Chart3D" entry stores Gallery3D (GlobalAttributes)
		// and the type mask is written as an Int32, so no 3D bit may lie above bit 31
		Z = Gallery3D,
		SideBySide = 1L << 34,
		PaintOverride = 1L << 35,
		Label = 1L << 36,
		Exemption = 1L << 37,
		ZValue = 1L << 38,
		NoBorder = 1L << 39,
		Data = 1L << 40,
		Line = 1L << 41,
		eNoMarkers = 1L << 42,
		eLess3DAngle = 1L << 43,
		NoPy3D = 1L << 44,
		NoLg3D = 1L << 45,
		Picture = 1L << 46,
		Chart3D = Gallery3D,
		OneSerie = 1L << 48,
		Horizontal = 1L << 49,
		Polar = 1L << 50,
		Radar = 1L << 51,
		Pie3D = 1L << 52,
		Pie = 1L << 53,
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
		All = 0x1,
		Values = 0x2,
		XValues = 0x4,
		IniValues = 0x8,
	}

	public enum CommandID
	{
		ShowLegend = 0,
		Gridlines = 1,
		BarOptionsTop = 2,
		BarOptionsLeft = 3,
		BarOptionsBottom = 4,
		BarOptionsRight = 5,
		ClassOptions = 6,
		ToolBarPlacement = 7,
		Font = 8,
		Line = 9,
		Text = 10,
		ShowText = 11,
		FontColor = 12,
		EditText = 13,
		TitleMenu = 14,
		AxisXScroll = 15,
		AxisYScroll = 16,
		LegendBox = 17,
		GalleryPopup = 18,
		GalleryGantt = 19,
		GalleryPies = 20,
		LegendTitlePopup = 21,
		GalleryError = 22,
		GalleryOHLC = 23,
		GalleryPareto = 24,
		Bubbles = 25,
		Area = 26,
		Stacked0 = 27,
		Appearance2D = 28,
		ColorsScheme2 = 29,
		Smooth = 30,
		Palette = 31,
		AxisYVertical = 32,
		SeriesTypeLine = 33,
		Slope = 34,
		LegendBoxVisible = 35,
		GridWhole = 36,
		GridPrincipal = 37,
		LegendTitleBox = 38,
		SeriesAttr = 39,
		GridSeriesMinor = 40,
		LabelsBox = 41,
		SetPropsExtra = 42,
		Shadows = 43,
		Borders = 44,
		SeriesTypeMixedProps = 45,
		GalleryStacked = 46,
		RightDepth = 47,
		BottomDepth = 48,
		UserLast = 49,
		LegendPopup = 50,
		TitleBox = 51,
		Title = 52,
		AxisX = 53,
		SeriesBox = 54,
		AxisY = 55,
		Grid = 56,
		LabelsPopup = 57,
		BackgroundFill = 58,
		Plot = 59,
		LegendText = 60,
		SeriesColor = 61,
		PaletteName = 62,
		PointSkins = 63,
		PointSkinsAll = 64,
		View_ShowValuesOnPoints = 65,
		Set = 66,
		fxPalette = 67,
	}

	public enum CommandMenu
	{
		NONE = 0,
		PointCtx = 1,
		Stripe = 2,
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
	}

	public enum DataType
	{
		Value = 0,
		Label = 1,
		XValue = 2,
		Unresolved = 3,
		IniValue = 4,
		NotUsed = 5,
		KeyLabel = 6,
		SeriesIndex = 7,
		PointIndex = 8,
	}

	public enum DockArea
	{
		Right = 0,
		Bottom = 1,
		Left = 2,
		None = 3,
		Top = 4,
	}

	[Flags]
	public enum Docked
	{
		Top = 0x1,
		Left = 0x2,
		Bottom = 0x4,
		Right = 0x8,
		Floating = 0x10,
		Hidden = 0x20,
		Limits = 0x40,
		FillWithWeight = 0x80,
		FillWithMinSize = 0x100,
		FillWithMaxSize = 0x200,
		FillWithMinMaxSize = 0x400,
		Vertical = 0x800,
		Horz = 0x1000,
		Vert = 0x2000,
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

	public enum Gallery
	{
		Bar = 1,
		Line = 3,
		Step = 4,
		Area = 5,
		Scatter = 6,
		Pie = 7,
		Doughnut = 8,
		Bubble = 9,
		Radar = 10,
		HighLow = 11,
		OpenHighLowClose = 12,
		Candlestick = 13,
		Curve = 14,
		CurveArea = 15,
		Pareto = 16,
		Surface = 17,
		Contour = 18,
		Pyramid = 19,
		// the last built-in gallery: values above it are extension galleries (GlobalAttributes)
		Gantt = 20,
		PointFigure = 21,
		OpenHL = 22,
		Error = 23,
		PyramidRect = 24,
		// the names the gallery objects and the program use for the built-in ones above
		Lines = Line,
		HiLow = HighLow,
		HiLowOpen = OpenHighLowClose,
		Candle = Candlestick,
		StepLine = Step,
		Cylinder = 29,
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

	public enum LabelAlign
	{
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
		Round = 0,
		Rect = 1,
		Picture = 2,
		None = 3,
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
		Solid = 1,
		Hatch = 2,
		WhiteOut = 3,
		Pattern = 4,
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
		Stacked = 0,
		Full = 1,
		None = 2,
		Simple = 3,
		Percent = 4,
		NotStacked = 5,
	}

	public enum TickMark
	{
		Line = 0,
		None = 1,
		NotSet = 2,
		Outside = 3,
		Inside = 4,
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
	}

	public enum ToolBorder
	{
		None = 0,
		Raised = 1,
	}

	public enum YAxis
	{
		YAxis = 0,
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
