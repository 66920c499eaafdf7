using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal sealed partial class ColorPalette
	{
		internal Color PB(ElementColor element, Color color) { return ResolveColor(element, color); }
	}
}
