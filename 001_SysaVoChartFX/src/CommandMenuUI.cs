using System;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;
using System.Drawing;

namespace SysaVo.ChartFX {
	/// <summary>
	/// Shows command lists as owner-drawn Windows Forms context menus.
	/// </summary>
	internal sealed class CommandMenuUI: ICommandUI
	{
		/// <summary>
		/// Static, so only one popup menu is alive at a time. Each new one frees the last.
		/// </summary>
		private static ContextMenu m_contextMenu;	// the context menu

		// Free's all the menu items and separators in the collection
		//
		private void FreeMenuItems(Menu.MenuItemCollection items)
		{
			if (items == null)
				return;

			// copy into an array
			MenuItem[] mArray = new MenuItem[items.Count];
			for (int nLoop = 0; nLoop < items.Count; nLoop++)
				mArray[nLoop] = items[nLoop];

			// clear the collection
			items.Clear();

			// go thru and delete the submenu items and kill the components
			for (int nLoop = 0; nLoop < mArray.Length; nLoop++)
			{
				// Submenus are freed depth-first before the item that owns them is disposed.
				FreeMenuItems(mArray[nLoop].MenuItems);
				mArray[nLoop].Dispose();
			}
		}

		// delete the last context menu, if any, and build a new one
		//
		private ContextMenu MakeMenu(ICommandBar cmds, ICommand cmdParent, CommandEventHandler handler,
			CommandMenuFlags flags,CommandEventHandler handlerSetup, object extraCmdInfo)
		{
			// free the old commands from the last invokation
			if (m_contextMenu != null)
			{
				FreeMenuItems(m_contextMenu.MenuItems);
				m_contextMenu.Dispose ();
			}

			m_contextMenu = new ContextMenu();

			// set menu fonts
			//
			CommandMenuItem.SyncPainterSystem(cmds, cmdParent.Style);

			// create the context menu to be attached to the given control
			//
			CommandMenuItem.AddMenuItems(cmds, cmdParent, m_contextMenu, handler,
				((int)flags & (int)CommandMenuFlags.bExternalConsumer) != 0, handlerSetup,
				extraCmdInfo);
			return m_contextMenu;
		}

		#region ICommandUI Members
		void ICommandUI.ShowMenu(object control,Point pt,ICommandBar cmds, ICommand cmdParent, CommandEventHandler handler,
			CommandMenuFlags flags,CommandEventHandler handlerSetup, object extraCmdInfo)
		{
			// Do the actual popup
			ContextMenu contextMenu = MakeMenu(cmds,cmdParent,handler,flags,handlerSetup,extraCmdInfo);
			contextMenu.Show(control as System.Windows.Forms.Control,pt);
		}

		Font ICommandUI.MenuFont
		{
			get {return SystemInformation.MenuFont;}
		}

		Size ICommandUI.MenuCheckSize
		{
			get {return SystemInformation.MenuCheckSize;}
		}

		bool ICommandUI.IsClient
		{
			get{return true;}
		}
	
		#endregion
	}

	/// <summary>
	/// Settings shared by every item of one menu level, built once from the parent command.
	/// </summary>
	internal sealed class CommandInfo
	{
		// information of UI to sync/pass to child items
		// As such these items are ready
		//
		internal CommandStyle Style;
		internal ICommandBar Commands;
		internal CommandPaintFlags PaintFlags;
		internal ICommand Command;
		internal CommandEventHandler Handler;
		internal CommandEventHandler SetupHandler;
		internal int CommandId;
		internal bool useParentCommand;
		internal bool externalHandler;
		internal object extraData;

