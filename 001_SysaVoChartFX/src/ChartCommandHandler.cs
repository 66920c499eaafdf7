/*
 * Keeps a chart's command bar in step with the chart and turns bar events into chart actions. The
 * constructor hooks the bar's command, draw and measure events, and UpdateCommandStates sets
 * checked and enabled states for the command groups picked by SetPropFlag bits. RouteCommand
 * passes commands to the chart's user or internal handlers, and most internal ones end in
 * MarkChanged. MarkChanged raises the changed-by-user event once and may snapshot the chart into
 * templateStream for RestoreFromStream. Static helpers save and load a template file in isolated
 * storage.
 */
namespace SysaVo.ChartFX {
  using System;
  using System.Drawing;
  using System.IO;
  using System.Windows.Forms;
  using System.IO.IsolatedStorage;
  using SysaVo.ChartFX.Base;
  using SysaVo.ChartFX.Extensions;
  
	internal partial class ChartCommandHandler 
  {
    private Chart chart;
    
    /// <summary>
    /// BinaryTemplate snapshot taken by NotifyChanged when the Modified flag is set. While it is
    /// non-null it enables SetPropsExtra and blocks further snapshots, until RestoreFromStream
    /// imports and clears it.
    /// </summary>
    internal Stream templateStream;
    
    internal ChartCommandHandler(Chart chart) 
    {
      this.chart = chart;
      CommandBar bar = ChartBarHelper.GetOrCreateCommandBar(chart, false);
      bar.CommandEvent += new CommandEventHandler(OnCommand);
      bar.DrawItem += new DrawItemCmdEventHandler(OnDrawItem);
      bar.MeasureItem += new MeasureItemCmdEventHandler(OnMeasureItem);
    }
    
    internal void ReleaseStream() 
    {
      if (templateStream != null) {
        templateStream.Close();
      }
    }
    
    /// <summary>
    /// Updates six consecutive axis commands, starting at AxisXScroll or AxisYScroll: gridlines,
    /// interlacing, visibility, shown labels, rotated labels and minor ticks. Bar positions are IDs
    /// minus LegendBox, so those IDs must stay contiguous and in this order. All six need a
    /// Cartesian gallery to be enabled, and the first two also need chart.EY(ChartStyle.ScrollUp).
    /// </summary>
    internal void UpdateAxisCommands(ICommandBar bar, bool axisX) 
    {
      Axis axis;
      CommandID nID;
      if (axisX) {
        axis = chart.ada;
        nID = CommandID.AxisXScroll;
      }
      else {
        axis = chart.adb;
        nID = CommandID.AxisYScroll;
      }
      bool flag2 = (chart.ade.m_dwTypeProp & GalleryProp.Cartesian) != 0;
      Command pCmdT;
      pCmdT = bar.GetCommandFromPos(nID - CommandID.LegendBox);
      pCmdT.Checked = axis.gridlinesValue;
      pCmdT.Enabled = flag2 && chart.EY(ChartStyle.ScrollUp);
      nID += 1;
      pCmdT = bar.GetCommandFromPos(nID - CommandID.LegendBox);
      pCmdT.Checked = axis.Interlaced;
      pCmdT.Enabled = flag2 && chart.EY(ChartStyle.ScrollUp);
      nID += 1;
      pCmdT = bar.GetCommandFromPos(nID - CommandID.LegendBox);
      pCmdT.Checked = axis.Visible;
      pCmdT.Enabled = flag2;
      nID += 1;
      pCmdT = bar.GetCommandFromPos(nID - CommandID.LegendBox);
      pCmdT.Checked = (axis.Style & AxisStyle.HideLabels) == 0;
      pCmdT.Enabled = flag2;
      nID += 1;
      pCmdT = bar.GetCommandFromPos(nID - CommandID.LegendBox);
      pCmdT.Checked = axis.labelAngle != 0;
      pCmdT.Enabled = flag2;
      nID += 1;
      pCmdT = bar.GetCommandFromPos(nID - CommandID.LegendBox);
      pCmdT.Checked = (axis.Style & AxisStyle.TicksMinor) != 0;
      pCmdT.Enabled = flag2;
    }
    
