using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	internal partial class CommandPaint
	{
		internal Brush brushBack;
		internal CommandPaint() { throw new NotImplementedException(); }
	}
}
