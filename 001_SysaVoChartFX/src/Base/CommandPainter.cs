using System;
using System.Drawing;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// Draws and measures the items of a command bar's menus, lists and drop-downs.
	/// </summary>
	internal sealed class CommandPainter
	{
		internal void SyncSystem(bool bForce, CommandStyle style) { throw new NotImplementedException(); }
		internal void OnDrawItem(ICommandBar cmds, DrawItemCmdEventArgs e, CommandPaintFlags flags, ICommand cmd, int nPos) { throw new NotImplementedException(); }
		internal void OnMeasureItem(ICommandBar cmds, MeasureItemCmdEventArgs e, CommandPaintFlags flags, ICommand cmd, int nPos) { throw new NotImplementedException(); }
		internal void Paint(ICommandBar cmds, Graphics g, ref Rectangle r, CommandPaintFlags flags, ICommand cmd, HiliteFlags hilite, ref CommandPaint cp, int nSelectedId, int nParameter) { throw new NotImplementedException(); }
	}
}