    /// <summary>
    /// Checks the command only for a non-null, visible client and returns that result for reuse; a
    /// null client unchecks it and returns false.
    /// </summary>
    internal bool UpdateBarClientCheck(ICommandBar bar, IBarClient client, CommandID id) 
    {
      Command cmd = bar.GetCommandFromPos(id - CommandID.LegendBox);
      bool visible = client != null && client.Visible;
      cmd.Checked = visible;
      return visible;
    }
    
    /// <summary>
    /// Only groups whose SetPropFlag bits are set are refreshed, but OnCommandChange still runs
    /// when flags is zero; when chart.aeb holds no bar, nothing happens.
    /// </summary>
    internal void UpdateCommandStates(SetPropFlag flags) 
    {
      CommandBar bar = chart.aeb;
      if (bar == null) {
        return;
      }
      Command pCmd;
      ICommandBar barRef = bar;
      if ((flags & SetPropFlag.Gallery) != 0) {
        Gallery nGallery = chart.ade.m_nGallery;
        // Galleries up to Doughnut have a dedicated command. Later ones use the gallery value as a
        // command ID, and a gallery with no command (position −1) checks nothing.
        if (nGallery <= Gallery.Doughnut) {
          pCmd = ChartBarHelper.GetGalleryCommand(barRef, nGallery);
        }
        else {
          int n = barRef.GetCommandPosFromID((int) chart.ade.m_nGallery);
          pCmd = n != -1 ? barRef.GetCommandFromPos(n) : null;
        }
        if (pCmd != null) {
          pCmd.Checked = true;
        }
      }
      bool flag = chart.ade.IsType(ChartType.Gantt);
      if ((flags & SetPropFlag.General) != 0) {
        pCmd = barRef.GetCommandFromPos(CommandID.GalleryPopup - CommandID.LegendBox);
        pCmd.Enabled = chart.EY(ChartStyle.Periods3D);
        bool flag2 = chart.EY(ChartStyle.GalleryGantt);
        pCmd = barRef.GetCommandFromPos(CommandID.GalleryGantt - CommandID.LegendBox);
        pCmd.Enabled = flag2;
        flag2 = chart.EY(ChartStyle.Color);
        pCmd = barRef.GetCommandFromPos(CommandID.GalleryPies - CommandID.LegendBox);
        pCmd.Enabled = flag2;
        flag2 = chart.EY(ChartStyle.LegendTitle);
        pCmd = barRef.GetCommandFromPos(CommandID.LegendTitlePopup - CommandID.LegendBox);
        pCmd.Enabled = flag2;
        flag2 = chart.EY(ChartStyle.GalleryExtended);
        pCmd = barRef.GetCommandFromPos(CommandID.GalleryError - CommandID.LegendBox);
        pCmd.Enabled = flag2;
        pCmd = barRef.GetCommandFromPos(CommandID.GalleryOHLC - CommandID.LegendBox);
        pCmd.Enabled = flag2;
        pCmd = barRef.GetCommandFromPos(CommandID.GalleryPareto - CommandID.LegendBox);
        pCmd.Enabled = flag2;
        pCmd = barRef.GetCommandFromPos(CommandID.Bubbles - CommandID.LegendBox);
        pCmd.Enabled = flag2;
        pCmd = barRef.GetCommandFromPos(CommandID.Area - CommandID.LegendBox);
        pCmd.Checked = chart.ade.IsType(ChartType.Mesh);
        pCmd.Enabled = (chart.ade.m_dwTypeProp & (GalleryProp.Pies | GalleryProp.Polar)) == 0;
        // Radio-style groups: the command offset by the current value is checked, e.g. Stacked
        // value 2 checks the one two positions after Stacked0, so each enum must map onto
        // consecutive commands.
        pCmd = barRef.GetCommandFromPos(CommandID.Stacked0 - CommandID.LegendBox + (int)
          chart.Stacked);
        pCmd.Checked = true;
        pCmd = barRef.GetCommandFromPos(CommandID.Appearance2D - CommandID.LegendBox
          + (int) chart.ace);
        pCmd.Checked = true;
        pCmd = barRef.GetCommandFromPos(CommandID.ColorsScheme2 - CommandID.LegendBox
          + (int) chart.ade.m_nScheme);
        pCmd.Checked = true;
        pCmd = barRef.GetCommandFromPos(CommandID.Smooth - CommandID.LegendBox);
        // Checked when either of the two lowest bits is set, so 1, 2 or 3 check it but 4 does not.
        pCmd.Checked = ((int)chart.ade.m_nSmoothFlags & 3) != 0;
        // Palettes
        bool flag3 = (chart.ade.m_dwTypeProp & GalleryProp.Cartesian) != 0;
        pCmd = barRef.GetCommandFromPos(CommandID.Palette - CommandID.LegendBox);
        pCmd.Enabled = flag3 || (chart.ade.m_dwTypeProp & GalleryProp.Palette) != 0;
        pCmd.Checked = chart.abw;
        pCmd = barRef.GetCommandFromPos(CommandID.AxisYVertical - CommandID.LegendBox);
        pCmd.Enabled = flag3;
        pCmd = barRef.GetCommandFromPos(CommandID.SeriesTypeLine - CommandID.LegendBox);
        pCmd.Enabled = flag3;
        pCmd = barRef.GetCommandFromPos(CommandID.Slope - CommandID.LegendBox);
        pCmd.Checked = chart.ade.IsType(ChartType.Manhattan);
        UpdateBarClientCheck(barRef, chart.aec, CommandID.LegendBoxVisible);
        bool flag4 = UpdateBarClientCheck(barRef, chart.adx, CommandID.GridWhole);
        bool flag5 = UpdateBarClientCheck(barRef, chart.adw, CommandID.GridPrincipal);
        UpdateBarClientCheck(barRef, chart.aed, CommandID.LegendTitleBox);
        bool flag6 = UpdateBarClientCheck(barRef, chart.ady, CommandID.SeriesAttr);
        pCmd = barRef.GetCommandFromPos(CommandID.GridSeriesMinor - CommandID.LegendBox);
        // A non-empty chart.ady enables this command and mirrors its visibility. Otherwise
        // IsImportableState picks either the Y-axis labels with chart.adw's visibility or
        // chart.adu with chart.adx's, and the command is enabled only if that list has items.
        if (chart.ady != null && !chart.ady.IsEmpty) {
          pCmd.Enabled = true;
          pCmd.Checked = flag6;
        }
        else {
          LabelList labelList;
          bool flag7;
          if (IsImportableState()) {
            labelList = chart.adb.labels;
            flag7 = flag5;
          }
          else {
            labelList = chart.adu;
            flag7 = flag4;
          }
          pCmd.Enabled = labelList != null && labelList.Count != 0;
          pCmd.Checked = flag7;
        }
        UpdateBarClientCheck(barRef, chart.adz, CommandID.LabelsBox);
        pCmd = barRef.GetCommandFromPos(CommandID.SetPropsExtra - CommandID.LegendBox);
        pCmd.Enabled = templateStream != null;
        // general "theme" props
        pCmd = barRef.GetCommandFromPos(CommandID.Font - CommandID.LegendBox);
        pCmd.Enabled = chart.EY(ChartStyle.Font);
        pCmd = barRef.GetCommandFromPos(CommandID.Shadows - CommandID.LegendBox);
        ((ICommand) pCmd).State = CommandState.TriState;
        pCmd = barRef.GetCommandFromPos(CommandID.Borders - CommandID.LegendBox);
        ((ICommand) pCmd).State = CommandState.TriState;
      }
      if ((flags & SetPropFlag.AxisXProps) != 0) {
        UpdateAxisCommands(barRef, true);
      }
      if ((flags & SetPropFlag.AxisYProps) != 0) {
        UpdateAxisCommands(barRef, false);
      }
      if ((flags & SetPropFlag.SeriesProps) != 0) {
        pCmd = barRef.GetCommandFromPos(CommandID.SeriesTypeMixedProps - CommandID.LegendBox);
        pCmd.Checked = flag;
        pCmd.Enabled = (chart.ade.m_dwTypeProp & GalleryProp.Pies3D) == 0
          && chart.EY(ChartStyle.SeriesTypeMixedProps);
        // GalleryStacked needs Gantt, the AxisXLabelsProps style and no Pies3D or Radar gallery;
        // the two depth commands also need View3D.
        bool flag7 = flag && chart.EY(ChartStyle.AxisXLabelsProps) &&
          (chart.ade.m_dwTypeProp & (GalleryProp.Pies3D | GalleryProp.Radar)) == 0;
        pCmd = barRef.GetCommandFromPos(CommandID.GalleryStacked - CommandID.LegendBox);
        pCmd.Enabled = flag7;
        pCmd.Checked = chart.View3D;
        flag7 = flag7 && chart.View3D;
        pCmd = barRef.GetCommandFromPos(CommandID.RightDepth - CommandID.LegendBox);
        pCmd.Enabled = flag7;
        pCmd = barRef.GetCommandFromPos(CommandID.BottomDepth - CommandID.LegendBox);
        pCmd.Enabled = flag7;
      }
      barRef.OnCommandChange(null, -1, -1, -1, -1);
    }
    