		// simple constructor
		public CommandInfo(ICommandBar cmds, ICommand cmdParent, CommandEventHandler handler, bool bExternalHandler, CommandEventHandler handlerSetup, object objExtra)
		{
			this.Commands = cmds;
			this.Command = cmdParent;
			Style = cmdParent.Style;
			this.Handler = handler;
			this.SetupHandler = handlerSetup;
			this.CommandId = cmdParent.ID;
			this.useParentCommand = 
				(((int)Style & (int)CommandStyle.eldevexUseParentCmd) != 0);
			this.externalHandler = bExternalHandler;
			this.extraData = objExtra;

			// setup the paint flags for the SubCommands
			//
			this.PaintFlags = CommandPaintFlags.bVisible | CommandPaintFlags.bCmdDevelper | 
				CommandPaintFlags.bHeight | CommandPaintFlags.bText;

			// Check-box lists act through the parent command and draw a check mark instead of an
			// enabled state.
			if (((int)Style & (int)CommandStyle.eldevexCheckBox) != 0)
			{
				PaintFlags |= CommandPaintFlags.bChecked;
				useParentCommand = true;
			}
			else
				PaintFlags |= CommandPaintFlags.bEnabled;

			if (handler != null)
				PaintFlags |= CommandPaintFlags.bFocusRect;

			// Vertical (grid) lists draw without a selection highlight, height or text.
			if (((int)Style & (int)CommandStyle.eldevexVertical) != 0)
			{
				PaintFlags |= CommandPaintFlags.bNoSelection;
				PaintFlags &= ~(CommandPaintFlags.bHeight | CommandPaintFlags.bText);
			}
		}
	}//end class

	/// <summary>
	/// Owner-drawn menu entry bound to one command.
	/// </summary>
	internal sealed class CommandMenuItem: MenuItem
	{
		private ICommand m_cmd;
		private int m_nComID;
		private CommandInfo m_info;
		private int m_cmdColumn;

		//////////////////////////////////////////////////////////////////
		// Constructor - makes a single menu entry either from an ID
		// and the command bar or from the actual command
		//
		internal CommandMenuItem(ICommandBar cmds, CommandInfo info, ICommand cmd, int nID)
		{
			m_info = info;

			// Convert men into a menu item
			//
			this.OwnerDraw = true;
			// Mono measures an owner-drawn item only when a MeasureItem handler is attached.
			this.MeasureItem += delegate { };

			// if this is -1 then there is no command
			// i.e. place a blank horizontal spacer
			//
			if (nID == -1)
			{
				m_cmd = null;
				m_nComID = -1;
				Enabled = false;
				return;
			}

			// setup
			if (((int)info.Style & (int)CommandStyle.eldevexCheckBox) != 0)
			{
				// if this is a menu command that has a parent as worker proc
				// just copy the ID and cmd
				//
				m_nComID = nID;		// The ID of Menu Command
				m_cmd = info.Command;		// our cmd is the parent cmd
				return;
			}
			else
			{
				// else get the command and id accordingly
				// from the command bar
				//
				if (cmd == null)
				{
					m_nComID = cmds.GetCommandPosFromID(nID);
					m_cmd = cmds.GetCommandFromPos(m_nComID);
				}
				else
				{
					m_nComID = nID;		// The ID of MenuCommand
					m_cmd = cmd;		// menu comments are their own worker procs
				}
			}

			// setup enabled state
			//
			Enabled = m_cmd.Enabled;

			// check if there are submenu items
			//
			ICommandList cmdList = m_cmd.List;
			// Builds child items right away, recursively, for commands that have a list.
			if (cmdList != null && cmdList.Count != 0)
			{
				AddMenuItems(cmds, m_cmd, this, info.Handler,
					info.externalHandler, info.SetupHandler,
					info.extraData);
			}
		}

		internal static void AddMenuItems(ICommandBar cmds,
			ICommand cmdParent, Menu menu, CommandEventHandler handler,
			bool bExternalHandler, CommandEventHandler handlerSetup,
			object extraCmdInfo)
		{
			Menu.MenuItemCollection menuItems = menu.MenuItems;

