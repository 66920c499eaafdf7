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
	/// The command table of a chart and the menus built from it. Built-in commands sit at
	/// position ID - first ID; commands added with other IDs follow after the reserved range.
	/// </summary>
	internal partial class CommandBar : ICommandBar
	{
		internal static CommandMenuUI CmdUI;

		private ArrayList m_commands;
		private ArrayList m_pictures;
		private int m_firstId;
		private int m_lastId;
		private int m_nextReserved;
		private int m_pictureSize;
		private bool m_ignoreDirty;
		private CommandPainter m_painter;

		internal event CommandEventHandler CommandEvent;
		internal event DrawItemCmdEventHandler DrawItem;
		internal event MeasureItemCmdEventHandler MeasureItem;
		/// <summary>Raised by OnCommandChange, so toolbars repaint their buttons.</summary>
		internal event EventHandler Changed;

		internal CommandBar()
		{
			m_commands = new ArrayList();
			m_pictures = new ArrayList();
			m_pictureSize = 16;
			m_painter = new CommandPainter();
		}

		internal int PictureSize
		{
			get { return m_pictureSize; }
		}

		/// <summary>
		/// The picture of a command; a missing one is a blank placeholder of the picture size.
		/// </summary>
		internal Image GetPicture(int index)
		{
			if (index >= 0 && index < m_pictures.Count)
				return (Image) m_pictures[index];
			return null;
		}

		internal int AddPicture(Bitmap p0)
		{
			// A strip of pictures (as galleries give them) is cut into squares of its height.
			int size = p0.Height;
			int first = m_pictures.Count;
			if (size <= 0 || p0.Width <= size) {
				m_pictures.Add(p0);
				return first;
			}
			for (int x = 0; x + size <= p0.Width; x += size)
				m_pictures.Add(p0.Clone(new Rectangle(x, 0, size, size), p0.PixelFormat));
			return first;
		}

		internal Command AddCommand(int p0)
		{
			Command cmd = new Command(p0);
			if (p0 >= m_firstId && p0 <= m_lastId && m_commands.Count > p0 - m_firstId)
				m_commands[p0 - m_firstId] = cmd;
			else
				m_commands.Add(cmd);
			return cmd;
		}

		public Command this[int p0]
		{
			get { return GetCommandFromPos(GetCommandPosFromID(p0)); }
			set
			{
				int pos = GetCommandPosFromID(p0);
				if (pos == -1 && p0 >= m_firstId && p0 <= m_lastId && m_commands.Count > p0 - m_firstId)
					pos = p0 - m_firstId;
				if (pos == -1)
					m_commands.Add(value);
				else
					m_commands[pos] = value;
			}
		}

		/// <summary>
		/// Shows the menu of a command. nMenu is a position in the table, or a built-in ID.
		/// </summary>
		public void ShowCommandMenu(object sender, int nMenu, object control, Point pt, CommandEventHandler handler, CommandMenuFlags flags, IUIObject extra)
		{
			int pos = nMenu >= m_firstId && nMenu <= m_lastId ? GetCommandPosFromID(nMenu) : nMenu;
			Command cmd = GetCommandFromPos(pos);
			if (cmd == null)
				return;
			NotifyLists(cmd);
			if (cmd.SubCommandID.Count == 0)
				return;
			ChartBarHelper.EnsureCommandUI();
			((ICommandUI) CmdUI).ShowMenu(control, pt, this, cmd, handler, flags, new CommandEventHandler(OnMenuSetup), extra);
		}

		public Command GetCommandFromPos(int p0)
		{
			if (p0 < 0 || p0 >= m_commands.Count)
				return null;
			return (Command) m_commands[p0];
		}

		/// <summary>
		/// Builds the table from the resource: an entry named by a hexadecimal ID holds the text,
		/// "ID.Style" the CommandStyle names, "ID.List" the sub-command IDs (hexadecimal; the item
		/// values of a check-box list are decimal), "ID.Picture" the picture index.
		/// </summary>
		public void Init(System.Resources.ResourceSet p0, int p1, int p2, int p3, int p4)
		{
			m_pictureSize = p1;
			m_firstId = p2;
			m_lastId = p3;
			m_nextReserved = p4;
			m_commands.Clear();
			for (int id = p2; id <= p3; id++)
				m_commands.Add(null);
			if (p0 == null)
				return;
			ArrayList keys = new ArrayList();
			foreach (DictionaryEntry entry in p0)
				keys.Add((string) entry.Key);
			// The commands first, so the lists below may name commands of any position.
			foreach (string key in keys) {
				if (key.IndexOf('.') == -1)
					AddCommand(ParseID(key)).Text = p0.GetString(key);
			}
			foreach (string key in keys) {
				int dot = key.IndexOf('.');
				if (dot == -1)
					continue;
				Command cmd = this[ParseID(key.Substring(0, dot))];
				string value = p0.GetString(key);
				switch (key.Substring(dot + 1)) {
				case "Style":
					cmd.Style = (CommandStyle) Enum.Parse(typeof(CommandStyle), value);
					break;
				case "Picture":
					cmd.Picture = int.Parse(value, CultureInfo.InvariantCulture);
					break;
				case "List":
					bool values = (cmd.Style & CommandStyle.eldevexCheckBox) != 0;
					foreach (string item in value.Split(new char[] {' '}, StringSplitOptions.RemoveEmptyEntries))
						cmd.SubCommandID.Add(item == "-" ? -1 : values ? int.Parse(item, CultureInfo.InvariantCulture) : ParseID(item));
					break;
				}
			}
		}

		private static int ParseID(string s)
		{
			return int.Parse(s, NumberStyles.HexNumber, CultureInfo.InvariantCulture);
		}

		public bool IgnoreDirty
		{
			get { return m_ignoreDirty; }
			set { m_ignoreDirty = value; }
		}

		/// <summary>
		/// Hands out count consecutive IDs of the range for commands made at run time.
		/// </summary>
		public int ReserveCommands(int p0)
		{
			int id = m_nextReserved;
			m_nextReserved += p0;
			return id;
		}

		public int GetCommandPosFromID(int p0)
		{
			if (p0 >= m_firstId && p0 <= m_lastId && p0 - m_firstId < m_commands.Count) {
				if (m_commands[p0 - m_firstId] != null)
					return p0 - m_firstId;
				return -1;
			}
			for (int pos = m_lastId - m_firstId + 1; pos < m_commands.Count; pos++) {
				Command cmd = (Command) m_commands[pos];
				if (cmd != null && cmd.ID == p0)
					return pos;
			}
			return -1;
		}

		public void OnCommandChange(object p0, int p1, int p2, int p3, int p4)
		{
			if (!m_ignoreDirty && Changed != null)
				Changed(this, EventArgs.Empty);
		}

		public CommandPainter Painter
		{
			get { return m_painter; }
			set { m_painter = value; }
		}

		/// <summary>
		/// The value a menu item stands for: the item value of a check-box list (its items come as
		/// negative values), otherwise the position of the command.
		/// </summary>
		public int ProcessPush(CommandMenuItem p0, int p1, ICommand p2, out int p3)
		{
			if (p2 != null && (p2.Style & CommandStyle.eldevexCheckBox) != 0 && p1 <= 0)
				p1 = -p1;
			p3 = p1;
			return p1;
		}

		/// <summary>
		/// Runs a command: p1 is its position, or minus the value of a check-box list item.
		/// A disabled command does nothing.
		/// </summary>
		public void PushCommand(object p0, int p1, ICommand p2, bool p3, object p4)
		{
			if (p2 == null || !p2.Enabled)
				return;
			CommandsEventArgs e;
			if ((p2.Style & CommandStyle.eldevexCheckBox) != 0)
				e = new CommandsEventArgs(p2.ID, p1 <= 0 ? -p1 : p1);
			else
				e = new CommandsEventArgs(p2.ID, 0);
			e.objExtra = p4 as IUIObject;
			OnCommand(e);
		}

		public void PushCommand(CommandComboBox p0, int p1, Command p2, bool p3, object p4)
		{
			PushCommand((object) p0, p1, (ICommand) p2, p3, p4);
		}

		/// <summary>
		/// Drops down the list of a command under a CommandDropDown; the handler gets the value
		/// picked (the colour index of a colour list, else the position of the command).
		/// </summary>
		public void PushCommand(CommandDropDown p0, int p1, ICommand p2, Point p3, CommandEventHandler p4, int p5)
		{
			if (p2 == null || !p2.Enabled)
				return;
			NotifyLists((Command) p2);
			if (p2.List == null || p2.List.Count == 0)
				return;
			int id = p2.ID;
			CommandEventHandler picked = delegate(object sender, CommandsEventArgs e) {
				int value = e.nID == id ? e.nID2 : e.nID;
				if (p4 != null)
					p4(sender, new CommandsEventArgs(value, e.nID2));
			};
			ChartBarHelper.EnsureCommandUI();
			((ICommandUI) CmdUI).ShowMenu(p0, p3, this, p2, picked, CommandMenuFlags.bExternalConsumer, new CommandEventHandler(OnMenuSetup), null);
		}

		internal void OnCommand(CommandsEventArgs e)
		{
			if (CommandEvent != null)
				CommandEvent(this, e);
		}

		/// <summary>
		/// Asks the owner to fill the lists of a menu and of its sub-menus before they are shown.
		/// </summary>
		private void NotifyLists(Command cmd)
		{
			Notify(cmd);
			if ((cmd.Style & CommandStyle.eldevexCheckBox) != 0)
				return;
			foreach (int id in cmd.SubCommandID) {
				Command sub = id == -1 ? null : this[id];
				if (sub != null && sub != cmd && sub.SubCommandID.Count != 0)
					NotifyLists(sub);
			}
		}

		private void Notify(Command cmd)
		{
			CommandsEventArgs e = new CommandsEventArgs(cmd.ID, -1);
			e.nNotify = CommandEventNotify.bNotify;
			OnCommand(e);
		}

		private void OnMenuSetup(object sender, CommandsEventArgs e)
		{
			OnCommand(e);
		}

		internal void OnDrawItem(DrawItemCmdEventArgs e)
		{
			if (DrawItem != null)
				DrawItem(this, e);
		}

		internal void OnMeasureItem(MeasureItemCmdEventArgs e)
		{
			if (MeasureItem != null)
				MeasureItem(this, e);
		}
	}
}
