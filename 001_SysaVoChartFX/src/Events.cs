/*
 * Internal enumerations for tick kinds, paint and interaction bit flags, data type and state
 * flags, and shift directions. Several members share numeric values, so those members cannot be
 * told apart once stored as integers.
 */
using System;
using System.Security;
using System.Resources;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	using System.Security.Permissions;

	internal enum TickKind : int
	{
		None = 0,
		Minor = 1,
		Major = 2,
		Label = 3,
		Grid = 4,
		Custom = 5,
		// extension channels: ExtensionManager indexes its lists by these values
		MouseX = 2,
		Data = 4,
	}

	[Flags]
	internal enum ChartPaintFlags : int
	{
		Enabled = 1,
		Bordered = 32,
		Shadowed = 64,
		Rounded = 128,
		Framed = Bordered|Shadowed|Rounded,
		Clipped = 256,
		Rotated = 65536,
		Stretched = 131072,
		Tiled = 262144,
		Centered = 524288,
		Aligned = 1048576,
		Highlighted = 2097152,
		Selected = 4194304,
		Dimmed = 8388608,
		Hidden = 16777216,
		/// <summary>
		/// Default is 0, so HasFlag(Default) is true for every value.
		/// </summary>
		Default = 0,
		SetProp = 2,
		HasUrls = 4,
		DoingDataBinding = 8,
		AlignScreen = 16,
		uCustom1 = 512,
	}

	[Flags]
	internal enum InteractionFlags : int
	{
		None = 0,
		Hover = 1,
		Press = 2,
		Drag = 4,
		Focus = 8,
		Resize = 16,
		Select = 32,
		Scroll = 64,
		Zoom = 128,
		Pan = 256,
		Edit = 512,
		Drop = 1024,
		DataSet = 2048,
		Unnormalized = 4096,
		ShiftNext = 8192,
		DynPoints = 16384,
		RealAppend = 32768,
		PointChanged = 65536,
		Subset = 131072,
		ShiftCrnt = 262144,
		DataChanged = 524288,
		PendingRefresh = 1048576,
		Cleared = 2097152,
	}

	[Flags]
	internal enum DataFlags : int
	{
		None = 0,
		Numeric = 1,
		Text = 2,
		Date = 4,
		AnyValue = Numeric|Text|Date,
		/// <summary>
		/// Hidden and Internal share 32768, and Locked and Protected share 16384, so setting one of
		/// a pair sets the other.
		/// </summary>
		Hidden = 32768,
		Locked = 16384,
		ReadOnly = 8192,
		Protected = 16384,
		Internal = 32768,
	}

	internal enum ShiftDirection : int
	{
		Before = -1,
		Following = -2,
		Preceding = -3,
	}
}
