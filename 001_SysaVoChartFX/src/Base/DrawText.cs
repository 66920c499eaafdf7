using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	public partial class DrawText
	{
		internal static DrawText FromDT(Color p0, DT p1) { throw new NotImplementedException(); }
		internal static DrawText FromDT(Color p0, DT p1, int p2, int p3) { throw new NotImplementedException(); }
		internal StringAlignment Alignment;
		internal StringAlignment LineAlignment;
		internal void DrawString(IGraphicsEx p0, Font p1, string p2, ref Rectangle p3, Color p4) { throw new NotImplementedException(); }
		internal void DrawString(IGraphicsEx p0, Font p1, string p2, ref Rectangle p3) { throw new NotImplementedException(); }
		internal void DrawString(IGraphicsEx p0, Font p1, string p2, Point p3) { throw new NotImplementedException(); }
		internal void Dispose() { throw new NotImplementedException(); }
		internal Color Color;
		internal DrawText(Color p0, StringAlignment p1, StringAlignment p2) { throw new NotImplementedException(); }
		internal DrawText(Color p0, StringAlignment p1, StringAlignment p2, DT p3, int p4, int p5, bool p6) { throw new NotImplementedException(); }
		internal DrawText(DrawText p0, Color p1) { throw new NotImplementedException(); }
	}
}
