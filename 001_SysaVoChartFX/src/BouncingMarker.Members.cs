using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal partial class BouncingMarker
	{
		internal BouncingMarker(System.Windows.Forms.Control control, ColorPalette palette, int remaining) { throw new NotImplementedException(); }
		internal void Stop() { throw new NotImplementedException(); }
	}
}
