using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// Text layout of the chart: alignment in a rectangle or about a point, word wrap or end
	/// ellipsis, clipping, and rotation in tenths of a degree (escapement, counter-clockwise).
	/// </summary>
	public partial class DrawText
	{
		internal StringAlignment Alignment;
		internal StringAlignment LineAlignment;
		internal Color Color;

		private DT m_flags;
		private int m_nEscapement;
		private int m_nOrientation;
		// true: a rotated text's rectangle is already given in the text's own frame (the callers
		// swapped it about its centre), false: it is given as it stands on screen.
		private bool m_bTextFrame;
		private StringFormat m_format;
		private bool m_bOneLine;

		internal DrawText(Color p0, StringAlignment p1, StringAlignment p2) : this(p0, p1, p2, 0, 0, 0, false)
		{
		}

		internal DrawText(Color p0, StringAlignment p1, StringAlignment p2, DT p3, int p4, int p5, bool p6)
		{
			Color = p0;
			Alignment = p1;
			LineAlignment = p2;
			m_flags = p3;
			m_nEscapement = p4;
			m_nOrientation = p5;
			m_bTextFrame = p6;
		}

		internal DrawText(DrawText p0, Color p1) : this(p1, p0.Alignment, p0.LineAlignment, p0.m_flags, p0.m_nEscapement, p0.m_nOrientation, p0.m_bTextFrame)
		{
		}

		internal static DrawText FromDT(Color p0, DT p1)
		{
			return FromDT(p0, p1, 0, 0);
		}

		/// <summary>
		/// Center wins over Right (else Left), VCenter over Bottom (else Top).
		/// </summary>
		internal static DrawText FromDT(Color p0, DT p1, int p2, int p3)
		{
			StringAlignment align, lineAlign;
			if ((p1 & DT.Center) != 0)
				align = StringAlignment.Center;
			else if ((p1 & DT.Right) != 0)
				align = StringAlignment.Far;
			else
				align = StringAlignment.Near;
			if ((p1 & DT.VCenter) != 0)
				lineAlign = StringAlignment.Center;
			else if ((p1 & DT.Bottom) != 0)
				lineAlign = StringAlignment.Far;
			else
				lineAlign = StringAlignment.Near;
			return new DrawText(p0, align, lineAlign, p1, p2, p3, false);
		}

		/// <summary>
		/// Words wrap only with VWrap or WRP and without SINGLELINE; text is cut at the rectangle
		/// unless NoClip, with "..." at the end under EndEllipsis.
		/// </summary>
		private StringFormat GetFormat()
		{
			if (m_format == null)
			{
				m_format = new StringFormat();
				bool bWrap = (m_flags & (DT.VWrap | DT.WRP)) != 0 && (m_flags & DT.SINGLELINE) == 0;
				StringFormatFlags ff = 0;
				if ((m_flags & DT.NoClip) != 0)
					ff |= StringFormatFlags.NoClip;
				if ((m_flags & DT.EndEllipsis) != 0)
				{
					// libgdiplus trims no line under NoWrap: a single line is laid out in a box
					// one line high instead (see DrawString). LineLimit only for wrapped text:
					// libgdiplus finds no whole line in a box one line high and draws nothing.
					m_bOneLine = !bWrap;
					m_format.Trimming = StringTrimming.EllipsisCharacter;
					if (bWrap)
						ff |= StringFormatFlags.LineLimit;
				}
				else
				{
					if (!bWrap)
						ff |= StringFormatFlags.NoWrap;
					m_format.Trimming = StringTrimming.None;
				}
				m_format.FormatFlags = ff;
			}
			m_format.Alignment = Alignment;
			m_format.LineAlignment = LineAlignment;
			return m_format;
		}

		internal void DrawString(IGraphicsEx p0, Font p1, string p2, ref Rectangle p3)
		{
			DrawString(p0, p1, p2, ref p3, Color.Empty);
		}

		/// <summary>
		/// Lays the text out in the rectangle, in p4 unless that is empty. The rectangle comes back
		/// as the one the text was laid out in, as it stands on screen: unchanged for level text,
		/// turned about its centre for text rotated in its own frame.
		/// </summary>
		internal void DrawString(IGraphicsEx p0, Font p1, string p2, ref Rectangle p3, Color p4)
		{
			StringFormat format = GetFormat();
			using (Brush brush = new SolidBrush(p4.IsEmpty ? Color : p4))
			{
				if (m_nEscapement % 3600 == 0)
				{
					p0.DrawString(p2, p1, brush, m_bOneLine ? OneLine(p0, p1, p3) : p3, format);
					return;
				}

				double angle = m_nEscapement * Math.PI / 1800.0;
				bool bAcross = Math.Abs(Math.Sin(angle)) > Math.Abs(Math.Cos(angle));
				Rectangle rText = p3;
				if (bAcross && !m_bTextFrame)
					DrawingUtils.SwapRectangleDimensions(ref rText);

				Graphics g = p0.Graphics;
				GraphicsState state = g.Save();
				g.TranslateTransform(rText.X + rText.Width / 2f, rText.Y + rText.Height / 2f);
				g.RotateTransform(-m_nEscapement / 10f);
				Rectangle rLayout = new Rectangle(-rText.Width / 2, -rText.Height / 2, rText.Width, rText.Height);
				p0.DrawString(p2, p1, brush, m_bOneLine ? OneLine(p0, p1, rLayout) : rLayout, format);
				g.Restore(state);

				if (bAcross && m_bTextFrame)
					DrawingUtils.SwapRectangleDimensions(ref p3);
			}
		}

		/// <summary>
		/// The line of r that LineAlignment puts a single line in.
		/// </summary>
		private Rectangle OneLine(IGraphicsEx gx, Font font, Rectangle r)
		{
			int cy = gx.GetFontHeight(font);
			if (cy >= r.Height)
				return r;
			if (LineAlignment == StringAlignment.Center)
				r.Y += (r.Height - cy) / 2;
			else if (LineAlignment == StringAlignment.Far)
				r.Y = r.Bottom - cy;
			r.Height = cy;
			return r;
		}

		/// <summary>
		/// Places the text about the point: Alignment Near starts it there, Far ends it there;
		/// LineAlignment Near hangs it below, Far stands it on the point. Rotated text turns about
		/// the point.
		/// </summary>
		internal void DrawString(IGraphicsEx p0, Font p1, string p2, Point p3)
		{
			SizeF sz = p0.MeasureString(p2, p1);
			float x = Alignment == StringAlignment.Near ? 0 : Alignment == StringAlignment.Center ? -sz.Width / 2 : -sz.Width;
			float y = LineAlignment == StringAlignment.Near ? 0 : LineAlignment == StringAlignment.Center ? -sz.Height / 2 : -sz.Height;
			using (Brush brush = new SolidBrush(Color))
			using (StringFormat format = new StringFormat(StringFormatFlags.NoWrap | StringFormatFlags.NoClip))
			{
				if (m_nEscapement % 3600 == 0)
				{
					p0.DrawString(p2, p1, brush, new Rectangle(p3.X + (int) Math.Round(x), p3.Y + (int) Math.Round(y), (int) Math.Ceiling(sz.Width), (int) Math.Ceiling(sz.Height)), format);
					return;
				}
				Graphics g = p0.Graphics;
				GraphicsState state = g.Save();
				g.TranslateTransform(p3.X, p3.Y);
				g.RotateTransform(-m_nEscapement / 10f);
				p0.DrawString(p2, p1, brush, new Rectangle((int) Math.Round(x), (int) Math.Round(y), (int) Math.Ceiling(sz.Width), (int) Math.Ceiling(sz.Height)), format);
				g.Restore(state);
			}
		}

		internal void Dispose()
		{
			if (m_format != null)
			{
				m_format.Dispose();
				m_format = null;
			}
		}
	}
}
