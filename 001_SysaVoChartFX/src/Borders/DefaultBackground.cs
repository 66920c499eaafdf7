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
	/// The background the chart installs when it has none: the area is filled with the back
	/// colour the frame passes in. It takes no space and draws no border.
	/// </summary>
	public partial class DefaultBackground : IAdornment
	{
		private IAdornmentHost m_host;
		private Color m_color = Color.Empty;

		public DefaultBackground()
		{
		}

		public void Draw(Graphics g, Rectangle rect, Color color)
		{
			if (color.A == 0)
				return;
			using (SolidBrush brush = new SolidBrush(color))
				g.FillRectangle(brush, rect);
		}

		/// <summary>
		/// Color, when set, wins over the frame's back colour.
		/// </summary>
		public AdornmentFlags Draw(AdornmentItem item, IGraphicsEx gfxs, ref Rectangle bound, ref AdornmentInfo adornInfo, ref PaintInfo paintInfo)
		{
			Draw(gfxs.Graphics, bound, m_color.IsEmpty ? adornInfo.clrBack : m_color);
			return AdornmentFlags.DrawDirect;
		}

		public void RecalcLayout(AdornmentItem item, ref Rectangle bound, ref Rectangle clip, int space)
		{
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
			get { return 0; }
		}

		public void GetInternalOffset(IAdornment adorn, InternalBorder border, out int xOffset, out int yOffset)
		{
			xOffset = yOffset = 0;
		}

		public Color Color
		{
			get { return m_color; }
			set { m_color = value; }
		}
	}
}