    /// <summary>
    /// True for NoZero galleries or the Scatter type; UpdateCommandStates then reads labels from
    /// chart.adb instead of chart.adu.
    /// </summary>
    internal bool IsImportableState() 
    {
      return ((chart.ade.m_dwTypeProp & GalleryProp.NoZero) != 0 || chart.ade.IsType
        (ChartType.Scatter));
    }
    
    /// <summary>
    /// FilterIndex is 1-based, so the filter text must list Auto, Text and XML in that order; e.g.
    /// the second entry imports as Text.
    /// </summary>
    internal void ImportFile() 
    {
      OpenFileDialog dialog = new System.Windows.Forms.OpenFileDialog();
      dialog.Filter = chart.F9("ImportFilter");
      if (dialog.ShowDialog() == DialogResult.OK) {
        FileFormat[] formats = new FileFormat[3] { FileFormat.Auto, FileFormat.Text, 
          FileFormat.XML };
        Stream stream = dialog.OpenFile();
        chart.Import(formats[dialog.FilterIndex - 1], stream);
        stream.Close();
      }
    }
    
    /// <summary>
    /// Uses the same scheme with five entries: the fourth exports a bitmap and the fifth a
    /// metafile.
    /// </summary>
    internal void ExportFile() 
    {
      SaveFileDialog dialog = new SaveFileDialog();
      dialog.Filter = chart.F9("ExportFilter");
      if (dialog.ShowDialog() == DialogResult.OK) {
        FileFormat[] formats = new FileFormat[5] { FileFormat.Auto, FileFormat.Text, 
          FileFormat.XML, FileFormat.Bitmap, FileFormat.Metafile };
        Stream stream = dialog.OpenFile();
        chart.Export(formats[dialog.FilterIndex - 1], stream);
        stream.Close();
      }
    }
    
