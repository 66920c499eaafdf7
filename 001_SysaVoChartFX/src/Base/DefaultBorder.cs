using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// The border a frame starts with: a one-pixel line around the plot. It is not Flat, so the
	/// plot panel draws it around itself (PaintAdornment) and the frame layout reserves no space
	/// for it; only a pass 1 layout and the DrawingArea item step inside the line. Around bars
	/// (Window, Border) it draws the bar's tool border, whose kind comes as the space argument of
	/// RecalcLayout and as adornInfo.toolBorder in Draw.
	/// </summary>
	internal partial class DefaultBorder : IAdornment
	{
		private const int cLine = 1;

		private IAdornmentHost m_host;
		private Color m_color;

		internal DefaultBorder()
		{
			m_color = SystemColors.ControlDark;
		}

		public void Draw(Graphics g, Rectangle rect, Color color)
		{
			using (Pen pen = new Pen(color))
				g.DrawRectangle(pen, rect.X, rect.Y, rect.Width - 1, rect.Height - 1);
		}

		public AdornmentFlags Draw(AdornmentItem item, IGraphicsEx gfxs, ref Rectangle bound, ref AdornmentInfo adornInfo, ref PaintInfo paintInfo)
		{
			Graphics g = gfxs.Graphics;
			switch (item)
			{
				case AdornmentItem.Background:
				case AdornmentItem.All:
					FillBack(gfxs, ref bound, ref adornInfo, ref paintInfo);
					return AdornmentFlags.DrawDirect;

				case AdornmentItem.Window:
				case AdornmentItem.Border:
					if (!adornInfo.bNoBack)
						FillBack(gfxs, ref bound, ref adornInfo, ref paintInfo);
					if (!adornInfo.bNoAdornment)
						DrawToolBorder(g, bound, adornInfo.toolBorder);
					Deflate(ref bound, ToolBorderWidth(adornInfo.toolBorder));
					return AdornmentFlags.DrawDirect;

				default:
					if (!adornInfo.bNoAdornment)
						Draw(g, bound, m_color);
					Deflate(ref bound, cLine);
					if (!adornInfo.bNoBack)
						FillBack(gfxs, ref bound, ref adornInfo, ref paintInfo);
					return AdornmentFlags.DrawDirect;
			}
		}

		public void RecalcLayout(AdornmentItem item, ref Rectangle bound, ref Rectangle clip, int space)
		{
			switch (item)
			{
				case AdornmentItem.Complete:
					if (space != 0)
					{
						Deflate(ref bound, cLine);
						clip = bound;
					}
					break;
				case AdornmentItem.DrawingArea:
					Deflate(ref bound, cLine);
					break;
				case AdornmentItem.Window:
				case AdornmentItem.Border:
					Deflate(ref bound, ToolBorderWidth((ToolBorder) space));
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
			get { return AdornmentFlags.OptBorder; }
		}

		public void GetInternalOffset(IAdornment adorn, InternalBorder border, out int xOffset, out int yOffset)
		{
			xOffset = yOffset = cLine;
		}

		public Color Color
		{
			get { return m_color; }
			set { m_color = value; }
		}

		/// <summary>
		/// The background adornment paints the back when there is one; otherwise it is filled with
		/// the back colour.
		/// </summary>
		internal static void FillBack(IGraphicsEx gfxs, ref Rectangle bound, ref AdornmentInfo adornInfo, ref PaintInfo paintInfo)
		{
			if (adornInfo.adornmentBack != null)
			{
				Rectangle r = bound;
				AdornmentInfo info = adornInfo;
				info.adornmentBack = null;
				adornInfo.adornmentBack.Draw(AdornmentItem.Background, gfxs, ref r, ref info, ref paintInfo);
				return;
			}
			if (adornInfo.clrBack.A == 0)
				return;
			using (SolidBrush brush = new SolidBrush(adornInfo.clrBack))
				gfxs.Graphics.FillRectangle(brush, bound);
		}

		internal static int ToolBorderWidth(ToolBorder border)
		{
			return border == ToolBorder.None ? 0 : 2;
		}

		internal static void DrawToolBorder(Graphics g, Rectangle r, ToolBorder border)
		{
			switch (border)
			{
				case ToolBorder.Raised:
					ControlPaint.DrawBorder3D(g, r, Border3DStyle.Raised);
					break;
				case ToolBorder.Etched:
					ControlPaint.DrawBorder3D(g, r, Border3DStyle.Etched);
					break;
			}
		}

		internal static void Deflate(ref Rectangle r, int n)
		{
			r.Inflate(-n, -n);
			if (r.Width < 0)
				r.Width = 0;
			if (r.Height < 0)
				r.Height = 0;
		}
	}
}
