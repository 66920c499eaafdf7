using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	internal partial class CommandBar : ICommandBar
	{
		internal static CommandMenuUI CmdUI;
		internal int AddPicture(Bitmap p0) { throw new NotImplementedException(); }
		internal Command AddCommand(int p0) { throw new NotImplementedException(); }
		internal event CommandEventHandler CommandEvent;
		internal event DrawItemCmdEventHandler DrawItem;
		internal event MeasureItemCmdEventHandler MeasureItem;
		internal CommandBar() { throw new NotImplementedException(); }
		public Command this[int p0] { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
		public void ShowCommandMenu(object sender, int nMenu, object control, Point pt, CommandEventHandler handler, CommandMenuFlags flags, IUIObject extra) { throw new NotImplementedException(); }
		public Command GetCommandFromPos(int p0) { throw new NotImplementedException(); }
		public void Init(System.Resources.ResourceSet p0, int p1, int p2, int p3, int p4) { throw new NotImplementedException(); }
		public bool IgnoreDirty { get; set; }
		public int ReserveCommands(int p0) { throw new NotImplementedException(); }
		public int GetCommandPosFromID(int p0) { throw new NotImplementedException(); }
		public void OnCommandChange(object p0, int p1, int p2, int p3, int p4) { throw new NotImplementedException(); }
		public CommandPainter Painter { get; set; }
		public int ProcessPush(CommandMenuItem p0, int p1, ICommand p2, out int p3) { throw new NotImplementedException(); }
		public void PushCommand(object p0, int p1, ICommand p2, bool p3, object p4) { throw new NotImplementedException(); }
		public void PushCommand(CommandComboBox p0, int p1, Command p2, bool p3, object p4) { throw new NotImplementedException(); }
		public void PushCommand(CommandDropDown p0, int p1, ICommand p2, Point p3, CommandEventHandler p4, int p5) { throw new NotImplementedException(); }
	}
}
