/*
 * Keeps a row of command IDs, lays them out as button rectangles, paints them and turns mouse
 * clicks on them into commands on the chart's command bar. Layout fills m_rects, which ButtonAt
 * and PaintButton then read by the same index as m_items, so hit tests only find buttons placed by
 * the latest layout. That layout runs from a paint, a best-size request or a compact-display
 * request. Until a BarEvent of Create or Re_Init attaches BarHost, docking, size and visibility
 * are held in local fields. After that they are read from and written through to the host. The
 * pressed and hot buttons are tracked by index, with -1 for none.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// The chart's toolbar: a bar client showing a row of command buttons (-1 is a separator).
	/// A button whose command has a list drops that list down as a menu.
	/// </summary>
	public partial class ToolBar : IBarClient, IToolBar, IBarClientMouse
	{
		/// <summary>
		/// Length along the bar of a separator slot, and the margin kept around the whole row of
		/// buttons.
		/// </summary>
		private const int cSeparator = 8;
		private const int cGap = 2;
		/// <summary>Position of the bar menu in the command table, as DrawingUtils.ShowBarCommandMenu shows it.</summary>
		private const int cBarMenu = 102;

		internal bool ShowImages;
		internal CommandBar Commands;
		internal IBarImpl BarHost;

		/// <summary>
		/// Boxed int command IDs, where -1 marks a separator; m_rects runs parallel to it after
		/// Layout.
		/// </summary>
		private ArrayList m_items;
		private Rectangle[] m_rects;
		/// <summary>
		/// Index of the button held down and of the button under the pointer, or -1 for none.
		/// </summary>
		private int m_pressed;
		private int m_hot;
		private Docked m_docked;
		private bool m_autoSize;
		private bool m_visible;
		private Size m_size;
		private Color m_backColor;

		internal ToolBar()
		{
			ShowImages = true;
			m_items = new ArrayList();
			m_rects = new Rectangle[0];
			m_pressed = -1;
			m_hot = -1;
			m_docked = Docked.Top;
			m_autoSize = true;
			m_backColor = SystemColors.Control;
		}

		void IToolBar.Init(int[] commandIds)
		{
			m_items.Clear();
			if (commandIds != null)
				m_items.AddRange(commandIds);
			if (Commands != null) {
				// Removing before adding keeps a repeated Init from subscribing the handler twice.
				Commands.Changed -= new EventHandler(OnCommandsChanged);
				Commands.Changed += new EventHandler(OnCommandsChanged);
			}
		}

		/// <summary>
		/// Removes count buttons (separators included) from index on.
		/// </summary>
		public void RemoveAt(int index, int count)
		{
			// The program removes the same buttons on every redraw: what is gone already stays gone.
			if (index < m_items.Count)
				m_items.RemoveRange(index, Math.Min(count, m_items.Count - index));
			// With six buttons, RemoveAt(4, 5) removes the last two, and an index at or past the
			// end removes nothing. The old rectangles no longer match the shifted indexes, so they
			// are dropped and no button is hit until the next Layout.
			m_rects = new Rectangle[0];
			if (BarHost != null)
				BarHost.RecalcFrameLayout(true);
		}

		internal int Count
		{
			get { return m_items.Count; }
		}

		internal int this[int index]
		{
			get { return (int) m_items[index]; }
		}

		private void OnCommandsChanged(object sender, EventArgs e)
		{
			Invalidate();
		}

		private Command GetCommand(int index)
		{
			int id = (int) m_items[index];
			// A separator, or a toolbar with no command bar, gives no command.
			return id == -1 || Commands == null ? null : Commands[id];
		}

		private Font ToolFont
		{
			get
			{
				Font font = BarHost != null ? BarHost.MyFont : null;
				return font != null ? font : Control.DefaultFont;
			}
		}

		private bool IsVertical(Docked docked)
		{
			// Docked is a set of flags, so any Left or Right bit makes the bar vertical.
			return (docked & (Docked.Left | Docked.Right)) != 0;
		}

		/// <summary>
		/// Lays the buttons out from origin along the bar; returns the size they take.
		/// </summary>
		private Size Layout(Point origin, bool vertical)
		{
			// Worked example, horizontal with no command bar: thick is 16 + 7 = 23. A picture
			// button, a separator and a button with a list are 23, 8 and 31 long. They start at x
			// = 2, 25 and 33, and the bar measures 66 by 27.
			int picture = Commands != null ? Commands.PictureSize : 16;
			int thick = picture + 7;
			Rectangle[] rects = new Rectangle[m_items.Count];
			int pos = 0;
			for (int i = 0; i < m_items.Count; i++) {
				Command cmd = GetCommand(i);
				int length;
				if ((int) m_items[i] == -1)
					length = cSeparator;
				else if (!ShowsPicture(cmd) && cmd != null && cmd.Text != null)
					length = TextRenderer.MeasureText(cmd.Text.Replace("...", ""), ToolFont).Width + 8;
				else
					length = thick;
				if (cmd != null && cmd.SubCommandID.Count != 0)
					length += 8;
				rects[i] = vertical ? new Rectangle(origin.X + cGap, origin.Y + cGap + pos, thick, length)
					: new Rectangle(origin.X + cGap + pos, origin.Y + cGap, length, thick);
				pos += length;
			}
			// Every call replaces the hit rectangles, including a best-size call laid out at
			// Point.Empty, so they match whichever origin was laid out last.
			m_rects = rects;
			return vertical ? new Size(thick + 2 * cGap, pos + 2 * cGap) : new Size(pos + 2 * cGap, thick + 2 * cGap);
		}

		/// <summary>
		/// A command without a picture (the command table ships none) shows its text, so its button can be seen.
		/// </summary>
		private bool ShowsPicture(Command cmd)
		{
			// cmd is only non-null when Commands is, so GetPicture always has a command bar to
			// ask.
			return ShowImages && cmd != null && Commands.GetPicture(cmd.Picture) != null;
		}

		private int ButtonAt(int x, int y)
		{
			// Both lengths bound the loop because m_rects can be empty or shorter after RemoveAt;
			// separators are never hit.
			for (int i = 0; i < m_rects.Length && i < m_items.Count; i++) {
				if ((int) m_items[i] != -1 && m_rects[i].Contains(x, y))
					return i;
			}
			return -1;
		}

		public Docked Docked
		{
			get { return BarHost != null ? ((IBarClient) BarHost).Docked : m_docked; }
			set
			{
				// The local copy is kept even with a host, so a later Create or Re_Init pushes it
				// again.
				m_docked = value;
				if (BarHost != null)
					((IBarClient) BarHost).Docked = value;
			}
		}

		public bool AutoSize
		{
			get { return BarHost != null ? ((IBarClient) BarHost).AutoSize : m_autoSize; }
			set
			{
				m_autoSize = value;
				if (BarHost != null)
					((IBarClient) BarHost).AutoSize = value;
			}
		}

		public int BarEvent(BarEvent be, object arg)
		{
			// Attaching a host hands it the docking and auto-size settings made before it existed.
			if (be == Base.BarEvent.Create || be == Base.BarEvent.Re_Init) {
				BarHost = arg as IBarImpl;
				if (BarHost != null) {
					((IBarClient) BarHost).Docked = m_docked;
					((IBarClient) BarHost).AutoSize = m_autoSize;
					((IBar) BarHost).Flags |= BarFlags.ProcessContextMenu;
				}
			}
			else if (be == Base.BarEvent.BestSize) {
				BarBestSize bbs = (BarBestSize) arg;
				// The size is measured for the dock position being asked about, which may differ
				// from the current one.
				bbs.size = Layout(Point.Empty, IsVertical(bbs.nDockPos));
			}
			else if (be == Base.BarEvent.CommandMenu || be == Base.BarEvent.RightClick) {
				ShowBarMenu((Point) arg);
			}
			return 0;
		}

		/// <summary>
		/// The bar's own menu: where to dock it, the rest goes to the chart.
		/// </summary>
		private void ShowBarMenu(Point pt)
		{
			if (Commands == null || BarHost == null)
				return;
			int index;
			// Only the side bits count. Index 0 to 3 follows the order Top, Left, Bottom, Right of
			// the four commands from BarOptionsTop, and exactly one of them is checked.
			switch (Docked & (Docked.Top | Docked.Left | Docked.Bottom | Docked.Right)) {
			case Docked.Left: index = 1; break;
			case Docked.Bottom: index = 2; break;
			case Docked.Right: index = 3; break;
			default: index = 0; break;
			}
			for (int i = 0; i < 4; i++)
				Commands[(int) CommandID.BarOptionsTop + i].Checked = i == index;
			((ICommandBar) Commands).ShowCommandMenu(null, cBarMenu, BarHost.Control, pt, new CommandEventHandler(OnBarMenu), CommandMenuFlags.Right, null);
		}

		private void OnBarMenu(object sender, CommandsEventArgs e)
		{
			// The placement command carries the chosen side index in nID2; any other command goes
			// to the command bar.
			if (e.nID == (int) CommandID.ToolBarPlacement)
				DrawingUtils.SetBarDockedIndex(BarHost, e.nID2);
			else
				Commands.OnCommand(e);
		}

		public bool PaintClient(PaintBar fl, ref PaintInfo pi)
		{
			Graphics g = pi.gx.Graphics;
			Rectangle rClient = pi.rClient;
			// Laying out at the client origin on every paint keeps the hit rectangles on the
			// buttons as drawn.
			Layout(rClient.Location, IsVertical(Docked));
			using (Brush back = new SolidBrush(BackColor))
				g.FillRectangle(back, rClient);
			// In export or printing, pressed, checked and hot states are not drawn.
			bool print = (fl & (PaintBar.Export | PaintBar.Printer)) != 0;
			for (int i = 0; i < m_items.Count; i++)
				PaintButton(g, i, print);
			return true;
		}

		private void PaintButton(Graphics g, int index, bool print)
		{
			Rectangle r = m_rects[index];
			Command cmd = GetCommand(index);
			if (cmd == null) {
				if (IsVertical(Docked))
					ControlPaint.DrawBorder3D(g, r.Left + 2, r.Top + cSeparator / 2 - 1, r.Width - 4, 2, Border3DStyle.Etched, Border3DSide.Top);
				else
					ControlPaint.DrawBorder3D(g, r.Left + cSeparator / 2 - 1, r.Top + 2, 2, r.Height - 4, Border3DStyle.Etched, Border3DSide.Left);
				return;
			}
			// A checked command is drawn sunken, like one being pressed.
			bool down = !print && (index == m_pressed || cmd.Checked);
			if (down)
				ControlPaint.DrawBorder3D(g, r, Border3DStyle.SunkenOuter);
			else if (!print && index == m_hot && cmd.Enabled)
				ControlPaint.DrawBorder3D(g, r, Border3DStyle.RaisedInner);
			Rectangle rFace = r;
			// The last 8 pixels hold a drop arrow 5 pixels wide and 3 high, near the vertical
			// centre.
			if (cmd.SubCommandID.Count != 0) {
				rFace.Width -= 8;
				int x = rFace.Right + 1, y = r.Top + r.Height / 2 - 1;
				Brush arrow = cmd.Enabled ? SystemBrushes.ControlText : SystemBrushes.GrayText;
				g.FillPolygon(arrow, new Point[] { new Point(x, y), new Point(x + 5, y), new Point(x + 2, y + 3) });
			}
			// A pressed face moves one pixel right and down so it looks pushed in.
			if (down)
				rFace.Offset(1, 1);
			if (ShowsPicture(cmd)) {
				Image picture = Commands.GetPicture(cmd.Picture);
				int size = Commands.PictureSize;
				Rectangle rPic = new Rectangle(rFace.Left + (rFace.Width - size) / 2, rFace.Top + (rFace.Height - size) / 2, size, size);
				if (picture != null) {
					if (cmd.Enabled)
						g.DrawImage(picture, rPic);
					else
						ControlPaint.DrawImageDisabled(g, picture, rPic.X, rPic.Y, BackColor);
				}
			}
			else if (cmd.Text != null) {
				using (StringFormat sf = new StringFormat(StringFormatFlags.NoWrap)) {
					sf.Alignment = StringAlignment.Center;
					sf.LineAlignment = StringAlignment.Center;
					g.DrawString(cmd.Text.Replace("...", ""), ToolFont, cmd.Enabled ? SystemBrushes.ControlText : SystemBrushes.GrayText, rFace, sf);
				}
			}
		}

		public bool ShowToolTips()
		{
			return true;
		}

		public bool GetToolTipText(Point pt, ref string stText)
		{
			int index = ButtonAt(pt.X, pt.Y);
			Command cmd = index == -1 ? null : GetCommand(index);
			if (cmd == null || cmd.Text == null)
				return false;
			stText = cmd.Text.Replace("...", "");
			return true;
		}

		public object HitTest(bool bMoving, int xTest, int yTest, ref object oConfig, ref HitType htReturn)
		{
			// oConfig receives the button index, or -1 when the point is over no button.
			htReturn = HitType.LegendToolMask;
			oConfig = ButtonAt(xTest, yTest);
			return this;
		}

		public void GetCompactDisplay(IGraphicsEx gx, Docked wDockPos, ref Rectangle rect, ref Size sizeBorder, ref Size sizeTitle)
		{
			Size size = Layout(rect.Location, IsVertical(wDockPos));
			// Only the cross-bar dimension is narrowed to the laid-out thickness; the length is
			// left as given.
			if (IsVertical(wDockPos))
				rect.Width = Math.Min(rect.Width, size.Width);
			else
				rect.Height = Math.Min(rect.Height, size.Height);
		}

		public int Width
		{
			get { return BarHost != null ? ((IBarClient) BarHost).Width : m_size.Width; }
			set
			{
				m_size.Width = value;
				if (BarHost != null)
					((IBarClient) BarHost).Width = value;
			}
		}

		public int Height
		{
			get { return BarHost != null ? ((IBarClient) BarHost).Height : m_size.Height; }
			set
			{
				m_size.Height = value;
				if (BarHost != null)
					((IBarClient) BarHost).Height = value;
			}
		}

		public bool Visible
		{
			get { return BarHost != null ? ((IBarClient) BarHost).Visible : m_visible; }
			set
			{
				m_visible = value;
				if (BarHost != null)
					((IBarClient) BarHost).Visible = value;
			}
		}

		public void Invalidate()
		{
			if (BarHost != null)
				((IBarClient) BarHost).Invalidate();
		}

		public IBarImpl Bar
		{
			get { return BarHost; }
		}

		public Color BackColor
		{
			get { return m_backColor; }
			set
			{
				m_backColor = value;
				Invalidate();
			}
		}

		bool IBarClientMouse.OnMouseDown(MouseEventArgs mea)
		{
			// Only a left click on an enabled command button is handled; anything else returns
			// false for other handlers.
			if (mea.Button != MouseButtons.Left)
				return false;
			int index = ButtonAt(mea.X, mea.Y);
			Command cmd = index == -1 ? null : GetCommand(index);
			if (cmd == null || !cmd.Enabled)
				return false;
			m_pressed = index;
			Invalidate();
			if (cmd.SubCommandID.Count != 0) {
				// A list drops down at once; the menu takes the mouse until it closes.
				Rectangle r = m_rects[index];
				// The list opens beside a button on a vertical bar and below it on a horizontal
				// one.
				Point pt = IsVertical(Docked) ? new Point(r.Right, r.Top) : new Point(r.Left, r.Bottom);
				((ICommandBar) Commands).ShowCommandMenu(null, ((ICommandBar) Commands).GetCommandPosFromID(cmd.ID), BarHost.Control, pt, null, CommandMenuFlags.Right, null);
				// Clearing the press here makes the following mouse-up return at once instead of
				// running the command.
				m_pressed = -1;
				Invalidate();
			}
			return true;
		}

		bool IBarClientMouse.OnMouseMove(MouseEventArgs mea)
		{
			int index = ButtonAt(mea.X, mea.Y);
			if (index != m_hot) {
				m_hot = index;
				Invalidate();
			}
			return false;
		}

		bool IBarClientMouse.OnMouseUp(MouseEventArgs mea)
		{
			int pressed = m_pressed;
			if (pressed == -1)
				return false;
			m_pressed = -1;
			Invalidate();
			// Releasing away from the pressed button cancels it but still counts as handled; the
			// command runs only on the same button.
			if (ButtonAt(mea.X, mea.Y) != pressed)
				return true;
			Command cmd = GetCommand(pressed);
			((ICommandBar) Commands).PushCommand(this, ((ICommandBar) Commands).GetCommandPosFromID(cmd.ID), cmd, true, null);
			return true;
		}

		void IBarClientMouse.OnMouseLeave()
		{
			m_hot = -1;
			Invalidate();
		}

		void IBarClientMouse.OnMouseEnter()
		{
		}

		void IBarClientMouse.OnMouseHover()
		{
		}

		void IBarClientMouse.OnCancel()
		{
			// A cancelled press is dropped without running its command.
			m_pressed = -1;
			Invalidate();
		}
	}
}