			int nTotal;
			int nMenuCols;
			int nTempID;
			int nCmdCol = 0;
			int nLoop;
			bool bBreak;
			bool bColumnMajor;

			// cmd and cmd ID for the menu
			CommandMenuItem item;

			// iterate thru Main Menu
			//
			CommandInfo info = new CommandInfo(cmds,cmdParent,handler,bExternalHandler,handlerSetup,extraCmdInfo);
			ICommandList cmdList = info.Command.List;
			int nCt = cmdList.Count;
			bColumnMajor = ((int)info.Style & (int)CommandStyle.eldevexColumnMajor) != 0;

			// get the lay out
			//
			if (((int)info.Style & (int)CommandStyle.eldevexVertical) != 0)
			{
				CommandsEventArgs e = 
					new CommandsEventArgs(info.Command.ID,-1);

				// check we really have handler
				e.nNotify = CommandEventNotify.bNotify;
				if (handlerSetup != null)
					handlerSetup(null,e);

				// sanity check that user did setup values properly
				if (e.size.IsEmpty)
					ChartHelpers.SplitTriangular(nCt,out nTotal, out nMenuCols);
				else
				{
					nTotal = e.size.Width;
					nMenuCols = e.size.Height;
				}
				bBreak = true;
			}
			else
			{
				bBreak = false;
				nTotal = nCt;
				nMenuCols = 1;
			}

			/////////////////////////////////////////////////////////
			// Lay out in vertical or horizontal layout
			// if the user passed in ints were sufficent
			//
			int nX = 0;
			int nY = 0;

			// get the total vertical vs horizontal size
			// squared in case the user messed with numbers
			//
			int nTotalOrder = nTotal * nMenuCols;
			for (nLoop = 0; nLoop < nTotalOrder; nLoop++)
			{
                int nWork;
                Command cmdRaw;
                int nID;

				////////////////////////////////////////////////////
				// if we are VERTICAL calculate the index
				//
				if (bColumnMajor)
				{
					// For example, with 3 per column, 2 columns and 5 commands, column 0 shows
					// indexes 0, 2, 4 and column 1 shows 1, 3 and a blank. So commands read across
					// rows.
					nWork = nX * nMenuCols + nY;
				}
				else
				{
					// otherwise HORIZONTAL we can just ++
					nWork = nLoop;
				}

                nID = nWork < nCt ? cmdList[nWork] : -1;

				////////////////////////////////////////////////////
				// If we have a worker proc, some special init
				//
				if (nID == -1 || ((int)info.Style & (int)CommandStyle.eldevexCheckBox) != 0)
				{
					cmdRaw = null;
					nTempID = nID;
				}
				else
				{
					// get the command ID and command
					nTempID = cmds.GetCommandPosFromID(nID);
					cmdRaw = cmds.GetCommandFromPos(nTempID);

					////////////////////////////////////////////////////
					// SUB COMMAND STYLE special init
					//
					if (((int)cmdRaw.Style & (int)CommandStyle.eldevexSubCommand) != 0)
					{
						// if it is only 1 id consider
						// as a command potentially
						//
						if (cmdRaw.SubCommandID.Count == 1)
						{
							nTempID = cmdRaw.SubCommandID[0];
							cmdRaw = null;
						}
					}
				}

				///////////////////////////////////////////////////////
				// pass on id and command and the parent command
				//
				item = new CommandMenuItem(cmds,info,cmdRaw,nTempID);
				item.m_cmdColumn = nCmdCol;

				// do the actual add
				//
				if (bBreak && nX == 0)
				{
					// since we have the width set the break
					// to fake the MenuItems into doing comands
					item.Break = true;
				}

				menuItems.Add(item);

				// fixup our vertical horizontal simulation of a 2D command list in a Menu
				//
				if (++nX == nTotal)
				{
					nX = 0;
					++nY;
				}
			}
		} /* end menu fluster cluster command adding routine */

		#region Properties

