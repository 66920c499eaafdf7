using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;
using DashStyle = System.Drawing.Drawing2D.DashStyle;
using LineCap = System.Drawing.Drawing2D.LineCap;

namespace SysaVo.ChartFX.Base
{
	public partial class LineInfo
	{
		internal int Width;
		internal Color Color;
		internal DashStyle DashStyle;
		internal LineCap StartCap;
		internal LineCap EndCap;
		internal void Serialize(bool p0, IPersistBase p1) { throw new NotImplementedException(); }
		internal Pen CreatePen(Color p0) { throw new NotImplementedException(); }
	}
}
