using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal partial class ChartCommandHandler
	{
		internal void OnCommand(object sender, CommandsEventArgs e) { throw new NotImplementedException(); }
		internal void mn() { throw new NotImplementedException(); }
	}
}
