using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	[Flags]
	public enum AdornmentFlags
	{
		OptBorder = 0x1,
		Flat = 0x2,
		DrawDirect = 0x4,
	}

	public enum AdornmentItem
	{
		Background = 0,
		DrawingArea = 1,
		All = 2,
		Complete = 3,
		Window = 4,
		Border = 5,
	}

	[Flags]
	public enum AdornmentItemResult
	{
		Completed = (int)AdornmentFlags.DrawDirect,
	}

	public enum AttributeCode
	{
		eLegend = 0,
		eGallery = 1,
		eAxis = 2,
		eStacked = 3,
		eMarkerStep = 4,
		eSmoothFlags = 5,
		eVisible = 6,
		eColor = 7,
		GalleryObj = 8,
		Multi = 9,
		Link = 10,
		TypeMask = 11,
		CylSides = 12,
		MarkerShape = 13,
		MarkerSize = 14,
		Picture = 15,
		Volume = 16,
		LineWidth = 17,
		LineStyle = 18,
		BorderColor = 19,
		PointLabelAlign = 20,
		PointLabelAngle = 21,
		Scheme = 22,
		BorderEffect = 23,
		Color = 24,
		AlternateColor = 25,
		Smooth = 26,
		MarkerStep = 27,
		Stacked = 28,
		Axis = 29,
		Gallery = 30,
		Pattern = 31,
		HiddenInLegend = 32,
		ExtendedAttributes = 33,
		PointLabels = 34,
		SeparateSlice = 35,
		PointLabelColor = 36,
		PointLabelFont = 37,
		LineStartCap = 38,
		LineEndCap = 39,
		InternalBorder = 40,
		Tag = 41,
		LinkDataSource = 42,
		action = 43,
		Font = 44,
		Whichone = 45,
		IdFrame = 46,
		eFlags = 47,
		eCylindrSides = 48,
		eMarkerShape = 49,
		eMarkerSize = 50,
		eBackImage = 51,
		eVolume = 52,
		eBorderWidth = 53,
		eBorderStyle = 54,
		eBorderColor = 55,
		eLabelAlign = 56,
		eLabelAngle = 57,
		eScheme = 58,
		eBorderEffect = 59,
		eBackColor = 60,
		ePattern = 61,
		eMarkerVisible = 62,
		eLess3DAngle = 63,
		eLabelOutside = 64,
		eLabelColor = 65,
		eLabelFont = 66,
		eLineStartCap = 67,
		eLineEndCap = 68,
		eLeg = 69,
	}

	public enum BarEvent
	{
		Re_Preprocess = 0,
		Re_Init = 1,
		Recalc = 2,
		Preprocess = 3,
		BestSize = 4,
		HalfTone = 5,
		External = 6,
		CommandMenu = 7,
		CustomToolReserveSizeChanged = 8,
		Visible = 9,
		Create = 10,
		RightClick = 11,
		SizeChanged = 12,
		AddToFrame = 13,
		UpdateTools = 14,
		AutoToolTip = 15,
		UpdateRequest = 16,
		GetMinimumSize = 17,
		ResetMouseEventFlags = 18,
		UpdateLayout = 19,
		VisibleChanged = 20,
		GetSpan = 21,
		ReOrder = 22,
		SetVisible = 23,
		Refresh = 24,
		GetDataProvider = 25,
		ImModified = 26,
	}

	[Flags]
	public enum BarFlags
	{
		ProcessContextMenu = 0x1,
		Resizable = 0x2,
		ExplicitlyAdded = 0x4,
		Visible = 0x8,
		UsePropExternalGap = 0x10,
		Known = 0x20,
		Borders = 0x40,
		Titles = 0x80,
		Margins = 0x100,
		ManualSize = 0x200,
		DCTInternal = 0x400,
		DCTPanel = 0x800,
		DCTDisplay = 0x1000,
		AdornmentPane = 0x2000,
	}

	public enum ChartStyleEx
	{
	}

	public enum CommandEventNotify
	{
		Accept = 0,
		bNotify = 1,
		Click = 2,
	}

	public enum CommandMenuFlags
	{
		Right = 0,
		SetExtra = 1,
		bExternalConsumer = 2,
	}

	public enum CommandMenuPos
	{
		View = 0,
		View_ShowValuesOnPoints = 1,
	}

	[Flags]
	public enum CommandPaintFlags
	{
		bVisible = 0x1,
		bCmdDevelper = 0x2,
		bHeight = 0x4,
		bText = 0x8,
		bChecked = 0x10,
		bEnabled = 0x20,
		bFocusRect = 0x40,
		bNoSelection = 0x80,
		bQuesiMargin = 0x100,
		bListItem = 0x200,
		bShowFrame = 0x400,
	}

	public enum CommandState
	{
		TriState = 0,
		bExpanded = 1,
	}

	[Flags]
	public enum CommandStyle
	{
		Sub = 0x1,
		eldevexUseParentCmd = 0x2,
		eldevexCheckBox = 0x4,
		eldevexVertical = 0x8,
		eldevexColumnMajor = 0x10,
		eldevexSubCommand = 0x20,
		eldevexSubMenu = 0x40,
		eldevexShowInMenu = 0x80,
		eldevexValidList = 0x100,
	}

	[Flags]
	public enum ConstantFlag
	{
		Default = 0,
		NoLabel = 0x1,
		LineHidden = 0x2,
		InsideText = 0x4,
		DrawValue = 0x8,
		Hide = 0x10,
		CheckBounds = 0x20,
		Front = 0x40,
		ColorLine = 0x80,
	}

	[Flags]
	public enum DT
	{
		Right = 0x1,
		Left = 0x2,
		VWrap = 0x4,
		EndEllipsis = 0x8,
		NoClip = 0x10,
		BottomCenter = 0x20,
		VCenter = 0x40,
		Center = 0x80,
		Top = 0x100,
		Bottom = 0x200,
		WRP = 0x400,
		SINGLELINE = 0x800,
	}

	[Flags]
	public enum DataProviderFlags
	{
		NativeDesrcibed = 0x1,
		NativePositioning = 0x2,
		NativeResolution = 0x4,
		NativeSeriesDescribed = 0x8,
		NativeIndexing = 0x10,
		DynamicProperties = 0x20,
	}

	public enum ElementColor
	{
		Axis_Grid = 0,
		AxisText = 1,
		AxisAltBackground = 2,
		Back = 3,
		BackCustom = 4,
		ToolBack = 5,
		ToolText = 6,
		Font = 7,
		PixelLine = 8,
		TitleText = 9,
		Grid = 10,
		Default = 11,
		STRIPE = 12,
		SerieLabels = 13,
		LegLabels = 14,
		AxesHor = 15,
		BottomLabels = 16,
		CrCan = 17,
		GridPrimary = 18,
	}

	[Flags]
	public enum Face
	{
		Left = 0x1,
		Back = 0x2,
		Far = 0x4,
		Right = 0x8,
		Top = 0x10,
		Bottom = 0x20,
		Near = 0x40,
		RightEdge = 0x80,
		LeftEdge = 0x100,
		AlwaysPaintBottom3D = 0x200,
		Up = 0x400,
		Down = 0x800,
		F3 = 0x1000,
		F34 = 0x2000,
		None = 0,
		ClusterSep = 0x4000,
		Front = 0x8000,
		Cap = 0x10000,
		All3D = 0x20000,
		Side = 0x40000,
	}

	[Flags]
	public enum Flag3D
	{
		Horizontal = 0x1,
		SkipSide = 0x2,
		StandardPath = 0x4,
		ClosePath = 0x8,
		None = 0,
		InvertColor = 0x10,
		NoFrontBack = 0x20,
		SingleBorderSided = 0x40,
		SingleSided = 0x80,
		SidePoint = 0x100,
	}

	public enum GalleryAttribute
	{
		DataTypeDesign = 0,
		Picture = 1,
		Name = 2,
		Count = 3,
		NumPies = 4,
		ToolTipFormatEx = 5,
		SubSeries = 6,
		PatchCount = 7,
		Cluster = 8,
		Index = 9,
		CreateObject = 10,
		ResetObject = 11,
		AttrList = 12,
		OhlcSeriesNum = 13,
		RandomDesigner = 14,
		LegendItem = 15,
		Defaults = 16,
		Type = 17,
	}

	[Flags]
	public enum GalleryProp : long
	{
		AlwaysGlobal = 1L << 0,
		Stacked = 1L << 1,
		AxisControlMask = Stacked | HORIZ | No3D,
		Sup = 1L << 8,
		Pie = 1L << 4,
		PIE = Pie,
		HORIZ = 1L << 2,
		X_DATA = XData,
		HASGAP = 1L << 9,
		MARKERS = HasMarkers,
		InitialNone = 1L << 10,
		HasVariations = 1L << 11,
		Percentage = 1L << 15,
		Scroll = 1L << 12,
		ExtraScrollAccounting = 1L << 16,
		Connector = 1L << 17,
		No3D = 1L << 13,
		No3DView = 1L << 14,
		NoSideBySide = 1L << 3,
		Bar = 1L << 6,
		MultiCluster = 1L << 23,
		SupportStacked = 1L << 18,
		ForceConnector = 1L << 19,
		MultiInstance = 1L << 20,
		Picture = 1L << 21,
		UsesAttributes = 1L << 22,
		DoubleY = 1L << 24,
		SideBySideOverride = 1L << 25,
		DisableSilhoutteBars = 1L << 26,
		AreaVisual = 1L << 27,
		XMid = 1L << 28,
		AbsoluteValues = 1L << 29,
		XData = 1L << 5,
		Marker = HasMarkers,
		GalleryText = 1L << 30,
		Line = 1L << 31,
		Connected = Connector,
		ComputePercentage = 1L << 32,
		Points = 1L << 33,
		Shape = 1L << 34,
		NotScheme = 1L << 35,
		NonStandC = 1L << 36,
		HasZero = 1L << 37,
		NumPrim = 1L << 38,
		IsOrdinal = 1L << 39,
		ExtInstance = 1L << 40,
		IsRadar = 1L << 41,
		ExtOne = 1L << 42,
		HasBorders = 1L << 43,
		ExtPal = 1L << 44,
		None = 0,
		StackUp = 1L << 45,
		ExtTrans = 1L << 46,
		ZeroBased = 1L << 47,
		VetScaled = 1L << 48,
		CanSelectPoints = 1L << 49,
		HasMarkers = 1L << 50,
		CanYGrid = 1L << 51,
		Multi1 = 0,
		AllowSideBySide = 1L << 52,
		Exploding = 1L << 53,
		Points2D = 1L << 54,
		Stacked100 = 1L << 55,
		NoLegendMarkers = 1L << 56,
		bBehind = 1L << 57,
		bAttr = 1L << 58,
		bYAxis = 1L << 59,
		bLog = 1L << 60,
		// what every axis gallery has (Bar and its variants return it)
		Basic = HasAxes | HASGAP,
		ExtDisplayH = 1L << 61,
		PointFormat = 0,
		// the bit every axis gallery's literal properties carry (Line 5734, Scatter 5728, HiLow 39072,
		// Pareto 136466506) and Radar 78 and Pyramid 146934017 lack
		HasAxes = 1L << 12,
		Point3D = 1L << 62,
		NoZero = 1L << 63,
		IsXY = XData,
		BarShaped = Bar,
		Cartesian = HasAxes,
		Pies = Pie,
		Pies3D = Pie,
		Polar = IsRadar,
		Radar = IsRadar,
		Palette = ExtPal,
		Point = Points,
	}

	public enum GetInfoStringFlag
	{
		None = 0,
		Basic = 1,
	}

	[Flags]
	public enum GraphicsExCaps
	{
		NativeCurve = 0x1,
		Tension = 0x2,
		Smoothing = 0x4,
	}

	public enum HighlightEvent
	{
	}

	[Flags]
	public enum HighlightModes
	{
		ToolBackColor = 8,
		ToolMarker = 16,
		Active = 1,
		None = 0,
		LegendDimmedList = 32,
		ShowNonHighlighted = 64,
		ShowLegendV = 128,
		ShowLegendS = 2048,
		LegendSeriesText = 4096,
		LegendPointText = 8192,
		LegendSeriesPointText = 16384,
		Series = 2,
		DataPoint = 4,
		PointAttr = 512,
		Queued = 32768,
		RefreshData = 65536,
		RefreshDataPoint = 131072,
		RefreshSeries = 262144,
		ClearPoint = 524288,
		ClearSeries = 1048576,
		Legend = 256,
		ShowUserLegend = 1024,
		NONE = 0,
		ModeEnabled = 2097152,
		ModeNone = 0,
		ModeDimNonHighlight = 4194304,
		ModeAttribute = 8388608,
		ModePoint = 16777216,
		ModeSerie = 33554432,
		ModeCluster = 67108864,
		PointSel = 134217728,
		PanelSel = 268435456,
	}

	public enum HiliteFlags
	{
		bForeground = 0,
		bNormal = 1,
	}

	public enum InternalBorder
	{
	}

	public enum LayoutClientState
	{
		Begin = 0,
		End = 1,
		Ok = 2,
		Partial = 3,
	}

	[Flags]
	public enum LayoutFlag
	{
		None = 0,
		NewBitmap = 0x1,
		MakeNoBorder = 0x2,
		IncludeFixed = 0x4,
		IncludeFloat = 0x8,
		NoClient = 0x10,
		NoUpdate = 0x20,
		IncludeAttached = 0x40,
		ExpandAdornment = 0x80,
		Group = 0x100,
		All = 0x200,
	}

	[Flags]
	public enum MultiFlag : long
	{
		Stacked = 1L << 0,
		NoHidden = 1L << 1,
		Visible2 = 1L << 2,
		TypeMask = 1L << 3,
		Volume = 1L << 4,
		Line = 1L << 5,
		Gallery = 1L << 6,
		GalleryIndex = 1L << 7,
		MarkerSize = 1L << 8,
		MarkerShape = 1L << 9,
		AreaFillMode = 1L << 10,
		LabelAngle = 1L << 11,
		Picture = 1L << 12,
		f_LabelAlign = 1L << 13,
		f_CylSides = 1L << 14,
		Scheme = 1L << 15,
		PointLabels = 1L << 16,
		BorderEffect = 1L << 17,
		AngleStep = 1L << 18,
		SmoothFlags = 1L << 19,
		PointLabelFont = 1L << 20,
		PointLabelColor = 1L << 21,
		GalleryObj = 1L << 22,
		f_Fill = 1L << 23,
		f_MLines = 1L << 24,
		f_LBorder = 1L << 25,
		f_Grids = 1L << 26,
		f_Multi = 1L << 27,
		f_SerLegBox = 1L << 28,
		LinkedAxes = 1L << 29,
		Predefined = 1L << 30,
		AroundAxis = 1L << 31,
		ForeColorModified = 1L << 32,
		Multiple = 1L << 33,
		FillStyleModified = 1L << 34,
		Visible = 1L << 35,
		PatternModified = 1L << 36,
		BorderModified = 1L << 37,
		Marker = 1L << 38,
		LabelsFontModified = 1L << 39,
		LabelsAngleModified = 1L << 40,
		LabelColorModified = 1L << 41,
		LabelAlignModified = 1L << 42,
		ImageModified = 1L << 43,
		SchemeModified = 1L << 44,
		BackColorModified = 1L << 45,
		MarkerShapeModified = 1L << 46,
		MarkerSizeModified = 1L << 47,
		BorderEffectModified = 1L << 48,
		MarkerModified = 1L << 49,
		SimpleData = 1L << 50,
		Value2 = 1L << 51,
		bInterior = 1L << 52,
		bLine = 1L << 53,
	}

	[Flags]
	public enum ObjFlags
	{
		None = 0,
		Array = 0x1,
		Optional = 0x2,
		SaveSimple = 0x4,
		NonObject = 0x8,
		Saving = 0x10,
		Player = 0x20,
		Object = 0x40,
		AltForm = 0x80,
		New = 0x100,
		Clone = 0x200,
		AddName = 0x400,
		Item = 0x800,
		List = 0x1000,
		Expanded = 0x2000,
		// the binary writer stores an array as a path list (BinaryPersister), read back as ObjFlags.Array
		PathList = Array,
		Collection = 0x8000,
		Signature = 0x10000,
		Temporary = 0x20000,
		IncludeAssembly = 0x40000,
		// an array is written item by item with its index (XmlPersistWriter), read back as ObjFlags.Array
		NonIndexed = Array,
		NonEnumerated = 0x100000,
		TypeKnown = 0x200000,
		ReuseItems = 0x400000,
		CreateNew = 0x800000,
		FalsePresent = 0x1000000,
		Serialize = 0x2000000,
		Reference = 0x4000000,
		TypeOnly = 0x8000000,
	}

	public enum Ohlc
	{
		Open = 0,
		HiLowTwo = 1,
		HiLow = 2,
		Close = 3,
	}

	[Flags]
	public enum Outside
	{
		None = 0,
		Max = 0x1,
		Min = 0x2,
		XMax = 0x4,
		XMin = 0x8,
		// not outside: the names the galleries test for an unclipped point (Bubble tests None)
		Inside = None,
		NotClipped = None,
		InRange = None,
	}

	[Flags]
	public enum PaintBar : long
	{
		Export = 1L << 0,
		Printer = 1L << 1,
		Paint = 1L << 2,
		AdornmentsAndEvaluator = 1L << 3,
		BorderAndClient = 1L << 4,
		IsFixed = 1L << 5,
		IsFloat = 1L << 6,
		InNCPaint = 1L << 7,
		DisableChildPaints = 1L << 8,
		IsBitmapPaint = 1L << 9,
		ForManualDraw = 1L << 10,
		DoFrameBack = 1L << 11,
		AllowBranding = 1L << 12,
		IsInNCPaintTempFlag = 1L << 13,
		IsFrameBack = 1L << 14,
		NoFrameInfoUpdate = 1L << 15,
		ReturnDrawRect = 1L << 16,
		ExpandAdornment = 1L << 17,
		EnableChildPaints = 1L << 18,
		BackColor = 1L << 19,
		Forecolor = 1L << 20,
		Background = 1L << 21,
		PrompCoord = 1L << 22,
		Editing = 1L << 23,
		NoDebugSeek = 1L << 24,
		RubberOutline = 1L << 25,
		Panel = 1L << 26,
		DrawAdornment = 1L << 27,
		Hittest = 1L << 28,
		Height = 1L << 29,
		DrawBack = 1L << 30,
		Draw = 1L << 31,
		Client = 1L << 32,
		Foreground = 1L << 33,
	}

	[Flags]
	public enum PaintMarkFlags
	{
		HighlightChange = 0x1,
		UseXData = 0x2,
		Attrs = 0x4,
		FillStyleChanged = 0x8,
		PenChanged = 0x10,
		Looping = 0x20,
		DrawingMotion = 0x40,
		DrawingSerialValues = 0x80,
		ArrayElement = 0x100,
	}

	[Flags]
	public enum PersFlags
	{
		Named = 0x1,
		wantSize = 0x2,
		XmlFormat = 0x4,
		ProtectDefaultValues = 0x8,
		Borders = 0x10,
		InternetBase = 0x20,
		Default = 0,
		NotVersioned = 0x40,
		File = 0x80,
		CaseInsensitive = 0x100,
		Compatible = 0x200,
		ServerToWinForms = 0x400,
		Urls = 0x800,
		OldVersion = 0x1000,
		ChartFX_2_2_Compatible = 0x2000,
		Legacy = 0x4000,
		Properties = 0x8000,
		ChartFX_ = 0x10000,
	}

	[Flags]
	public enum PersonalizedFlags
	{
		Modified = 0x1,
	}

	[Flags]
	public enum PropFlags
	{
		PageRecalc = 0x1,
		Refresh = 0x2,
		Invalidate = 0x4,
		RecalcView = 0x8,
		RecalcSize = 0x10,
	}

	[Flags]
	public enum ScaleFlags
	{
		GlobalStackChange = 0x1,
		FirstXCross = 0x2,
		NoMinMax = 0x4,
		Recalc = 0x8,
		Validate = 0x10,
		CalcScale = 0x20,
		Decimate = 0x40,
		Printing = 0x80,
		MinOrMaxRecalculateAxis = 0x100,
		AxisWalls = 0x200,
		bottomRight = 0x400,
		cylinderOrCone = 0x800,
		hideMinXAxis = 0x1000,
		hideMaxXAxis = 0x2000,
		hideMaxValueAxis = 0x4000,
		hideMinValueAxis = 0x8000,
	}

	[Flags]
	public enum SetPropFlag : long
	{
		Full = -1,
		RowColsize = 1L << 0,
		aw = 1L << 1,
		ax = 1L << 2,
		av = 1L << 3,
		ai = 1L << 4,
		al = 1L << 5,
		ar = 1L << 6,
		X = 1L << 7,
		Y = 1L << 8,
		Width = 1L << 9,
		Height = 1L << 10,
		All = -1,
		NewLayout = 1L << 11,
		Layout = 1L << 12,
		ClientResizeDC = 1L << 13,
		PropertyPointer = 1L << 14,
		TailOff = 1L << 15,
		ShadowDisplacement = 1L << 16,
		AxisMax = 1L << 17,
		ChartInitialized = 1L << 18,
		AxisMin = 1L << 19,
		Axis = 1L << 20,
		ScreenCross = 1L << 21,
		AxisFormat = 1L << 22,
		ScaleInterval = 1L << 23,
		RunTimeFlags = Repaint | Invalidate,
		Data = 1L << 24,
		Repaint = 1L << 25,
		Bottom = 1L << 26,
		Left = 1L << 27,
		Top = 1L << 28,
		Right = 1L << 29,
		LabelsMask = Labels,
		AxisProp = AxisMax | AxisMin | Axis | AxisFormat | ScaleInterval | AxisXProps | AxisYProps,
		MainProp = Gallery | Series | Legend | Title,
		DataProp = Data | VisualData | Binding,
		GalleryProp = Gallery,
		ChartRepaint = 1L << 30,
		get_axis = 1L << 31,
		set_axis = 1L << 32,
		SizeHitTest = 1L << 33,
		RefreshUI = 1L << 34,
		WINPOS_ALL_LSET = X | Y | Width | Height,
		Draw = 1L << 35,
		Gallery = 1L << 36,
		General = -1,
		AxisXProps = 1L << 37,
		AxisYProps = 1L << 38,
		SeriesProps = 1L << 39,
		SetMarginsMask = EdgeMarginLeft | EdgeMarginTop | EdgeMarginRight | EdgeMarginBottom,
		EdgeMarginLeft = 1L << 40,
		EdgeMarginTop = 1L << 41,
		EdgeMarginRight = 1L << 42,
		EdgeMarginBottom = 1L << 43,
		Invalidate = 1L << 44,
		CalcMargins = 1L << 45,
		SimpleProp = 1L << 46,
		SetField = 1L << 47,
		Grids = 1L << 48,
		VisualData = 1L << 49,
		Scale = 1L << 50,
		Scroll = 1L << 51,
		Labels = 1L << 52,
		DataProviderTouched = 1L << 53,
		DataProviderModified = 1L << 54,
		Binding = 1L << 55,
		LegendBox = 1L << 56,
		REPAINT = 1L << 57,
		Series = 1L << 58,
		Legend = 1L << 59,
		Title = 1L << 60,
		NoInvalidate = 1L << 61,
		bForceResetGallery = 1L << 62,
		bApply = 1L << 63,
	}

	[Flags]
	public enum SmoothFlags
	{
		ZValue = 0x1,
		IgnoreWrap = 0x2,
		AntiAlias = 0x4,
		QualityMode = 0x8,
		Fill = 0x10,
		None = 0,
		Smoothing = 0x20,
		Markers = 0x40,
	}

	public enum UIString
	{
		Type = 0,
		Idname = 1,
		DataLabelName = 2,
		DataElementName = 3,
		ToolTip = 4,
		Text = 5,
		Id = 6,
		InfoText = 7,
		PostbackId = 8,
		NULL = 9,
		TYPENAME = 10,
	}

	public enum UITrackDirection
	{
		Horizontal = 0,
		Vertical = 1,
		Any = 2,
		Both = 3,
	}

	public enum UIValue
	{
		Link = 0,
		Point = 1,
		Series = 2,
		LinkProvider = 3,
		Color = 4,
		Line = 5,
		Font = 6,
		AttributesBase = 7,
		URL = 8,
		DataColor = 9,
		LabelColor = 10,
		Tag = 11,
		ShadowColor = 12,
		Swatch3 = 13,
		Swatch4 = 14,
		ToolTip = 15,
		TextColor = 16,
		PointIndex = 17,
		SeriesIndex = 18,
		LINK = 19,
		COLOR = 20,
	}

	public enum ACCUMFLAG
	{
		NONE = 0,
		TOTAL_SERIE = 1,
		TOTAL_VALUE = 2,
		ACUM_ALL_SERIES = 3,
		PRIMARY_ACCUM_MODE = 4,
	}

	public enum BorderCoreType
	{
		RECT = 0,
	}

	[Flags]
	public enum BorderCoreFlag
	{
		ALL = 0x1,
		ADJUSTED = 0x2,
	}
}
