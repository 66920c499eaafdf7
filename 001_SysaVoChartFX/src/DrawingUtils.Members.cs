using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal partial class DrawingUtils
	{
		internal static Rectangle[] SK(ref RECT rcControl, ref RECT rcChart, int nHeight) { throw new NotImplementedException(); }
	}
}
