using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public sealed partial class LabelList
	{
		internal bool dependentAxis;
		internal LabelList() { throw new NotImplementedException(); }
		internal int MaxCount { get { throw new NotImplementedException(); } }
		internal int avd { get { throw new NotImplementedException(); } }
		internal void ND(IGraphicsEx gx, Font font) { throw new NotImplementedException(); }
	}
}