		/// <summary>
		/// Utility to sync UI with the UI widths so as the UI matches
		/// the command bar.
		/// </summary>
		internal static void SyncPainterSystem(ICommandBar cmds, CommandStyle style)
		{
			cmds.Painter.SyncSystem(true,style);
		}

		#endregion Properties

        #region method OnDrawItem
		protected override void OnDrawItem(DrawItemEventArgs diea)
		{
			CommandPaintFlags nFlags = m_info.PaintFlags;
			if ((m_cmdColumn != 0))
				nFlags |= CommandPaintFlags.bQuesiMargin;

			m_info.Commands.Painter.OnDrawItem(
				m_info.Commands,
                ChartHelpers.ToDrawItemArgs(diea, null, m_nComID),
				nFlags,
				m_cmd,
				m_nComID);
		}
		#endregion method OnDrawItem


		/// <summary>
		/// Check-box and parent-command lists measure with the parent command and its ID.
		/// </summary>
		private void DetermineMenuIDAndCommand(out ICommand cmdWork, out int nWorkID)
		{
			if (m_info.useParentCommand)
			{
				cmdWork = m_info.Command;
				nWorkID = m_info.CommandId;
			}
			else
			{
				// there is an actual cmd and id to process
				//
				cmdWork = m_cmd;
				nWorkID = m_nComID;
			}
		}

		#region method OnMeasureItem
        protected override void OnMeasureItem(MeasureItemEventArgs mea)
		{
			// setup for the simply command cases
			//
			ICommand cmdWork;
			int nWorkID;
			DetermineMenuIDAndCommand(out cmdWork, out nWorkID);

			// ask the UI mapper to convert what it can
			//
			MeasureItemCmdEventArgs miArgs = ChartHelpers.ToMeasureItemArgs(mea, null, nWorkID, mea.Index);

			CommandPaintFlags nFlags = m_info.PaintFlags;
			if ((m_cmdColumn != 0))
				nFlags |= CommandPaintFlags.bQuesiMargin;

			// set the width
			m_info.Commands.Painter.OnMeasureItem(
				m_info.Commands,
				miArgs,
				nFlags,
				cmdWork,
				nWorkID);

			// fixup menu args with info from
			// UI converted args
			mea.ItemHeight = miArgs.ItemHeight;
			mea.ItemWidth = miArgs.ItemWidth;
		}

		#endregion method OnMeasureItem

		#region method OnClick
		private void DoOnClickWork(EventArgs e,MenuItem baseClass)
		{
			int nId = m_nComID;

			//////////////////////////////////////////////////////// 
			// CHECK BOX STYLE special case - only 1 level of indirection
			// Because we are dealing the the base class we can't
			// do API extensions to detect the calling MenuItem
			//
			if (((int)m_info.Style & (int)CommandStyle.eldevexCheckBox) != 0)
				nId = -m_nComID;

			// if the user has passed us a dispatch handler via the args
			// override the internal dispatch mechanism
			//
			if (m_info.Handler != null)
			{
				CommandsEventArgs cmds;
				if (m_info.externalHandler)
				{
					int nPos;
					// Leaf commands report the processed value and position. Commands with a list
					// report their own ID plus that value.
					int nWork = m_info.Commands.ProcessPush(this,nId,m_cmd,out nPos);

					// do not pass id == to to the user, only the command
					ICommandList list = m_cmd.List;
					if (list == null || list.Count == 0)
						cmds = new CommandsEventArgs(nWork,nPos);
					else
						cmds = new CommandsEventArgs(m_cmd.ID,nWork);

					// detect the calling widget
					ContextMenu menu = base.GetContextMenu();
					Control ctl = menu.SourceControl;
				}
				else
				{
					// a chart specific handler
					//
					cmds = new CommandsEventArgs(null,m_cmd.ID,m_nComID,-1,-1);
				}

				cmds.objExtra = (IUIObject)m_info.extraData;
				m_info.Handler(null,cmds);
			}
			else
			{
				//no need to invoke the handler (It isn't set!)
				//
				m_info.Commands.PushCommand(null,nId,m_cmd,true,m_info.extraData);
			}			
		}
		
