using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	sealed internal partial class ScrollBarState
	{
		/// <summary>
		/// A press on the thumb drags it from where it is; a press elsewhere on the bar first
		/// moves the thumb's middle there, so the drag goes on from the new place.
		/// </summary>
		internal void BeginTrack(int x, int y)
		{
			if (!ContainsPoint(x, y) && m_nScrollMax > 0)
			{
				bool horizontal = IsHorizontal;
				int free = (horizontal ? m_rect.Width : m_rect.Height) - 3 - m_trackSize;
				if (free > 0)
				{
					int off;
					if (horizontal)
						off = x - m_rect.X - 1 - m_trackSize / 2;
					else if ((m_flags & ScrollBarFlags.Inverted) != 0)
						off = y - m_rect.Y - 1 - m_trackSize / 2;
					else
						off = m_rect.Bottom - 2 - y - m_trackSize / 2;
					int pos = (int)Math.Round((double)off * m_nScrollMax / free);
					m_trackTumb = Math.Max(0, Math.Min(pos, m_nScrollMax));
					UpdateThumb();
				}
			}
			StartDrag(x, y);
		}

		/// <summary>MoveTo measures the drag from here and ResetToDefault goes back here.</summary>
		internal void StartDrag(int x, int y)
		{
			m_ptAnchor = new Point(x, y);
			m_nAnchorTrack = m_trackTumb;
			m_nAnchor = m_trackTumb;
			m_bDragging = true;
		}

		/// <summary>
		/// The thumb takes the visible share of the bar, at least as long as the bar is thick,
		/// and moves over the rest of it with the position: left to right, and bottom to top
		/// unless Inverted. Drawn only with the Paint flag; a disabled or full bar has no thumb.
		/// </summary>
		internal void DoPaint(IGraphicsEx gx, Color bkgnd, Color fore)
		{
			UpdateThumb();
			if ((m_flags & ScrollBarFlags.Paint) == 0 || gx == null)
				return;
			using (SolidBrush brush = new SolidBrush(bkgnd))
				gx.FillRectangle(brush, m_rect);
			using (Pen pen = new Pen(fore))
				gx.DrawRectangle(pen, m_rect.X, m_rect.Y, m_rect.Width - 1, m_rect.Height - 1);
			if (CanScroll)
				using (SolidBrush brush = new SolidBrush(fore))
					gx.FillRectangle(brush, m_dragRect);
		}

		private void UpdateThumb()
		{
			bool horizontal = IsHorizontal;
			int len = (horizontal ? m_rect.Width : m_rect.Height) - 3;
			int thick = (horizontal ? m_rect.Height : m_rect.Width) - 2;
			if (len <= 0 || thick <= 0)
			{
				m_trackSize = 0;
				m_dragRect = Rectangle.Empty;
				return;
			}
			if (m_proportion > 0 && m_proportion < 1)
				m_trackSize = Math.Min(len, Math.Max((int)(m_proportion * len), thick));
			else
				m_trackSize = len;
			int free = len - m_trackSize;
			int off = m_nScrollMax > 0 ? (int)((long)Math.Min(m_trackTumb, m_nScrollMax) * free / m_nScrollMax) : 0;
			if (horizontal)
				m_dragRect = new Rectangle(m_rect.X + 1 + off, m_rect.Y + 1, m_trackSize, thick);
			else if ((m_flags & ScrollBarFlags.Inverted) != 0)
				m_dragRect = new Rectangle(m_rect.X + 1, m_rect.Y + 1 + off, thick, m_trackSize);
			else
				m_dragRect = new Rectangle(m_rect.X + 1, m_rect.Y + 1 + free - off, thick, m_trackSize);
		}
	}
}
