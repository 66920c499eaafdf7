using System;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// Each value is a single bit, so sides combine with bitwise OR. Top plus Left gives 5.
	/// </summary>
	internal enum AnchorFlags
	{
		Top = 1,
		Bottom = 2,
		Left = 4,
		Right = 8,
		Axis = 16,
		KeepData = 32,
		MinMax = 64,
		ResetScale = 128,
		RoundedBlock = 256
	}
}

namespace SysaVo.ChartFX.Base
{
	internal enum LabelPosition
	{
		None,
		Near,
		Center,
		Far,
		Both = Near | Far
	}
	/// <summary>
	/// Feature02 gets 2 from the implicit increment after Feature01, so each low value stays one
	/// bit.
	/// </summary>
	internal enum ChartFeatures
	{
		Feature01 = 1,
		Feature02,
		Feature03 = 4,
		Feature04 = 8,
		Feature05 = 16,
		Feature06 = 32,
		Feature07 = 64,
		Feature08 = 128,
		Feature09 = 256,
		Feature10 = 512,
		Feature11 = 1024,
		Feature12 = 2048,
		Feature13 = 4096,
		Feature14 = 8192,
		Feature15 = 16384,
		Feature16 = 32768,
		Feature17 = 65536,
		Feature18 = 131072,
		Feature19 = 262144,   // 0x40000
		Feature20 = 524288,   // 0x80000
		Feature21 = 1048576,  // 0x100000
		Feature23 = 16777216, // 0x1000000
		Feature22 = 1073741824,
		Feature24 = 33554432,   // 0x2000000
		Feature25 = 67108864,   // 0x4000000
		Feature26 = 134217728,  // 0x8000000
		Feature27 = 268435456,  // 0x10000000
		Feature28 = 536870912,  // 0x20000000
		Feature29 = 1048576,    // 0x100000
		Feature30 = 1048576,    // 0x100000
		Feature31 = 2097152,    // 0x200000
		/// <summary>
		/// From here on the values span several bits, such as 0x300000 = 0x100000 | 0x200000.
		/// Compare them for equality rather than testing them as masks.
		/// </summary>
		Feature32 = 3145728,    // 0x300000
		Feature33 = 4194304,    // 0x400000
		Feature34 = 5242880,    // 0x500000
		Feature35 = 6291456,    // 0x600000
		Feature36 = 7340032,    // 0x700000
		Feature37 = 8388608,    // 0x800000
		Feature38 = 9437184,    // 0x900000
		Feature39 = 10485760,   // 0xA00000
		Feature40 = 11534336,   // 0xB00000
		Feature41 = 12582912,   // 0xC00000
		/// <summary>
		/// The licence fields and states below are single bits. The error codes after them are
		/// single bits among themselves; they are kept in their own variables, apart from Features.
		/// </summary>
		DateLimited = 0x1,
		SerialNumber = 0x2,
		TrialDays = 0x4,
		RegistrationId = 0x8,
		UserName = 0x10,
		Department = 0x20,
		ExtraData = 0x40,
		CheckType = 0x80,
		KeyType = 0x100,
		ExpiryDate = 0x200,
		Registration = 0x400,
		ComputerName = 0x800,
		KeyPath = 0x1000,
		HardwareId = 0x2000,
		WebSite = 0x4000,
		Level = 0x8000,
		TrialKey = 0x10000,
		FullKey = 0x20000,
		NoLicense = 0x40000,
		WebKeyFormat = 0x80000,
		Enabled = 0x100000,
		NeedsExpirationCheck = 0x200000,
		Invalid = 0x400000,
		Pending = 0x800000,
		CallerBound = 0x1000000,
		HardwareLocked = 0x2000000,
		WebLicense = 0x4000000,
		BadFormat = 0x1,
		NoAccess = 0x2,
		AccessError = 0x4,
		EmptyKey = 0x8,
		CorruptKey = 0x10,
		ecCorruptData = 0x20,
		ecCorruptSHA1 = 0x40,
		ecVerifyError = 0x80,
		ecInvalidData = 0x100,
		ecNoData = 0x200,
		ecExpired = 0x400,
		ecInvalidLicense = 0x800,
	}
}

namespace SysaVo.ChartFX
{
	/// <summary>
	/// Selected gets 2 implicitly, so every member is one bit and states combine. Enabled plus
	/// Hovered gives 5.
	/// </summary>
	[Flags]
	internal enum ViewFlags
	{
		Enabled = 1,
		Selected,
		Hovered = 4,
		Focused = 8
	}
	/// <summary>
	/// Foreground gets 2 implicitly. Background plus Border gives 9.
	/// </summary>
	[Flags]
	internal enum RenderFlags
	{
		Background = 1,
		Foreground,
		Shadow = 4,
		Border = 8,
		Highlight = 16
	}
	/// <summary>
	/// ShowLegend gets 2 implicitly. ShowTitle plus ShowGrid gives 5.
	/// </summary>
	[Flags]
	internal enum ChartOptions
	{
		ShowTitle = 1,
		ShowLegend,
		ShowGrid = 4,
		ShowLabels = 8,
		ShowTooltips = 16,
		ShowMarkers = 32
	}
	internal enum EventKind
	{
		Default = 1
	}
	/// <summary>
	/// Specifies the Highlighting procedures.
	/// </summary>
	public enum HighlightData
	{
		/// <summary>
		/// Specifies No Highlighting.
		/// </summary>
		None,
		/// <summary>
		/// Specifies automatic highlighting or the marker and/or entire series.
		/// </summary>
		Auto,
		/// <summary>
		/// Specifies that only the hovered marker will be highlighted.
		/// </summary>
		Marker,
		/// <summary>
		/// Specifies that only the hovered series will be highlighted.
		/// </summary>
		Series = 4
	}
	/// <summary>
	/// Specifies the file format of the file being read or written.
	/// </summary>
	public enum FileFormat
	{
		/// <summary>
		/// Specifies the ChartFX Binary file format.
		/// </summary>
		Binary,
		/// <summary>
		/// Specifies the ChartFX Binary template file format.
		/// </summary>
		BinaryTemplate,
		/// <summary>
		/// Specifies the XML file format.
		/// </summary>
		XML,
		/// <summary>
		/// Specifies a Text file format.
		/// </summary>
		Text,
		/// <summary>
		/// Specifies the Bitmap file format.
		/// </summary>
		Bitmap,
		/// <summary>
		/// Specifies a Metafile format.
		/// </summary>
		Metafile,
		/// <summary>
		/// Specifies the chart's own file format, the one the file dialogs offer first (binary).
		/// </summary>
		Auto
	}
	internal enum ToggleState
	{
		Off,
		On
	}
}
