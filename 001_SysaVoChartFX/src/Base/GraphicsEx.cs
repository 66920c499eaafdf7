using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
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
	/// <summary>
	/// Wraps a Graphics for all chart drawing. The wrapper owns the Graphics and disposes it with
	/// itself, unless made with the flag false: ChartPanel.OnPaint hands in e.Graphics, which the
	/// paint event owns, and names itself as the control painted (the paint's clip, taken from
	/// the Graphics, is all the wrapper needs of it).
	/// </summary>
	internal partial class GraphicsEx : IGraphicsEx, IDisposable
	{
		// Lines and shapes are anti-aliased by these bits, text by the second set.
		const SmoothFlags LineSmoothing = SmoothFlags.Smoothing | SmoothFlags.Markers | SmoothFlags.AntiAlias;
		const SmoothFlags TextSmoothing = SmoothFlags.Smoothing | SmoothFlags.QualityMode;

		private Graphics m_graphics;
		private bool m_bOwnGraphics;
		private bool m_bClipped;
		private Region m_clipInitial;
		private SmoothFlags m_smooth;
		private GraphicsExCaps m_caps;
		private object m_currentObject;

		internal GraphicsEx(Graphics p0) : this(p0, true, null)
		{
		}

		internal GraphicsEx(Graphics p0, bool p1, ChartPanel p2)
		{
			m_graphics = p0;
			m_bOwnGraphics = p1;
			// A paint's Graphics comes clipped to the invalid area; clearing Clip goes back to it.
			Region clip = p0.Clip;
			if (clip.IsInfinite(p0))
				clip.Dispose();
			else
				m_clipInitial = clip;
			// The flags start as the Graphics stands, so a caller's own SmoothingMode is kept.
			if (p0.SmoothingMode == SmoothingMode.AntiAlias)
				m_smooth |= SmoothFlags.AntiAlias;
			else if (p0.SmoothingMode == SmoothingMode.HighQuality)
				m_smooth |= SmoothFlags.AntiAlias | SmoothFlags.QualityMode;
		}

		/// <summary>
		/// A Graphics compatible with the screen, for measuring text outside a paint.
		/// </summary>
		internal static GraphicsEx FromScreen()
		{
			return new GraphicsEx(Graphics.FromHwnd(IntPtr.Zero));
		}

		public void Dispose()
		{
			if (m_bOwnGraphics && m_graphics != null)
				m_graphics.Dispose();
			m_graphics = null;
			if (m_clipInitial != null)
			{
				m_clipInitial.Dispose();
				m_clipInitial = null;
			}
		}

		public Graphics Graphics
		{
			get { return m_graphics; }
			set
			{
				m_graphics = value;
				Smooth = m_smooth;
			}
		}

		/// <summary>
		/// null while no clip was set (or after null was set), else a copy of the clip that the
		/// caller owns. The Graphics keeps its own copy of a region set, so the caller may
		/// dispose that one after setting it. A paint's own clip stays in force under any region.
		/// </summary>
		public Region Clip
		{
			get { return m_bClipped ? m_graphics.Clip : null; }
			set
			{
				m_bClipped = value != null;
				if (m_clipInitial != null)
					m_graphics.Clip = m_clipInitial;
				else
					m_graphics.ResetClip();
				if (value != null)
					m_graphics.SetClip(value, CombineMode.Intersect);
			}
		}

		public SmoothFlags Smooth
		{
			get { return m_smooth; }
			set
			{
				m_smooth = value;
				if (m_graphics == null)
					return;
				if ((value & LineSmoothing) != 0)
					m_graphics.SmoothingMode = (value & SmoothFlags.QualityMode) != 0 ? SmoothingMode.HighQuality : SmoothingMode.AntiAlias;
				else
					m_graphics.SmoothingMode = SmoothingMode.None;
				m_graphics.TextRenderingHint = (value & TextSmoothing) != 0 ? TextRenderingHint.AntiAliasGridFit : TextRenderingHint.SingleBitPerPixelGridFit;
			}
		}

		/// <summary>
		/// Smoothing is reported while lines are anti-aliased; the other bits are as set.
		/// </summary>
		public GraphicsExCaps Caps
		{
			get
			{
				GraphicsExCaps caps = m_caps & ~GraphicsExCaps.Smoothing;
				if ((m_smooth & LineSmoothing) != 0)
					caps |= GraphicsExCaps.Smoothing;
				return caps;
			}
			set { m_caps = value; }
		}

		public object CurrentObject
		{
			get { return m_currentObject; }
			set { m_currentObject = value; }
		}

		public int GetFontHeight(Font p0)
		{
			return (int) Math.Ceiling(p0.GetHeight(m_graphics));
		}

		public SizeF MeasureString(string p0, Font p1)
		{
			return m_graphics.MeasureString(p0, p1);
		}

		public void FillRectangle(Brush p0, Rectangle p1) { m_graphics.FillRectangle(p0, p1); }
		public void FillRectangle(SolidBrush p0, Rectangle p1) { m_graphics.FillRectangle(p0, p1); }
		public void FillRectangle(Brush p0, int p1, int p2, int p3, int p4) { m_graphics.FillRectangle(p0, p1, p2, p3, p4); }
		public void FillRectangle(HatchBrush p0, int p1, int p2, int p3, int p4) { m_graphics.FillRectangle(p0, p1, p2, p3, p4); }
		public void FillRectangle(LinearGradientBrush p0, int p1, int p2, int p3, int p4) { m_graphics.FillRectangle(p0, p1, p2, p3, p4); }
		public void DrawRectangle(Pen p0, int p1, int p2, int p3, int p4) { m_graphics.DrawRectangle(p0, p1, p2, p3, p4); }

		public void FillEllipse(PathGradientBrush p0, int p1, int p2, int p3, int p4) { m_graphics.FillEllipse(p0, p1, p2, p3, p4); }
		public void FillEllipse(Brush p0, int p1, int p2, int p3, int p4) { m_graphics.FillEllipse(p0, p1, p2, p3, p4); }
		public void DrawEllipse(Pen p0, int p1, int p2, int p3, int p4) { m_graphics.DrawEllipse(p0, p1, p2, p3, p4); }

		public void FillPolygon(Brush p0, Point[] p1) { m_graphics.FillPolygon(p0, p1); }
		public void FillPolygon(LinearGradientBrush p0, Point[] p1) { m_graphics.FillPolygon(p0, p1); }
		public void DrawPolygon(Pen p0, Point[] p1) { m_graphics.DrawPolygon(p0, p1); }

		public void FillPath(Brush p0, GraphicsPath p1) { m_graphics.FillPath(p0, p1); }
		public void DrawPath(Pen p0, GraphicsPath p1) { m_graphics.DrawPath(p0, p1); }

		public void DrawArc(Pen p0, int p1, int p2, int p3, int p4, double p5, double p6) { m_graphics.DrawArc(p0, p1, p2, p3, p4, (float) p5, (float) p6); }
		public void DrawArc(Pen p0, int p1, int p2, int p3, int p4, float p5, double p6) { m_graphics.DrawArc(p0, p1, p2, p3, p4, p5, (float) p6); }
		public void DrawArc(Pen p0, int p1, int p2, int p3, int p4, int p5, int p6) { m_graphics.DrawArc(p0, p1, p2, p3, p4, p5, p6); }

		public void DrawLine(Pen p0, int p1, int p2, int p3, int p4) { m_graphics.DrawLine(p0, p1, p2, p3, p4); }

		public void DrawImage(Image p0, Rectangle p1) { m_graphics.DrawImage(p0, p1); }
		public void DrawImage(Image p0, int p1, int p2) { m_graphics.DrawImage(p0, p1, p2, p0.Width, p0.Height); }
		public void DrawImage(Image p0, Rectangle p1, int p2, int p3, int p4, int p5, GraphicsUnit p6, System.Drawing.Imaging.ImageAttributes p7) { m_graphics.DrawImage(p0, p1, p2, p3, p4, p5, p6, p7); }
		public void DrawImage(Image p0, RectangleF p1) { m_graphics.DrawImage(p0, p1); }

		public void DrawString(string p0, Font p1, Brush p2, Rectangle p3, StringFormat p4) { m_graphics.DrawString(p0, p1, p2, p3, p4); }
		public void DrawString(string p0, Font p1, Brush p2, int p3, int p4, StringFormat p5) { m_graphics.DrawString(p0, p1, p2, p3, p4, p5); }
	}
}
