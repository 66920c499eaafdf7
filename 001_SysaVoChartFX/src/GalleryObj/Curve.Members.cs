using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.GalleryObj
{
	public sealed partial class Curve
	{
		internal void ComputeSpline(PaintMarkBase pb, int nFirst, int nLast) { throw new NotImplementedException(); }
		internal bool Paint(PaintMarkBase pb, int nFirst, int nLast, int nStep) { throw new NotImplementedException(); }
	}
}
