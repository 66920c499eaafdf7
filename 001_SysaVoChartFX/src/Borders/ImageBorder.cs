using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Borders
{
	/// <summary>
	/// A frame around the whole chart: a raised outer bevel, a band in Color and a sunken inner
	/// edge. It is Flat, so the frame draws it around everything and lays the bars and the plot
	/// out inside it. Around bars it draws their tool border as the default border does.
	/// </summary>
	public partial class ImageBorder : IAdornment
	{
		private IAdornmentHost m_host;
		private ImageBorderType m_type;
		private Color m_color;

		public ImageBorder() : this(ImageBorderType.Default)
		{
		}

		public ImageBorder(ImageBorderType type)
		{
			m_type = type;
			m_color = SystemColors.Control;
		}

		/// <summary>
		/// Width of the frame on each side: the bevels, the band and the inner edge.
		/// </summary>
		internal int Thickness
		{
			get { return m_type == ImageBorderType.DragBeveled ? 10 : 5; }
		}

		public void Draw(Graphics g, Rectangle rect, Color color)
		{
			int n = Thickness;
			if (rect.Width <= 2 * n || rect.Height <= 2 * n)
				return;

			using (SolidBrush brush = new SolidBrush(color))
			{
				g.FillRectangle(brush, rect.X, rect.Y, rect.Width, n);
				g.FillRectangle(brush, rect.X, rect.Bottom - n, rect.Width, n);
				g.FillRectangle(brush, rect.X, rect.Y + n, n, rect.Height - 2 * n);
				g.FillRectangle(brush, rect.Right - n, rect.Y + n, n, rect.Height - 2 * n);
			}

			Color clrShadow, clrDim, clrLight, clrHighlight;
			DrawingUtils.GetBevelColors(color, out clrShadow, out clrDim, out clrLight, out clrHighlight);
			Color clrDark = ControlPaint.Dark(color);
			Color clrWhite = ControlPaint.LightLight(color);

			Rectangle r = rect;
			DrawEdge(g, r, clrWhite, clrDark);
			r.Inflate(-1, -1);
			DrawEdge(g, r, clrHighlight, clrShadow);

			r = rect;
			r.Inflate(-(n - 1), -(n - 1));
			DrawEdge(g, r, clrDark, clrWhite);

			if (m_type == ImageBorderType.DragBeveled)
			{
				// Grip dots centred on the top band, each a light dot with a dark one below right.
				int count = Math.Min(12, (rect.Width - 4 * n) / 4);
				int x = rect.X + (rect.Width - count * 4) / 2;
				int y = rect.Y + n / 2 - 1;
				using (SolidBrush light = new SolidBrush(clrWhite))
				using (SolidBrush dark = new SolidBrush(clrDark))
				{
					for (int i = 0; i < count; i++, x += 4)
					{
						g.FillRectangle(dark, x + 1, y + 1, 2, 2);
						g.FillRectangle(light, x, y, 2, 2);
					}
				}

				// Size grip: three diagonal strokes in the lower right corner.
				using (Pen light = new Pen(clrWhite))
				using (Pen dark = new Pen(clrDark))
				{
					int right = rect.Right - 3;
					int bottom = rect.Bottom - 3;
					for (int d = 3; d < n + 2; d += 3)
					{
						g.DrawLine(dark, right - d, bottom, right, bottom - d);
						g.DrawLine(light, right - d - 1, bottom, right, bottom - d - 1);
					}
				}
			}
		}

		private static void DrawEdge(Graphics g, Rectangle r, Color clrTopLeft, Color clrBottomRight)
		{
			using (Pen pen = new Pen(clrTopLeft))
			{
				g.DrawLine(pen, r.Left, r.Bottom - 1, r.Left, r.Top);
				g.DrawLine(pen, r.Left, r.Top, r.Right - 1, r.Top);
			}
			using (Pen pen = new Pen(clrBottomRight))
			{
				g.DrawLine(pen, r.Right - 1, r.Top, r.Right - 1, r.Bottom - 1);
				g.DrawLine(pen, r.Right - 1, r.Bottom - 1, r.Left, r.Bottom - 1);
			}
		}

		public AdornmentFlags Draw(AdornmentItem item, IGraphicsEx gfxs, ref Rectangle bound, ref AdornmentInfo adornInfo, ref PaintInfo paintInfo)
		{
			Graphics g = gfxs.Graphics;
			switch (item)
			{
				case AdornmentItem.Background:
				case AdornmentItem.All:
					DefaultBorder.FillBack(gfxs, ref bound, ref adornInfo, ref paintInfo);
					break;

				case AdornmentItem.Window:
				case AdornmentItem.Border:
					if (!adornInfo.bNoBack)
						DefaultBorder.FillBack(gfxs, ref bound, ref adornInfo, ref paintInfo);
					if (!adornInfo.bNoAdornment)
						DefaultBorder.DrawToolBorder(g, bound, adornInfo.toolBorder);
					DefaultBorder.Deflate(ref bound, DefaultBorder.ToolBorderWidth(adornInfo.toolBorder));
					break;

				default:
					if (!adornInfo.bNoAdornment)
						Draw(g, bound, m_color);
					DefaultBorder.Deflate(ref bound, Thickness);
					if (!adornInfo.bNoBack)
						DefaultBorder.FillBack(gfxs, ref bound, ref adornInfo, ref paintInfo);
					break;
			}
			return AdornmentFlags.DrawDirect;
		}

		public void RecalcLayout(AdornmentItem item, ref Rectangle bound, ref Rectangle clip, int space)
		{
			switch (item)
			{
				case AdornmentItem.Complete:
				case AdornmentItem.DrawingArea:
					DefaultBorder.Deflate(ref bound, Thickness);
					clip = bound;
					break;
				case AdornmentItem.Window:
				case AdornmentItem.Border:
					DefaultBorder.Deflate(ref bound, DefaultBorder.ToolBorderWidth((ToolBorder) space));
					break;
			}
		}

		public void Dispose()
		{
		}

		public IAdornmentHost Host
		{
			get { return m_host; }
			set { m_host = value; }
		}

		public AdornmentFlags Flags
		{
			get { return AdornmentFlags.Flat | AdornmentFlags.OptBorder; }
		}

		public void GetInternalOffset(IAdornment adorn, InternalBorder border, out int xOffset, out int yOffset)
		{
			xOffset = yOffset = Thickness;
		}

		public Color Color
		{
			get { return m_color; }
			set { m_color = value; }
		}
	}
}