    /// <summary>
    /// UI objects pass their own hit type and themselves as the extra object; anything else routes
    /// with hit type 0 and null.
    /// </summary>
    internal bool HandleCommand(CommandsEventArgs e) 
    {
      if (e.objExtra is IUIObject) {
        return RouteCommand(e, ((IUIObject) e.objExtra).HitType, e.objExtra);
      }
      else {
        return RouteCommand(e, 0, null);
      }
    }
    
    /// <summary>
    /// Notifications return true at once. IDs below LegendBox go to OnUserCommand and return false.
    /// IDs from LegendBox to UserLast go to OnInternalCommand, returning false if handled and true
    /// for the listed popup and box IDs. Every other internal ID, and any ID above UserLast, ends
    /// in MarkChanged and returns true.
    /// </summary>
    internal bool RouteCommand(CommandsEventArgs e, HitType hitType, object extra) 
    {
      if (e.nNotify != 0) {
        return true;
      }
      if (e.nID <= (int) CommandID.UserLast) {
        int id = e.nID;
        Command cmd;
        // Non-Sub commands take a positive nID2 as an item offset, e.g. nID 40 and nID2 3 give 43;
        // Sub-style commands keep their own ID.
        if (e.nID2 > 0) {
          cmd = chart.aeb[id];
          if ((cmd.Style & CommandStyle.Sub) == 0) {
            id += e.nID2;
          }
        }
        CommandUIEventArgs args = new CommandUIEventArgs(id, hitType, extra);
        if (e.nID >= (int) CommandID.LegendBox) {
          chart.OnInternalCommand(args);
          if (args.HandledFlag) {
            return false;
          }
          if ((e.nID == (int) CommandID.LegendPopup) || (e.nID == (int) CommandID.TitleBox) 
            || (e.nID == (int) CommandID.Title) || (e.nID == (int) CommandID.AxisX) || (e.nID 
            == (int) CommandID.SeriesBox) || (e.nID == (int) CommandID.LegendTitlePopup) || 
            (e.nID == (int) CommandID.AxisY) || (e.nID == (int) CommandID.Grid) || (e.nID == (
            int) CommandID.LabelsPopup)) {
            return true;
          }
        }
        else {
          chart.OnUserCommand(args);
          return false;
        }
      }
      MarkChanged();
      return true;
    }
    
