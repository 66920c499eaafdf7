using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public sealed partial class ValueFormat
	{
		internal bool bfg { get { throw new NotImplementedException(); } }
	}
}
