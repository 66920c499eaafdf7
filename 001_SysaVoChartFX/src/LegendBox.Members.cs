using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public sealed partial class LegendBox
	{
		/// <summary>
		/// Drops the measured grid, so that the next paint takes the labels and colours anew.
		/// </summary>
		internal void ResetCache()
		{
			DirtyFlags |= PlacementMode.NeedsRecalc;
			if (BarHost != null)
				Invalidate();
		}
	}
}
