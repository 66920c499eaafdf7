using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	internal sealed partial class ChartLicense
	{
		internal bool R0() { throw new NotImplementedException(); }
		internal string R4() { throw new NotImplementedException(); }
	}
}
