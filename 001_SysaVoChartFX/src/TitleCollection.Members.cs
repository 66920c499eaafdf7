using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public sealed partial class TitleCollection
	{
		internal IUIObject LC(MarkerPaint paint, bool inside) { throw new NotImplementedException(); }
		internal void LB(SetPropFlag flags, ref Rectangle r, IGraphicsEx gx) { throw new NotImplementedException(); }
	}
}
