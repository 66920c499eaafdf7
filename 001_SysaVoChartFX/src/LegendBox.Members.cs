using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public sealed partial class LegendBox
	{
		internal void ResetCache() { throw new NotImplementedException(); }
	}
}
