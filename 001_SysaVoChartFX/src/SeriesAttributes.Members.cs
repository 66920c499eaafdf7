using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public partial class SeriesAttributes
	{
		internal int yz;
		internal bool DL(AttributesBase attributes) { throw new NotImplementedException(); }
	}
}
