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
	/// One entry of the command table: a button, a menu item, or a menu whose items are the
	/// sub-command IDs. A check-box list (eldevexCheckBox) holds item values instead of IDs and
	/// reports a click as its own ID with the value.
	/// </summary>
	internal partial class Command : ICommand
	{
		internal bool Checked;
		internal CommandList SubCommandID;
		internal int Picture;
		internal string Text;

		internal Command(int id)
		{
			ID = id;
			Enabled = true;
			Picture = -1;
			SubCommandID = new CommandList();
		}

		/// <summary>
		/// Inserts count empty entries at index; -1 appends them.
		/// </summary>
		internal void InsertSubCommands(int p0, int p1)
		{
			SubCommandID.Insert(p1 < 0 ? SubCommandID.Count : p1, p0);
		}

		internal int FindSubCommandID(int p0)
		{
			return SubCommandID.IndexOf(p0);
		}

		internal void RemoveSubCommand(int p0)
		{
			SubCommandID.RemoveAt(p0);
		}

		public CommandState State { get; set; }
		public CommandStyle Style { get; set; }
		public int ID { get; set; }
		public bool Enabled { get; set; }

		public ICommandList List
		{
			get { return SubCommandID; }
			set
			{
				CommandList list = value as CommandList;
				if (list == null) {
					list = new CommandList();
					for (int i = 0; value != null && i < value.Count; i++)
						list.Add(value[i]);
				}
				SubCommandID = list;
			}
		}
	}
}
