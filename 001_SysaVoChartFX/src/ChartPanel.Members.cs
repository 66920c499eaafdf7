using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal sealed partial class ChartPanel
	{
		internal IUIObject afu;
		UITrackDirection IUIObjectTrack.BeginMouseTrack(int x, int y) { throw new NotImplementedException(); }
		internal IUIObject HC(MarkerPaint cjInst, bool inside, int x, int y, ref Point point, ref object objTag) { throw new NotImplementedException(); }
	}
}
