/*
 * Creates, shows, hides and saves the chart's bars (two kinds of legend box, toolbars, a data
 * editor and a user legend box), and keeps the chart's shared command bar in step with them.
 * CreateBar picks a client by ChartType, stores it in that type's chart field and wraps it in a
 * BarControl; toolbars also get their button list from the command bar. UpdateBarType drives
 * creation or hiding and keeps the type bit in chart.ade.m_dwTypeMask. GetOrCreateCommandBar
 * builds chart.aeb on first use. The gallery helpers edit it with IgnoreDirty raised, then put the
 * caller's setting back.
 */
namespace SysaVo.ChartFX {
  using SysaVo.ChartFX.Base;
  using System.Drawing;
  using System.Resources;

  internal struct ChartBarHelper {
    /// <summary>
    /// Returns false for a null client, so callers can test a bar that was never created.
    /// </summary>
    internal static bool IsBarVisible(IBarClient client) {
      return client == null ? false : client.Visible;
    }

    /// <summary>
    /// Returns null when the type has no client, so callers must check the result. Each client is
    /// stored in its own chart field before wrapping, replacing any earlier one.
    /// </summary>
    internal static IBar CreateBar(ChartCore chart, ChartType type) {
      IBarClient client = null;
      switch (type) {
      case ChartType.mLegendBox:
        client = chart.adw = new LegendBox(true);  break;
      case ChartType.mToolBar:
        chart.aec = new Base.ToolBar();
        client = chart.aec;
        break;
      case ChartType.mDataLegendBox:
        client = chart.adx = new LegendBox(false);
        break;
      default:
        client = CreateOtherBarClient(chart, type);
        break;
      }
      if (client == null) {
        return null;
      }
      IBar bar = new BarControl(client);
      // Only toolbar clients get a command list. Legend boxes, the data editor and the user legend
      // box are returned as created.
      Base.ToolBar toolBar = client as Base.ToolBar;
      if (toolBar != null) {
        InitToolBar(chart, toolBar, type);
      }
      return bar;
    }

    internal static void AddBar(ChartCore chart, IBar bar, bool dock) {
      chart.aea.Add(bar, dock, chart.IsDesignMode);
      // The Visible event is sent only while the NoDisplay bit of chart.abt is clear.
      if ((chart.abt & ChartTypeEx.NoDisplay) == 0) {
        ((IBarClient) bar).BarEvent(BarEvent.Visible, false);
      }
    }

    /// <summary>
    /// With create set, reuses the client's bar or builds a new one whose ID is the type value and
    /// adds it docked. Otherwise hides the client, clears the type bit and returns null. The reuse
    /// branch resets create, so PostAdd runs only for a newly built bar that is visible.
    /// </summary>
    internal static IBar UpdateBarType(ChartCore chart, bool create, bool visible, IBarClient client, ChartType type) {
      IBar bar;
      if (create) {
        if (client == null) {
          bar = CreateBar(chart, type);
          if (bar == null) {
            return null;
          }
          bar.ID = (int) type;
          ((IBarClient) bar).Visible = visible;
          AddBar(chart, bar, true);
        } else {
          bar = client.Bar;
          ((IBarClient) bar).Visible = visible;
          create = false;
        }
      } else {
        if (client != null) {
          client.Visible = false;
        }
        bar = null;
        chart.ade.m_dwTypeMask &= ~type;
      }
      if (visible) {
        chart.ade.m_dwTypeMask |= type;
        if (create) {
          chart.aea.PostAdd(bar);
        }
      }
      // Runs on every path except the early null return.
      chart.acx.Q4(SetPropFlag.LabelsMask);
      return bar;
    }

    /// <summary>
    /// When saving with no client, a hidden bar is built so Serialize has an object to write. When
    /// loading with no client, null is passed.
    /// </summary>
    internal static void SerializeLegendBox(ChartCore chart, IPersistBase persist, bool loading, string name, IBarClient client, ChartType type) {
      IBar bar = null;
      if (client != null) {
        bar = client.Bar;
      } else if (!loading && persist.CanSerialize(name)) {
        bar = UpdateBarType(chart, true, false, client, type);
      }
      persist.Serialize(name, bar, "LegendBox", 0);
    }

    private static IBarClient CreateOtherBarClient(ChartCore chart, ChartType type) {
      IBarClient client;
      switch (type) {
      case ChartType.mDataEditor:
        client = chart.adz = new DataEditor();
        break;
      case ChartType.mUserLegendBox:
        client = chart.ady = new UserLegendBox();
        break;
      case ChartType.mAnnEditToolBar:
        client = chart.aed = new Base.ToolBar();
        break;
      default:
        client = null;
        break;
      }
      return client;
    }

    internal static Command GetGalleryCommand(ICommandBar commandBar, Gallery gallery) {
      // Gallery values start at 1: gallery 1 reads position 44, gallery 2 reads 45.
      return commandBar.GetCommandFromPos((int) gallery - 1 + 44);
    }

    internal static void EnsureCommandUI() {
      // CmdUI is static and shared by every CommandBar, so it is created only once.
      if (CommandBar.CmdUI == null) {
        CommandBar.CmdUI = new CommandMenuUI();
      }
    }

