using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal partial struct BarLayout
	{
		internal bool gk(IBarClient client, BarLayoutEventArgs e, Size szBorder) { throw new NotImplementedException(); }
		internal void UpdateAdornment(IAdornment adornment, IBarClient client) { throw new NotImplementedException(); }
		internal void UpdateLayout(IBarClient client) { throw new NotImplementedException(); }
	}
}
