using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	internal partial class BrushPenProvider
	{
		internal void PopBrush(bool p0) { throw new NotImplementedException(); }
		internal void PopPen(bool p0) { throw new NotImplementedException(); }
		internal Brush GetBrush() { throw new NotImplementedException(); }
		internal Brush GetDepthBrush() { throw new NotImplementedException(); }
		internal Pen GetPen() { throw new NotImplementedException(); }
		internal Pen GetDepthPen() { throw new NotImplementedException(); }
	}
}