    /// <summary>
    /// With reset, the existing bar is initialised again rather than replaced. chart.EI and
    /// chart.EH surround Init, and chart.adr, when set, registers its commands again.
    /// </summary>
    internal static CommandBar GetOrCreateCommandBar(ChartCore chart, bool reset) {
      if (reset || chart.aeb == null) {
        EnsureCommandUI();
        ResourceSet resources = chart.F7("Tools.Commands", null);
        if (chart.aeb == null) {
          chart.aeb = new CommandBar();
        }
        CommandBar commandBar = chart.aeb;
        chart.EI();
        ((ICommandBar) commandBar).Init(resources, 16, 0x7300, 0x75ff, 0x7500);
        chart.EH((SetPropFlag) 507904);
        if (chart.adr != null) {
          chart.adr.InitializeAllCommands(commandBar);
        }
      }
      return chart.aeb;
    }

    private static void InitToolBar(ChartCore chart, Base.ToolBar toolBar, ChartType type) {
      // Makes sure chart.aeb exists before it is assigned to toolBar.Commands.
      GetOrCreateCommandBar(chart, false);
      int[] commands;
      switch (type) {
      case ChartType.mToolBar:
        commands = new int[21] { 0x734c, 0x7314, 0x7303, -1, 0x731e, 0x7350, 0x7351, -1, 0x7305, 0x7354, 0x7352, 0x7353, 0x7307, -1, 0x7355, 0x731d, 0x730f, 0x7313, 0x7308, -1, 0x7309 };
        break;
      case ChartType.mAnnEditToolBar:
        toolBar.ShowImages = false;
        commands = new int[5] { 0x7321, 0x7314, 0x7322, 0x7315, 0x7323 };
        break;
      default:
        // Any other type passes a null list to Init.
        commands = null;
        break;
      }
      toolBar.Commands = chart.aeb;
      ((IToolBar) toolBar).Init(commands);
    }

    /// <summary>
    /// Returns early with no picture. Otherwise appends count sub-commands to the command at
    /// position 0x1e. Entry i gets picture index p+i and command id r+i: if AddPicture returns 7
    /// and count is 3, the entries use pictures 7, 8 and 9.
    /// </summary>
    internal static void AddGalleryPictures(ChartCore chart, IGalleryType galleryType) {
      Bitmap picture = (Bitmap) galleryType.GetAttr(0, GalleryAttribute.Picture, 0, null);
      if (picture == null) {
        return;
      }
      string[] names = (string[]) galleryType.GetAttr(0, GalleryAttribute.Name, 0, null);
      int count = (int) galleryType.GetAttr(0, GalleryAttribute.Count, 0, null);
      CommandBar commandBar = GetOrCreateCommandBar(chart, false);
      ICommandBar commands = commandBar;
      bool ignoreDirty = commands.IgnoreDirty;
      commands.IgnoreDirty = true;
      int pictureIndex = commandBar.AddPicture(picture);
      Command galleryCommand = commands.GetCommandFromPos(0x1e);
      // New sub-commands go after the existing ones, so filling starts at the old count.
      int subIndex = galleryCommand.SubCommandID.Count;
      galleryCommand.InsertSubCommands(count, -1);
      int commandId = commands.ReserveCommands(count);
      for (int index = 0; index < count; index++) {
        Command command = commandBar[commandId];
        // Reserved ids that already have a command are reused; the rest are added.
        if (command == null) {
          command = commandBar.AddCommand(commandId);
        }
        command.Picture = pictureIndex++;
        command.Text = names[index];
        galleryCommand.SubCommandID[subIndex++] = commandId;
        chart.adr.SetGalleryIndex(commandId, galleryType, index);
        commandId++;
      }
      commands.IgnoreDirty = ignoreDirty;
    }

    internal static void RemoveGallerySubCommand(ChartCore chart, int commandId) {
      CommandBar commandBar = GetOrCreateCommandBar(chart, false);
      ICommandBar commands = commandBar;
      bool ignoreDirty = commands.IgnoreDirty;
      commands.IgnoreDirty = true;
      Command galleryCommand = commands.GetCommandFromPos(0x1e);
      // An unknown id gives a negative index and leaves the list unchanged.
      int index = galleryCommand.FindSubCommandID(commandId);
      if (index >= 0) {
        galleryCommand.RemoveSubCommand(index);
      }
      commands.IgnoreDirty = ignoreDirty;
    }

    /// <summary>
    /// Removes every sub-command of 0x731e whose id is in 0x7500..0x75ff, the range given as Init's
    /// last argument.
    /// </summary>
    internal static void RemoveCommandRange(ChartCore chart) {
      CommandBar commandBar = GetOrCreateCommandBar(chart, false);
      ICommandBar commands = commandBar;
      Command command = commands[0x731e];
      bool ignoreDirty = commands.IgnoreDirty;
      commands.IgnoreDirty = true;
      int count = command.SubCommandID.Count;
      int index = 0;
      while (index < count) {
        int subCommandId = command.SubCommandID[index];
        if (subCommandId <= 0x75ff && subCommandId >= 0x7500) {
          // The index stays put after a removal because the next item moves into this slot. Ids
          // [A, 0x7501, 0x7502, B] are checked at 0, 1, 1, 1 and end as [A, B].
          command.RemoveSubCommand(index);
          count--;
        } else {
          index++;
        }
      }
      commands.IgnoreDirty = ignoreDirty;
    }
  }
}
