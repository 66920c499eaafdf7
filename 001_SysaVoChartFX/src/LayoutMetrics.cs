/*
 * Placement and fill option values, plus a plain struct of edge, spacing and visibility fields.
 */
using System.Windows.Forms;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// The values are distinct powers of two without [Flags], so combined values print as numbers.
	/// </summary>
	internal enum PlacementMode : int
	{
		Leading = 1,
		Trailing = 2,
		NeedsRecalc = 4,
		RecalcSerIndex = 8,
	}

	internal enum FillMode : int
	{
		Outlined = 1,
		Filled = 2,
		Postback = 4,
		UrlNeedsFormatting = 8,
	}

	internal struct LayoutMetrics
	{
		public int Left;
		public int Top;
		public int Right;
		public int Bottom;
		public int Gap;
		public bool IsVertical;
		public int Offset;
		public System.Drawing.Size Size;
		public int Spacing;
		public bool IsEnabled;
		public bool IsVisible;
		public bool IsSelected;
	}
}