    internal void ShowNoPermission(Exception e) 
    {
      MessageBox.Show(chart.aek, chart.F9("NoPermission"), null, MessageBoxButtons.OK, MessageBoxIcon
        .Error);
    }
    
    internal void DrawColorItem(DrawItemCmdEventArgs e, CommandID id) 
    {
      Rectangle bounds = e.Bounds;
      int subIndex = e.SubIndex;
      // A negative sub-index reads color entry 0.
      Color fillColor = chart.acd.Colors[subIndex < 0 ? 0: subIndex];
      IUIObject uiObject = chart.aek.afu == null ? chart.aek: chart.aek.afu;
      // All items but BackgroundFill draw a square as tall as the item. Inflate then leaves a
      // 3-pixel margin, e.g. a 20-pixel item gets a 14×14 swatch.
      if (id != CommandID.BackgroundFill) {
        bounds.Width = bounds.Height;
      }
      bounds.Inflate(-3, -3);
      // In a combo's edit part, Plot and LegendText show the UI object's Swatch3 and Swatch4, and
      // other items without a sub-index treat e.Param as ARGB.
      if ((e.State & DrawItemState.ComboBoxEdit) != 0) {
        // check if it's the same as a swatch
        if (id == CommandID.Plot) {
          fillColor = (Color) uiObject.GetValue(UIValue.Swatch3);
        }
        else if (id == CommandID.LegendText) {
          fillColor = (Color) uiObject.GetValue(UIValue.Swatch4);
        }
        else if (subIndex < 0) {
          fillColor = Color.FromArgb(e.Param);
        }
      }
      Brush brush = new SolidBrush(fillColor);
      e.Graphics.FillRectangle(brush, bounds);
      e.Graphics.DrawRectangle(SystemPens.ControlDark, bounds);
      // Only the brush made here is disposed, because the system pen is shared.
      brush.Dispose();
    }
    
    internal void DrawPaletteItem(DrawItemCmdEventArgs e, CommandID id) 
    {
      if ((e.State & DrawItemState.ComboBoxEdit) != 0) {
        return;
      }
      // List rows show the swatches of the palette named at SubIndex, highlighted when selected.
      DrawingUtils.DrawColorSwatches(e.Graphics, e.Bounds, ((IContainerX) chart).PaletteNames[e.SubIndex],
        (e.State & DrawItemState.Selected) != 0);
    }
    
    internal void OnDrawItem(Object sender, DrawItemCmdEventArgs e) 
    {
      CommandID nIndex = (CommandID) e.Index;
      switch (nIndex) {
        case CommandID.BackgroundFill :
        case CommandID.Plot :
        case CommandID.LegendText :
        case CommandID.SeriesColor :
          DrawColorItem(e, nIndex);
          break;
        case CommandID.PaletteName :
          DrawPaletteItem(e, nIndex);
          break;
      }
    }
    
    internal void OnMeasureItem(Object sender, MeasureItemCmdEventArgs e) 
    {
      CommandID nIndex = (CommandID) e.Index;
      switch (nIndex) {
        case CommandID.PaletteName :
          e.ItemWidth = 90;
          e.ItemHeight = 20;
          return;
      }
    }
    
    /// <summary>
    /// The SetProp paint flag makes this run once: the first change raises the event and may take a
    /// snapshot, and later calls do nothing until RestoreFromStream clears the flag.
    /// </summary>
    internal void MarkChanged() 
    {
      if ((chart.acj & ChartPaintFlags.SetProp) == 0) {
        chart.acj |= ChartPaintFlags.SetProp;
        NotifyChanged(true);
      }
    }
    
