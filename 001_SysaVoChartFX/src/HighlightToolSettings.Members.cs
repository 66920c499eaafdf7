using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public partial class HighlightToolSettings
	{
		internal IHighlightManager CurrentHighlight { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
	}
}
