using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal partial struct BarLayout
	{
		/// <summary>
		/// Places the bar on its side of e.m_rect and takes its span from it: a top bar 30 high
		/// leaves e.m_rect 30 lower and 30 shorter, a right bar 80 wide leaves it 80 narrower. A
		/// floating bar sits at DockedSize.Location inside e.m_rect and takes nothing. An
		/// auto-sized bar (or one with no span yet) asks its client for its best size first; the
		/// size, insets and gap included, is kept in DockedSize, which PaintBar subtracts again.
		/// </summary>
		internal bool gk(IBarClient client, BarLayoutEventArgs e, Size szBorder)
		{
			IAdornment aBack = Adornment;
			if (aBack == null)
				aBack = e.m_adornment;
			if ((Dirty & ChartOptions.ShowGrid) != 0)
				UpdateAdornment(aBack, client);
			if ((Dirty & ChartOptions.ShowLegend) != 0)
				UpdateLayout(client);

			Rectangle r = e.m_rect;
			bool bFloat = (Dock & Docked.Floating) != 0;
			bool bVert = !bFloat && (Dock & Docked.Vert) != 0;
			bool bFar = (Dock & BottomDock) != 0;

			Size inset = GetInsetSize();
			int nGap = ScreenGap;
			if (nGap != 0 && DisplayInfo != null)
				nGap = DisplayInfo.XScrToPrn(nGap);
			if (bVert)
				inset.Width += nGap;
			else
				inset.Height += nGap;

			Size sz = szBorder;
			bool bForced = (e.m_flags & BarLayoutEventArgs.SizeForced) != 0;
			int nSpan = bVert ? sz.Width : sz.Height;
			if (!bForced && (AutoSize || nSpan <= 0 || (bFloat && sz.Width <= 0)))
			{
				BarBestSize bbs = new BarBestSize();
				bbs.gx = e.m_gx;
				bbs.nDockPos = Dock;
				bbs.nCurrDockPos = Dock;
				bbs.sizeAvail = new Size(Math.Max(0, r.Width - inset.Width), Math.Max(0, r.Height - inset.Height));
				client.BarEvent(BarEvent.BestSize, bbs);
				Size best = new Size(bbs.size.Width + inset.Width, bbs.size.Height + inset.Height);

				// A hand-set extent is kept; only the missing one is filled in.
				if (AutoSize || bFloat)
					sz = best;
				else if (bVert)
					sz.Width = best.Width;
				else
					sz.Height = best.Height;
				DockedSize.Size = sz;
				Dirty &= ~ChartOptions.ShowMarkers;
			}

			Rectangle rBar;
			if (bFloat)
			{
				rBar = new Rectangle(r.X + DockedSize.X, r.Y + DockedSize.Y,
					Math.Min(sz.Width, r.Width), Math.Min(sz.Height, r.Height));
			}
			else if (bVert)
			{
				int w = Math.Max(0, Math.Min(sz.Width, r.Width));
				rBar = new Rectangle(bFar ? r.Right - w : r.X, r.Y, w, r.Height);
				if (!bFar)
					r.X += w;
				r.Width -= w;
			}
			else
			{
				int h = Math.Max(0, Math.Min(sz.Height, r.Height));
				rBar = new Rectangle(r.X, bFar ? r.Bottom - h : r.Y, r.Width, h);
				if (!bFar)
					r.Y += h;
				r.Height -= h;
			}

			// A docked bar keeps its place too (PaintBar with the Height flag paints there); its
			// extent across stays the wanted one, so that a hand-set extent survives a small
			// window.
			if (!bFloat)
			{
				DockedSize.Location = rBar.Location;
				// along its side a docked bar takes what the side has (a bitmap paints it there)
				if (bVert)
					DockedSize.Height = rBar.Height;
				else
					DockedSize.Width = rBar.Width;
			}
			e.m_rect = r;
			e.m_rectLastBar = rBar;
			e.m_rectLastBarClient = rBar;
			return true;
		}

		/// <summary>
		/// Margins become the width of the border the adornment draws around this bar: around the
		/// whole bar (Window) or, for a compact bar, around its client (Border). The adornment
		/// gets the tool border as its space argument. No tool border, no margins.
		/// </summary>
		internal void UpdateAdornment(IAdornment adornment, IBarClient client)
		{
			Margins = new RECT();
			if (adornment != null && Border != ToolBorder.None)
			{
				Rectangle rOuter = new Rectangle(0, 0, 1000, 1000);
				Rectangle rInner = rOuter;
				Rectangle rClip = rOuter;
				adornment.RecalcLayout(Compact ? AdornmentItem.Border : AdornmentItem.Window, ref rInner, ref rClip, (int) Border);
				Margins = new RECT(rInner.Left - rOuter.Left, rInner.Top - rOuter.Top,
					rOuter.Right - rInner.Right, rOuter.Bottom - rInner.Bottom);
			}
			Dirty &= ~ChartOptions.ShowGrid;
		}

		/// <summary>
		/// Padding becomes the strips the bar's own titles take on each side (left, top, right,
		/// bottom in the order ReserveArea fills a margin rectangle), and the client is told to
		/// lay its contents out again.
		/// </summary>
		internal void UpdateLayout(IBarClient client)
		{
			Padding = new RECT();
			if (Titles != null && Titles.Count != 0)
			{
				Rectangle r = Rectangle.Empty;
				using (Bitmap bmp = new Bitmap(1, 1))
				using (Graphics g = Graphics.FromImage(bmp))
				{
					Titles.ReserveArea(SetPropFlag.WINPOS_ALL_LSET, ref r, new GraphicsEx(g));
				}
				Padding = new RECT(r.X, r.Y, r.Width, r.Height);
			}
			client.BarEvent(BarEvent.UpdateLayout, 0);
			Dirty &= ~ChartOptions.ShowLegend;
		}
	}
}