		protected override void OnClick(EventArgs e)
		{
			DoOnClickWork(e,this);
		}
		#endregion method OnClick

	}

																	   //
	sealed internal class CommandComboBox: ComboBox
	{
		private ICommandBar m_cmds;
		//////////////////////////////////////////////////////////////////
		// Contructor
		//
		public CommandComboBox(ICommandBar cmds)
		{
			this.DrawMode = DrawMode.OwnerDrawFixed;
			m_cmds = cmds;
		}

		/// <summary>
		/// nCount of -1 walks forward from nCmd until a command is missing, is not shown in menus,
		/// or is a valid-list command after the first one.
		/// </summary>
		public void FillItems(int nParentCmd, int nCmd, int nCount)
		{
			// cmd and cmd ID for the menu
			int nWork, nID;
			nID = 0;
			ObjectCollection combosCollection = base.Items;

			CommandList submenuList = null;	// extra menu item indirect tracking
			Command cmd;

			// handle submenu items
			if (nParentCmd != -1)
			{
				cmd = m_cmds.GetCommandFromPos(nParentCmd);
				if (((int)cmd.Style & (int)CommandStyle.eldevexSubMenu) != 0)
				{
					ICommand cmdParent = (ICommand)cmd;
					// Only an expanded submenu limits the items to its own sub-command IDs.
					if (((int)cmdParent.State & (int)CommandState.bExpanded) != 0)
						submenuList = cmd.SubCommandID;
				}
			}

			int nLoop = 0;
			bool fValid;
			int nCmdPos;
			while (true)
			{
				cmd = m_cmds.GetCommandFromPos(nCmd);
				if (nCount == -1)
				{
					if (cmd == null || ((int)cmd.Style & (int)CommandStyle.eldevexShowInMenu) == 0 || (((int)cmd.Style & (int)CommandStyle.eldevexValidList) == (int)CommandStyle.eldevexValidList && nLoop != 0))
						break;
				}

				// is it a valid combo item
				// add sub menu items to the main menu
				// for now just append to the end of the menu - followed by the submenu itself
				// this is not a complete fixup to the menu system
				//
				if (submenuList != null)
				{
					fValid = false;
					nCmdPos = cmd.ID;
					foreach (int nID2 in submenuList)
					{
						if (nID2 == nCmdPos)
						{
							fValid = true;
							break;
						}
					}
				}
				else
				{
					fValid = true;
				}

				// Valid add to the end of the list
				//
				if (fValid)
				{
					// returns the index where we were added, but we don't care in this box, a sorted list box does
					//
					nID = combosCollection.Add(nCmd);

					// if we need to set the current selection as checked
					//
					if (cmd.Checked) this.SelectedIndex = nID;
				}

				// iterate the next
				//
				++nCmd;
				++nLoop;

				// while
				if (nCount != -1 && nLoop >= nCount)
				{
					break;
				}
			}

			// go thru the submenu to build the list
			if (submenuList != null)
			{
				// Submenu commands that lie outside the walked range are added at the end.
				// Contains keeps them from being added twice.
				foreach (int nID2 in submenuList)
				{
					// handle no positions in the list (submenu)
					nWork = m_cmds.GetCommandPosFromID(nID2);
					if (!combosCollection.Contains(nWork))
					{
						// sub menu item is not a member add it
						//
						cmd = m_cmds.GetCommandFromPos(nWork);
						nID = combosCollection.Add(nWork);
						if (cmd.Checked)
							this.SelectedIndex = nID;
					}
					// if
				}
				// foreach
			}
			// if
		} /* end combo box filling routine */

