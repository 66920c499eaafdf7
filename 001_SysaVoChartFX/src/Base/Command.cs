using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	internal partial class Command : ICommand
	{
		internal bool Checked;
		internal CommandList SubCommandID;
		internal void InsertSubCommands(int p0, int p1) { throw new NotImplementedException(); }
		internal int Picture;
		internal string Text;
		internal int FindSubCommandID(int p0) { throw new NotImplementedException(); }
		internal void RemoveSubCommand(int p0) { throw new NotImplementedException(); }
		public CommandState State { get; set; }
		public CommandStyle Style { get; set; }
		public int ID { get; set; }
		public bool Enabled { get; set; }
		public ICommandList List { get; set; }
	}
}
