using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	sealed internal partial class ScrollBarState
	{
		internal void BeginTrack(int x, int y) { throw new NotImplementedException(); }
		internal void StartDrag(int x, int y) { throw new NotImplementedException(); }
		internal void DoPaint(IGraphicsEx gx, Color bkgnd, Color fore) { throw new NotImplementedException(); }
	}
}
