using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;
using HatchBrush = System.Drawing.Drawing2D.HatchBrush;
using LinearGradientBrush = System.Drawing.Drawing2D.LinearGradientBrush;
using PathGradientBrush = System.Drawing.Drawing2D.PathGradientBrush;
using GraphicsPath = System.Drawing.Drawing2D.GraphicsPath;

namespace SysaVo.ChartFX.Base
{
	internal partial class GraphicsEx : IGraphicsEx, IDisposable
	{
		public void Dispose() { throw new NotImplementedException(); }
		public void FillRectangle(Brush p0, int p1, int p2, int p3, int p4) { throw new NotImplementedException(); }
		public void DrawLine(Pen p0, int p1, int p2, int p3, int p4) { throw new NotImplementedException(); }
		public void DrawString(string p0, Font p1, Brush p2, Rectangle p3, StringFormat p4) { throw new NotImplementedException(); }
		public SizeF MeasureString(string p0, Font p1) { throw new NotImplementedException(); }
		internal static GraphicsEx FromScreen() { throw new NotImplementedException(); }
		internal GraphicsEx(Graphics p0) { throw new NotImplementedException(); }
		internal GraphicsEx(Graphics p0, bool p1, ChartPanel p2) { throw new NotImplementedException(); }
		public SmoothFlags Smooth { get; set; }
		public void FillRectangle(Brush p0, Rectangle p1) { throw new NotImplementedException(); }
		public void FillRectangle(SolidBrush p0, Rectangle p1) { throw new NotImplementedException(); }
		public void FillRectangle(HatchBrush p0, int p1, int p2, int p3, int p4) { throw new NotImplementedException(); }
		public void FillRectangle(LinearGradientBrush p0, int p1, int p2, int p3, int p4) { throw new NotImplementedException(); }
		public void DrawImage(Image p0, Rectangle p1) { throw new NotImplementedException(); }
		public void DrawImage(Image p0, int p1, int p2) { throw new NotImplementedException(); }
		public void DrawImage(Image p0, Rectangle p1, int p2, int p3, int p4, int p5, GraphicsUnit p6, System.Drawing.Imaging.ImageAttributes p7) { throw new NotImplementedException(); }
		public void DrawImage(Image p0, RectangleF p1) { throw new NotImplementedException(); }
		public Graphics Graphics { get; set; }
		public object CurrentObject { get; set; }
		public int GetFontHeight(Font p0) { throw new NotImplementedException(); }
		public void FillEllipse(PathGradientBrush p0, int p1, int p2, int p3, int p4) { throw new NotImplementedException(); }
		public void FillEllipse(Brush p0, int p1, int p2, int p3, int p4) { throw new NotImplementedException(); }
		public void DrawString(string p0, Font p1, Brush p2, int p3, int p4, StringFormat p5) { throw new NotImplementedException(); }
		public GraphicsExCaps Caps { get; set; }
		public void FillPolygon(Brush p0, Point[] p1) { throw new NotImplementedException(); }
		public void FillPolygon(LinearGradientBrush p0, Point[] p1) { throw new NotImplementedException(); }
		public void DrawPolygon(Pen p0, Point[] p1) { throw new NotImplementedException(); }
		public void DrawRectangle(Pen p0, int p1, int p2, int p3, int p4) { throw new NotImplementedException(); }
		public void DrawEllipse(Pen p0, int p1, int p2, int p3, int p4) { throw new NotImplementedException(); }
		public void FillPath(Brush p0, GraphicsPath p1) { throw new NotImplementedException(); }
		public void DrawPath(Pen p0, GraphicsPath p1) { throw new NotImplementedException(); }
		public void DrawArc(Pen p0, int p1, int p2, int p3, int p4, double p5, double p6) { throw new NotImplementedException(); }
		public void DrawArc(Pen p0, int p1, int p2, int p3, int p4, float p5, double p6) { throw new NotImplementedException(); }
		public void DrawArc(Pen p0, int p1, int p2, int p3, int p4, int p5, int p6) { throw new NotImplementedException(); }
		public Region Clip { get; set; }
	}
}
