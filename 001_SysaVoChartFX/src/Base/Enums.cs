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

	/// <summary>
	/// Codes of the per-series and per-point attributes. The e-names are the spellings of the
	/// series dialog (GlobalSeriesAttributes numbers them 0 to 31) for the same codes that
	/// PointAttributes.ApplyToBase reads. GlobalAttributes.FlagFor indexes its table of 35 multi
	/// flags with the code, so every code a PointAttributes stores stays below 35.
	/// </summary>
	public enum AttributeCode
	{
		TypeMask = 0,
		eFlags = TypeMask,
		CylSides = 1,
		eCylindrSides = CylSides,
		MarkerShape = 2,
		eMarkerShape = MarkerShape,
		MarkerSize = 3,
		eMarkerSize = MarkerSize,
		Picture = 4,
		eBackImage = Picture,
		Volume = 5,
		eVolume = Volume,
		LineWidth = 6,
		eBorderWidth = LineWidth,
		LineStyle = 7,
		eBorderStyle = LineStyle,
		BorderColor = 8,
		eBorderColor = BorderColor,
		PointLabelAlign = 9,
		eLabelAlign = PointLabelAlign,
		PointLabelAngle = 10,
		eLabelAngle = PointLabelAngle,
		Scheme = 11,
		eScheme = Scheme,
		BorderEffect = 12,
		eBorderEffect = BorderEffect,
		Color = 13,
		eColor = Color,
		AlternateColor = 14,
		eBackColor = AlternateColor,
		Link = 15,
		Smooth = 16,
		eSmoothFlags = Smooth,
		MarkerStep = 17,
		eMarkerStep = MarkerStep,
		Stacked = 18,
		eStacked = Stacked,
		Axis = 19,
		eAxis = Axis,
		Whichone = Axis,
		Gallery = 20,
		eGallery = Gallery,
		GalleryObj = Gallery,
		Pattern = 21,
		ePattern = Pattern,
		HiddenInLegend = 22,
		eVisible = HiddenInLegend,
		ExtendedAttributes = 23,
		eMarkerVisible = ExtendedAttributes,
		PointLabels = 24,
		eLess3DAngle = PointLabels,
		SeparateSlice = 25,
		eLabelOutside = SeparateSlice,
		PointLabelColor = 26,
		eLabelColor = PointLabelColor,
		PointLabelFont = 27,
		eLabelFont = PointLabelFont,
		Font = PointLabelFont,
		eLegend = 28,
		eLeg = eLegend,
		LinkDataSource = 29,
		LineStartCap = 30,
		eLineStartCap = LineStartCap,
		LineEndCap = 31,
		eLineEndCap = LineEndCap,
		InternalBorder = 32,
		Tag = 33,
		Multi = 34,
		IdFrame = 35,
		action = 36,
	}

	public enum BarEvent
	{
		// A legend (LegendBoxBase) answers under its own names the events BarControl, BarLayout
		// and the frame send, so each of its names has the value of the event it receives.
		Re_Preprocess = AddToFrame,
		Re_Init = Create,
		Recalc = UpdateLayout,
		Preprocess = ImModified,
		BestSize = 4,
		HalfTone = SetVisible,
		External = GetSpan,
		CommandMenu = RightClick,
		CustomToolReserveSizeChanged = GetDataProvider,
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
		View = 30,
		View_ShowValuesOnPoints = 93,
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

	[Flags]
	public enum CommandState
	{
		TriState = 0x1,
		bExpanded = 0x2,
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
		eldevexOwnerDraw = 0x200,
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
		BottomCenter = Bottom | Center,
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

	// The faces sit above the low 16 bits, which carry the border effect (Chart3DRenderer.Cube
	// reads it from there; Pyramid ORs its faces, 0xCF0000, with it). Back and Front are Up and
	// Down two bits higher (Bar swaps them for horizontal bars); Side is the four faces around a
	// bar, All3D all six.
	[Flags]
	public enum Face : long
	{
		Left = 1L << 16,
		Far = 1L << 17,
		Right = 1L << 18,
		Near = 1L << 19,
		Up = 1L << 20,
		Down = 1L << 21,
		Back = 1L << 22,
		Front = 1L << 23,
		Top = 1L << 24,
		Bottom = 1L << 25,
		RightEdge = 1L << 26,
		LeftEdge = 1L << 27,
		AlwaysPaintBottom3D = 1L << 28,
		// a slice of a curve area or of a stacked area: its front and back (F3), with the top and
		// bottom of its ribbon (F34)
		F3 = Near | Far,
		F34 = F3 | Top | Bottom,
		None = 0,
		ClusterSep = 1L << 32,
		Cap = 1L << 33,
		Side = Left | Far | Right | Near,
		All3D = Side | Top | Bottom,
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
		SingleBorderSided = ClosePath,	// a doughnut's slice: the renderer closes it round the hole
		SingleSided = StandardPath,	// a pie's or exploded slice: outlined all round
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
		PatchCount = 13,
		Cluster = 8,
		Index = 9,
		CreateObject = 10,
		ResetObject = 11,
		AttrList = 12,
		OhlcSeriesNum = Index,	// the price galleries answer the painter's Index call with their group's series
		RandomDesigner = 14,
		LegendItem = 15,
		Defaults = 16,
		Type = 17,
	}

	/// <summary>
	/// What a gallery supports and how it is painted. The names in the second column are the
	/// spellings the gallery classes use for the same bits; the literal values in
	/// GalleryObj (Line 5734, Scatter 5728, Radar 78, HiLow 39072, Pyramid 146934017,
	/// Pareto 136466506) and the masks in the UI (1, 0x8, 0x1000, 0x2000, 0x4000, 0x800000)
	/// read with this layout.
	/// </summary>
	[Flags]
	public enum GalleryProp : long
	{
		None = 0,
		AlwaysGlobal = 1L << 0,	// point legends show markers
		HasMarkers = AlwaysGlobal,
		Line = 1L << 1,			// Pareto's 136466506 has it alone: its own cumulative line needs the line pen
		ExtOne = Line,
		Connector = 1L << 2,
		Connected = Connector,
		IsRadar = Connector,
		NoSideBySide = 1L << 3,
		CanYGrid = NoSideBySide,
		Pie = 1L << 4,
		PIE = Pie,
		Pies = Pie,
		Pies3D = Pie,
		AllowSideBySide = Pie,
		XData = 1L << 5,
		X_DATA = XData,
		IsXY = XData,
		NumPrim = XData,
		Marker = 1L << 6,
		MARKERS = Marker,
		ExtInstance = Marker,
		SideBySideOverride = 1L << 7,
		Stacked = 1L << 8,
		Stacked100 = Stacked,
		HORIZ = 1L << 9,
		XMid = 1L << 10,
		IsOrdinal = XMid,
		Scroll = 1L << 11,
		ExtDisplayH = Scroll,
		HasAxes = 1L << 12,
		Cartesian = HasAxes,
		HasZero = HasAxes,
		bYAxis = HasAxes | XMid,	// as Line's 5734 and Scatter's 5728: a surface's points stand in their slots' middles
		No3D = 1L << 13,
		No3DView = 1L << 14,
		ExtraScrollAccounting = 1L << 15,
		Bar = 1L << 16,
		Basic = Bar,
		ComputePercentage = 1L << 17,
		VetScaled = ComputePercentage,
		SupportStacked = 1L << 18,
		StackUp = SupportStacked,
		ForceConnector = 1L << 19,
		Sup = 1L << 20,
		ExtTrans = Sup,
		Percentage = 1L << 21,
		Points2D = Percentage,
		MultiInstance = 1L << 22,
		CanSelectPoints = MultiInstance,
		MultiCluster = 1L << 23,
		bBehind = MultiCluster,
		DisableSilhoutteBars = 1L << 24,
		NonStandC = DisableSilhoutteBars,
		Picture = 1L << 25,
		GalleryText = 1L << 26,
		Exploding = GalleryText,
		AbsoluteValues = 1L << 27,
		ZeroBased = AbsoluteValues,
		AreaVisual = 1L << 28,
		HasBorders = AreaVisual,
		UsesAttributes = ExtraScrollAccounting,	// HiLow's 39072 carries it
		DoubleY = 1L << 30,
		InitialNone = 1L << 31,
		HasVariations = 1L << 32,
		HASGAP = HasAxes,			// painted point by point along the X axis
		Palette = 1L << 34,
		ExtPal = Palette,
		Polar = 1L << 35,
		Radar = Polar,
		Point3D = 1L << 36,
		NoZero = 1L << 37,
		Points = 1L << 38,
		Point = Points,
		Shape = 1L << 39,
		BarShaped = 1L << 40,
		NotScheme = 1L << 41,
		NoLegendMarkers = 1L << 42,
		bAttr = 1L << 43,
		bLog = 1L << 44,
		Multi1 = 0,
		PointFormat = 0,
		AxisControlMask = Stacked | HORIZ | No3D,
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
		DataPoint = 8,
		PointAttr = 64,
		Queued = 32768,
		// what a Highlighted event reports changed (HighlightSettings: refresh, point, series)
		RefreshData = 4096,
		RefreshDataPoint = 512,
		RefreshSeries = 1024,
		ClearPoint = 524288,
		ClearSeries = 1048576,
		Legend = 256,
		ShowUserLegend = 1024,
		NONE = 0,
		// the highlight's mode as HighlightSettings keeps it and the painters read it: active, its
		// scope (a series, a point in every series, a data point, point attributes), dimmed
		ModeEnabled = Active,
		ModeNone = 0,
		ModeDimNonHighlight = 16,
		ModeAttribute = PointAttr,
		ModePoint = 4,
		ModeSerie = DataPoint,
		ModeCluster = Series,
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

	/// <summary>
	/// Marks attributes that some series or point sets for itself. Bit n stands for the
	/// attribute with AttributeCode n, the order of GlobalAttributes' flag table; the names
	/// the painter tests (Marker, Stacked, Visible, Multiple, the ...Modified names) are the bits
	/// of their attributes.
	/// </summary>
	[Flags]
	public enum MultiFlag : long
	{
		TypeMask = 1L << 0,
		Volume = 1L << 1,
		Line = 1L << 2,
		Marker = Line,
		MarkerShapeModified = Line,
		Gallery = 1L << 3,
		MarkerSizeModified = Gallery,
		MarkerModified = Line | Gallery,
		GalleryIndex = 1L << 4,
		ImageModified = GalleryIndex,
		MarkerSize = 1L << 5,
		MarkerShape = 1L << 6,
		AreaFillMode = 1L << 7,
		LabelAngle = 1L << 8,
		BorderModified = MarkerShape | AreaFillMode | LabelAngle,
		Picture = 1L << 9,
		LabelAlignModified = Picture,
		f_LabelAlign = 1L << 10,
		LabelsAngleModified = f_LabelAlign,
		f_CylSides = 1L << 11,
		SchemeModified = f_CylSides,
		FillStyleModified = f_CylSides,
		Scheme = 1L << 12,
		BorderEffectModified = Scheme,
		ForeColorModified = 1L << 13,
		PointLabels = 1L << 14,
		BackColorModified = PointLabels,
		BorderEffect = 1L << 15,
		AngleStep = 1L << 16,
		SmoothFlags = 1L << 17,
		Stacked = 1L << 18,
		PointLabelFont = Stacked,
		PointLabelColor = 1L << 19,
		GalleryObj = 1L << 20,
		Multiple = GalleryObj,
		f_Fill = 1L << 21,
		PatternModified = f_Fill,
		f_MLines = 1L << 22,
		Visible = f_MLines,
		f_LBorder = 1L << 23,
		f_Grids = 1L << 24,
		f_Multi = 1L << 25,
		f_SerLegBox = 1L << 26,
		LabelColorModified = f_SerLegBox,
		LabelsFontModified = 1L << 27,
		NoHidden = 1L << 35,
		Visible2 = 1L << 36,
		LinkedAxes = 1L << 37,
		Predefined = 1L << 38,
		AroundAxis = 1L << 39,
		SimpleData = 1L << 40,
		Value2 = 1L << 41,
		bInterior = 1L << 42,
		bLine = 1L << 43,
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
		// a collection the axis keeps (labels, sections): written and read with its items
		FalsePresent = NonEnumerated | List | Collection,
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
		// A bar control paints itself whole: background, border adornment and client.
		BorderAndClient = Paint | DrawAdornment | DrawBack | Draw,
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
		RowColsize = 1L << 26,
		aw = 1L << 27,
		ax = 1L << 28,
		av = 1L << 4,
		ai = 1L << 29,
		al = 1L << 5,
		ar = 1L << 6,
		// The margin sides are the bits DrawingUtils.DockAreaToFlag makes from a DockArea
		// (1 << ordinal: Left 0, Top 1, Right 2, Bottom 3); X, Y, Width and Height name the same
		// sides as fields of the margin rectangle (left, top, right, bottom).
		X = Left,
		Y = Top,
		Width = Right,
		Height = Bottom,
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
		Bottom = 1L << 3,
		Left = 1L << 0,
		Top = 1L << 1,
		Right = 1L << 2,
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
		EdgeMarginLeft = X,
		EdgeMarginTop = Y,
		EdgeMarginRight = Width,
		EdgeMarginBottom = Height,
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
		Smoothing = ZValue,
		Markers = IgnoreWrap,
	}

	/// <summary>
	/// The two strings an IUIObject answers: its text (the tooltip) and its id (the postback id);
	/// the spellings different files use for one share its value.
	/// </summary>
	public enum UIString
	{
		Type = 0,
		Idname = 1,
		DataLabelName = 0,
		DataElementName = 1,
		ToolTip = 0,
		Text = 0,
		Id = 1,
		InfoText = 0,
		PostbackId = 1,
		NULL = 0,
		TYPENAME = 1,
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

	[Flags]
	public enum ACCUMFLAG
	{
		NONE = 0,
		TOTAL_SERIE = 1,
		TOTAL_VALUE = 2,
		ACUM_ALL_SERIES = 4,
		PRIMARY_ACCUM_MODE = 8,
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
