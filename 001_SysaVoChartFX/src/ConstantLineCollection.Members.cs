using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public sealed partial class ConstantLineCollection
	{
		internal IUIObject RI(MarkerPaint paint) { throw new NotImplementedException(); }
	}
}
