/*
 * Paints and sizes the entries of a command bar's menus, check-box lists and drop-down fields. The
 * font and check-mark size are read from CommandBar.CmdUI when it is set, or else from the system
 * menu metrics. OnMeasureItem and OnDrawItem share one layout: a cMargin gutter for the check
 * mark, then the picture with a 4-pixel gap, then the text. Owner-drawn lists and fields are
 * handed to CommandBar's own OnDrawItem and OnMeasureItem.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// Draws and measures the items of a command bar's menus, lists and drop-downs.
	/// </summary>
	internal sealed class CommandPainter
	{
		/// <summary>
		/// This is the left gutter that holds the check mark. OnMeasureItem reserves it on both
		/// sides, so an entry is 40 pixels wider than its content.
		/// </summary>
		private const int cMargin = 20;
		private Font m_font;
		private Size m_checkSize;
		private CommandStyle m_style;

		private Font MenuFont
		{
			get
			{
				if (m_font == null)
					SyncSystem(true, m_style);
				return m_font;
			}
		}

		/// <summary>
		/// The style is stored even when the metrics are kept. Without bForce, metrics that are
		/// already loaded are not read again, so a changed system font needs a forced call.
		/// </summary>
		internal void SyncSystem(bool bForce, CommandStyle style)
		{
			m_style = style;
			if (!bForce && m_font != null)
				return;
			ICommandUI ui = CommandBar.CmdUI;
			m_font = ui != null ? ui.MenuFont : SystemInformation.MenuFont;
			m_checkSize = ui != null ? ui.MenuCheckSize : SystemInformation.MenuCheckSize;
		}

		/// <summary>
		/// The item of a check-box list at value nValue takes its text and check from the command
		/// that follows the list's ID by 1 + nValue.
		/// </summary>
		private static Command GetListItemCommand(ICommandBar cmds, ICommand list, int nValue)
		{
			return cmds[list.ID + 1 + nValue];
		}

		internal void OnDrawItem(ICommandBar cmds, DrawItemCmdEventArgs e, CommandPaintFlags flags, ICommand cmd, int nPos)
		{
			Graphics g = e.Graphics;
			Rectangle r = e.Bounds;
			bool selected = (e.State & DrawItemState.Selected) != 0 && (flags & CommandPaintFlags.bNoSelection) == 0;
			bool listItem = (flags & CommandPaintFlags.bListItem) != 0;
			g.FillRectangle(selected ? SystemBrushes.Highlight : listItem ? SystemBrushes.Window : SystemBrushes.Menu, r);
			// A null command is a separator: a dark line with a light one just below it, across
			// the middle and 2 pixels in from each side.
			if (cmd == null) {
				int y = r.Top + r.Height / 2;
				g.DrawLine(SystemPens.ControlDark, r.Left + 2, y, r.Right - 2, y);
				g.DrawLine(SystemPens.ControlLightLight, r.Left + 2, y + 1, r.Right - 2, y + 1);
				return;
			}
			// With bChecked on a check-box command, the entry is one value of the list, and nPos
			// is that value rather than a position.
			bool listValue = (flags & CommandPaintFlags.bChecked) != 0 && (cmd.Style & CommandStyle.eldevexCheckBox) != 0;
			// The bar's handler draws an owner-drawn list value entirely; it gets the value as the
			// index and the list's ID. A selected value only gets an outline drawn on top.
			if (listValue && (cmd.Style & CommandStyle.eldevexOwnerDraw) != 0) {
				((CommandBar) cmds).OnDrawItem(new DrawItemCmdEventArgs(g, MenuFont, r, nPos, e.State, cmd.ID, 0));
				if (selected)
					g.DrawRectangle(SystemPens.HighlightText, r.Left, r.Top, r.Width - 1, r.Height - 1);
				return;
			}
			// For example, a list with ID 100 paints its value 2 from command 103.
			Command item = listValue ? GetListItemCommand(cmds, cmd, nPos) : (Command) cmd;
			if (item == null)
				return;
			// Without bEnabled in the flags, every entry is drawn in the normal text colour,
			// whatever its Enabled state.
			bool enabled = item.Enabled || (flags & CommandPaintFlags.bEnabled) == 0;
			Brush brushText = !enabled ? SystemBrushes.GrayText : selected ? SystemBrushes.HighlightText : listItem ? SystemBrushes.WindowText : SystemBrushes.MenuText;
			int x = r.Left + 2;
			// Menu entries always keep the gutter, but list entries keep it only with
			// bQuesiMargin. Only then is a check mark shown, centred vertically and 2 pixels from
			// the left.
			if (!listItem || (flags & CommandPaintFlags.bQuesiMargin) != 0) {
				if (item.Checked) {
					Rectangle rc = new Rectangle(r.Left + 2, r.Top + (r.Height - m_checkSize.Height) / 2, m_checkSize.Width, m_checkSize.Height);
					ControlPaint.DrawMenuGlyph(g, rc, MenuGlyph.Checkmark, selected ? SystemColors.HighlightText : SystemColors.MenuText, selected ? SystemColors.Highlight : SystemColors.Menu);
				}
				x = r.Left + cMargin;
			}
			Image picture = ((CommandBar) cmds).GetPicture(item.Picture);
			if (picture != null) {
				int size = ((CommandBar) cmds).PictureSize;
				g.DrawImage(picture, x, r.Top + (r.Height - size) / 2, size, size);
				x += size + 4;
			}
			if (item.Text != null) {
				using (StringFormat sf = new StringFormat(StringFormatFlags.NoWrap)) {
					sf.LineAlignment = StringAlignment.Center;
					sf.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Show;
					// The width is clamped at zero, so a picture past the right edge leaves an
					// empty text box instead of a negative one.
					g.DrawString(item.Text, e.Font != null ? e.Font : MenuFont, brushText, new RectangleF(x, r.Top, Math.Max(0, r.Right - x), r.Height), sf);
				}
			}
			if ((flags & CommandPaintFlags.bFocusRect) != 0 && (e.State & DrawItemState.Focus) != 0)
				ControlPaint.DrawFocusRectangle(g, r);
		}

		internal void OnMeasureItem(ICommandBar cmds, MeasureItemCmdEventArgs e, CommandPaintFlags flags, ICommand cmd, int nPos)
		{
			Font font = e.Font != null ? e.Font : MenuFont;
			if (cmd == null) {
				e.ItemWidth = 10;
				e.ItemHeight = 8;
				return;
			}
			// Each row fits both the text and the picture: font height 13 needs 19, PictureSize 16
			// needs 20, so the row is 20 high.
			int height = Math.Max(font.Height + 6, ((CommandBar) cmds).PictureSize + 4);
			bool listValue = (flags & CommandPaintFlags.bChecked) != 0 && (cmd.Style & CommandStyle.eldevexCheckBox) != 0;
			if (listValue && (cmd.Style & CommandStyle.eldevexOwnerDraw) != 0) {
				// Owner-drawn list values start as a square cell in vertical style, or else 90
				// wide, and the bar's handler may change the size. Index carries the list's
				// command ID.
				bool grid = (cmd.Style & CommandStyle.eldevexVertical) != 0;
				e.ItemWidth = grid ? height : 90;
				e.ItemHeight = height;
				e.Index = (CommandID) cmd.ID;
				((CommandBar) cmds).OnMeasureItem(e);
				return;
			}
			int width = 0;
			if (listValue) {
				for (int i = 0; i < cmd.List.Count; i++) {
					Command item = GetListItemCommand(cmds, cmd, cmd.List[i]);
					if (item != null)
						width = Math.Max(width, MeasureText(e.Graphics, item.Text, font));
				}
			}
			else {
				Command item = (Command) cmd;
				width = MeasureText(e.Graphics, item.Text, font);
				// A non-negative picture index adds the picture's size plus its 4-pixel gap,
				// matching OnDrawItem.
				if (item.Picture >= 0)
					width += ((CommandBar) cmds).PictureSize + 4;
			}
			// For example, text 50 wide gives an entry 90 wide.
			e.ItemWidth = width + 2 * cMargin;
			e.ItemHeight = height;
		}

		private static int MeasureText(Graphics g, string text, Font font)
		{
			if (text == null)
				return 0;
			// Without a Graphics, the width comes from TextRenderer; with one, GDI+ measures it
			// and the result is rounded up.
			if (g == null)
				return TextRenderer.MeasureText(text, font).Width;
			return (int) Math.Ceiling(g.MeasureString(text, font).Width);
		}

		/// <summary>
		/// Paints the current value of a drop-down: the owner draws a check-box list's value
		/// (nSelectedId, or nParameter when nothing of the list is selected), else the text of the
		/// selected command or of the command itself.
		/// </summary>
		internal void Paint(ICommandBar cmds, Graphics g, ref Rectangle r, CommandPaintFlags flags, ICommand cmd, HiliteFlags hilite, ref CommandPaint cp, int nSelectedId, int nParameter)
		{
			if (cp != null && cp.brushBack != null)
				g.FillRectangle(cp.brushBack, r);
			if (cmd == null)
				return;
			bool focus = hilite == HiliteFlags.bForeground;
			// The bar's handler draws an owner-drawn field as a combo-box edit item, with
			// nSelectedId as its index. It is marked disabled without bEnabled and focused when
			// the highlight is foreground.
			if ((cmd.Style & CommandStyle.eldevexOwnerDraw) != 0) {
				DrawItemState state = DrawItemState.ComboBoxEdit;
				if ((flags & CommandPaintFlags.bEnabled) == 0)
					state |= DrawItemState.Disabled;
				if (focus)
					state |= DrawItemState.Focus;
				((CommandBar) cmds).OnDrawItem(new DrawItemCmdEventArgs(g, MenuFont, r, nSelectedId, state, cmd.ID, nParameter));
			}
			else {
				Command item = (Command) cmd;
				// A check-box command reads nSelectedId as a list value, and any other command
				// reads it as a position in the bar. A negative value shows the command's own
				// text.
				if (nSelectedId >= 0)
					item = (cmd.Style & CommandStyle.eldevexCheckBox) != 0 ? GetListItemCommand(cmds, cmd, nSelectedId) : cmds.GetCommandFromPos(nSelectedId);
				if (item != null && item.Text != null) {
					using (StringFormat sf = new StringFormat(StringFormatFlags.NoWrap)) {
						sf.LineAlignment = StringAlignment.Center;
						g.DrawString(item.Text, MenuFont, SystemBrushes.WindowText, r, sf);
					}
				}
			}
			if (focus && (flags & CommandPaintFlags.bFocusRect) != 0)
				ControlPaint.DrawFocusRectangle(g, r);
		}
	}
}