		#region method OnDrawItem
		protected override void OnDrawItem(DrawItemEventArgs ev)
		{
			int nIndex = ev.Index;
			if (nIndex != -1)
			{
				int nCmdPos = (int)Items[nIndex];
				Command cmdWork = m_cmds.GetCommandFromPos(nCmdPos);

				CommandPaintFlags nFlags = CommandPaintFlags.bVisible | CommandPaintFlags.bCmdDevelper |
					CommandPaintFlags.bListItem | CommandPaintFlags.bText | CommandPaintFlags.bShowFrame;

				// The edit portion of the combo is always drawn enabled.
				if ((ev.State & DrawItemState.ComboBoxEdit) != 0)
					nFlags |= CommandPaintFlags.bEnabled;					

				m_cmds.Painter.OnDrawItem(m_cmds,
                    ChartHelpers.ToDrawItemArgs(ev, null, nCmdPos),
					nFlags,
					cmdWork,
					nCmdPos);
			}
		}
		#endregion method OnDrawItem

		#region method OnMeasureItem
		protected override void OnMeasureItem(MeasureItemEventArgs ev)
		{
			int nIndex = ev.Index;

			// unlike OnDrawItem above, this event is raised for each element
			// in if we are not of Command Style - in which case we are not to handle this.
			//
			if (nIndex != -1)
			{
				int nCmdPos = (int)Items[nIndex];
				Command cmdWork = m_cmds.GetCommandFromPos(nCmdPos);
				m_cmds.Painter.OnMeasureItem(
					m_cmds,
					ChartHelpers.ToMeasureItemArgs(ev, null, nCmdPos, ev.Index),
					CommandPaintFlags.bVisible | CommandPaintFlags.bCmdDevelper | CommandPaintFlags.bListItem | CommandPaintFlags.bText,
					cmdWork,
					nCmdPos);
			}
		}
		#endregion method OnMeasureItem

		public void PushSelectedCommand()
		{
			// fake the dispatch

			int nCmdPos = (int)SelectedItem;
			Command cmdWork = m_cmds.GetCommandFromPos(nCmdPos);

			m_cmds.PushCommand(this,nCmdPos,cmdWork,true,null);
		}
	}

	//
	// This class implements a dumb little control
	// used to display the current element and if selected
	// will popup a submenu to get a new element
	//
	sealed internal class CommandDropDown: Control
	{
		private ICommandBar m_cmds;			// the command bar itself
		private ICommand m_cmd;				// command who owns this in the heirachy
		private int m_nCmdPos;				// the position that we are drawn to;
		private bool m_bPressed;			// want to manage the popup ourselff
		/// <summary>
		/// -1 means no selection.
		/// </summary>
		private int m_nPos;					// position in the sub menu list
		private int m_nParam;				// payload to pass on

		private EventHandler m_eventHandler;// notification that we changed at selection time

		//////////////////////////////////////////////////////////////////
		// Contructor
		public CommandDropDown(ICommandBar cmds, int nCmd, int nParam)
		{
			m_cmds = cmds;
			m_cmd = cmds.GetCommandFromPos(nCmd);
			m_nCmdPos = nCmd;
			m_bPressed = false;
			m_nPos = -1;
			m_nParam = nParam;
		}

		// UI exported routine
		#region Expose Command Properties

		/// <summary>
		/// Property accessor to command offsets in the list
		/// </summary>
		public int SelectedId
		{
			get
			{
				return m_nPos;
			}
			set
			{
				m_nPos = value;
				// Paints at once without the combo border. The next full OnPaint adds it back.
				DoRepaint();	// make it show
			}
		}

		// Payload for the command
		// which in this case is not very interesting
		//
		public int Parameter
		{
			get
			{
				return m_nParam;
			}
		}

