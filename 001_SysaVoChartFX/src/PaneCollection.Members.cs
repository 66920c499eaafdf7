using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public sealed partial class PaneCollection
	{
		internal IUIObject RT(MarkerPaint paint, Rectangle[] clips) { throw new NotImplementedException(); }
		internal void RR(SetPropFlag flags, ref Rectangle r, IGraphicsEx gx) { throw new NotImplementedException(); }
	}
}