    internal void NotifyChanged(bool raiseEvent) 
    {
      if (raiseEvent) {
        chart.OnChangedByUser(new ChangedByUserEventArgs());
      }
      if ((chart.acl & PersonalizedFlags.Modified) != 0 && templateStream == null) {
        templateStream = new MemoryStream();
        chart.Export(FileFormat.BinaryTemplate, templateStream);
        // "refreshes" the items added to Customize (and Reset) menu
        chart.OnSetProp(SetPropFlag.General);
      }
    }
    
    // return the persistence fn
    internal static String GetPersonalizedFileName(Chart target) 
    {
      // Without a PersonalizedName, Name (or "Chart1" if empty) is prefixed by the parent's name,
      // e.g. Form1.chart1.chf. A leading slash is dropped and other slashes become dots, so
      // "/Sales/Q1" gives Sales.Q1.chf.
      String s = target.PersonalizedName;
      if (s == null) {
        String s2 = null;
        s = target.Name;
        if (s == null || s.Length == 0) {
          s = "Chart1";
        }
        if (target.Parent != null) {
          s2 = target.Parent.Name; // since CF isn't named (usually), use parent name
        }
        if (s2 != null) {
          s = s2 + "." + s;
        }
      }
      if (s[0] == '/') { // strip root (see also Axis.Name)
        s = s.Substring(1);
      }
      s = s.Replace("/", "."); // make a valid file name
      return s + ".chf";
    }
    
    internal static void SavePersonalized(Chart target, bool reset) 
    {
      // The store is per user and per domain. The old file is deleted first because CreateNew
      // fails on an existing file. Failed deletes and exports are ignored, so the caller gets no
      // sign of a failure.
      IsolatedStorageFile store = IsolatedStorageFile.GetUserStoreForDomain();
      String s = GetPersonalizedFileName(target);
      try {
        store.DeleteFile(s);
      }
      catch (IsolatedStorageException) {
        // swallow the exception
      }
      try {
        IsolatedStorageFileStream stream = new IsolatedStorageFileStream(s, FileMode.CreateNew, store
          );
        target.Export(FileFormat.BinaryTemplate, stream);
        stream.Close();
      }
      catch (IsolatedStorageException) {
      }
      store.Close();
    }
    
    /// <summary>
    /// Returns false if the file is missing or the store fails, and true after a successful import.
    /// </summary>
    internal static bool LoadPersonalized(Chart target, bool reset, bool shallow) 
    {
      bool flag = true;
      IsolatedStorageFile store = IsolatedStorageFile.GetUserStoreForDomain();
      try {
        IsolatedStorageFileStream stream = new IsolatedStorageFileStream(GetPersonalizedFileName(target), FileMode.Open
          , store);
        // With reset, the command bar is made to exist and OnSetProp(General) runs before
        // importing; shallow skips the MarkChanged step.
        if (reset) {
          ChartBarHelper.GetOrCreateCommandBar(target, false);
          if (!shallow) {
            // must execute command's on change, to enable styles; such as System3D
            target.ael.MarkChanged();
          }
          target.OnSetProp(SetPropFlag.General);
        }
        // Import would overwrite chart.acl, so the personalized flags are kept across it.
        PersonalizedFlags persFlags = target.acl;
        target.Import(FileFormat.BinaryTemplate, stream);
        target.acl = persFlags;
        stream.Close();
      }
      catch (IsolatedStorageException) {
        flag = false;
      }
      catch (FileNotFoundException) {
        flag = false;
      }
      store.Close();
      return flag;
    }
    
    /// <summary>
    /// Imports the snapshot from its start and clears SetProp so the next MarkChanged raises the
    /// event again. Closing and nulling the stream lets NotifyChanged take a fresh snapshot.
    /// </summary>
    internal void RestoreFromStream() 
    {
      if (templateStream != null) {
        templateStream.Position = 0;
        chart.Import(FileFormat.Binary, templateStream);
        chart.acj &= ~ChartPaintFlags.SetProp;
        templateStream.Close();
        templateStream = null;
      }
    }
  }
}