		private void DrawThis(Graphics grfx, bool bCombo)
		{
			Rectangle rcClient = base.ClientRectangle;

			// draw a combo like rectangle
			//
			if (bCombo) ControlPaint.DrawBorder3D(grfx,rcClient,Border3DStyle.Sunken);

			// give us a 1 pixel border for the widget itself and one for the button
			//
			rcClient.Inflate(-2,-2);

			// drop button size
			//
			int nBtnWid;
			Rectangle rcText = rcClient;

			CommandPaint cp = new CommandPaint();

			CommandPaintFlags flags = CommandPaintFlags.bCmdDevelper | CommandPaintFlags.bFocusRect |
				CommandPaintFlags.bEnabled | CommandPaintFlags.bShowFrame;

			cp.brushBack = (Enabled) ? System.Drawing.SystemBrushes.Window : 
				System.Drawing.SystemBrushes.Control;

			HiliteFlags nHilite = (HiliteFlags) ((Focused)? HiliteFlags.bForeground: HiliteFlags.bNormal);
			// Fixed 16-pixel width kept for the drop button on the right.
			int nBias = 16;

			rcText.Width -= (nBtnWid = nBias);

			// Allow an extra pixel around the combo for focus purposes
			//
			rcText.Inflate(-1,-1);
			rcText.Width -= 1;

			// paint the text
			//
			m_cmds.Painter.Paint(
				m_cmds,
				grfx,
				ref rcText,
				flags,
				m_cmd,
				nHilite,
				ref cp,
				SelectedId,
				Parameter);

			if (bCombo)
			{
				ControlPaint.DrawComboButton(grfx, rcClient.Right - nBtnWid,
					rcClient.Top, nBtnWid, rcClient.Height,
					Enabled ? System.Windows.Forms.ButtonState.Normal : System.Windows.Forms.ButtonState.Inactive);
			}
		}

		protected override void OnPaint(PaintEventArgs ev)
		{
			DrawThis(ev.Graphics,true);
		}

		private void OnSubCommand(Object sender,CommandsEventArgs e)
		{
			// Stores the picked ID, repaints, and then notifies listeners.
			m_bPressed = false;
			m_nPos = e.nID;
			Refresh();
			RaiseValueChanged(new EventArgs());
		}

		#endregion Expose Command Properties

		#region Mouse

		protected override void OnMouseDown(MouseEventArgs ev)
		{
			// Toggles, so a second click closes the popup without opening it again.
			m_bPressed = !m_bPressed;
			if (!m_bPressed) return;

			// do the correct popup
			//
			try 
			{
				Focus();
			}
			catch (System.Security.SecurityException)	{}

			m_cmds.PushCommand(
					this,
					m_nCmdPos,
					m_cmd,
					new Point(0,ClientSize.Height),	// needs to attach to the client size.
					new CommandEventHandler(OnSubCommand),
					0);
		}
	#endregion

	#region Accept Focus so as to implement ICommand

	void DoRepaint()
	{
		Graphics grfx = CreateGraphics();
        // Fire off the paint handler
		DrawThis(grfx, false);
		grfx.Dispose();
	}

	protected override void OnLostFocus(EventArgs evArgs)
	{
		DoRepaint();
	}

	protected override void OnGotFocus(EventArgs evArgs)
	{
		DoRepaint();
	}

	#endregion	// Accept Focus

	#region ValueChanged to Delegate

	// +=, -= add(), remove()
	//
	internal event EventHandler ValueChanged
	{
		// Synchronized so that adding and removing handlers from different threads do not lose
		// updates.
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] 
		add   { m_eventHandler = (EventHandler)Delegate.Combine(m_eventHandler, value); }
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] 
		remove{ m_eventHandler = (EventHandler)Delegate.Remove (m_eventHandler, value); }
	}

	/// <summary>
	/// Notify the one or more clients
	/// </summary>
	internal void RaiseValueChanged(System.EventArgs e)
	{
		if(m_eventHandler != null)
			m_eventHandler(this, e);
	}

	#endregion	// NotifyParent
	}

}
