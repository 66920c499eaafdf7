using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.UI;

namespace SysaVo.ChartFX
{
	internal partial class ChartCommandHandler
	{
		private const int cGalleryCount = 20;
		private const int cStackedCount = 3;
		private const int cAxesStyleCount = 4;
		private const int cSchemeCount = 5;
		private const int cAxisCommandCount = 6;
		private const int cExtensionFirst = 0x7500;
		private const int cExtensionLast = 0x75ff;

		private Printer m_printer;

		/// <summary>
		/// Runs a command of the chart. The command bar's own event comes here unrouted, so it is
		/// routed first; ChartPanel and the legend route before they call. A disabled command does
		/// nothing.
		/// </summary>
		internal void OnCommand(object sender, CommandsEventArgs e)
		{
			Command cmd = chart.aeb == null ? null : chart.aeb[e.nID];
			if (e.nNotify == CommandEventNotify.bNotify) {
				if (e.nID == (int) CommandID.PaletteName && cmd != null)
					FillPaletteList(cmd);
				return;
			}
			if (cmd != null && !cmd.Enabled)
				return;
			if (sender is ICommandBar && !HandleCommand(e))
				return;
			if (e.nNotify != CommandEventNotify.Accept)
				return;
			ExecuteCommand(e, cmd);
		}

		/// <summary>
		/// Called before the properties dialog applies its pages: the user is about to change the
		/// chart, so it is marked changed (and a personalized chart takes its snapshot for Reset)
		/// while it still holds the old settings.
		/// </summary>
		internal void mn()
		{
			MarkChanged();
		}

		private void FillPaletteList(Command cmd)
		{
			string[] names = ((IContainerX) chart).PaletteNames;
			cmd.SubCommandID.Count = 0;
			for (int i = 0; names != null && i < names.Length; i++)
				cmd.SubCommandID.Add(i);
		}

		private void ExecuteCommand(CommandsEventArgs e, Command cmd)
		{
			int id = e.nID;
			if (id >= (int) CommandID.GalleryFirst && id < (int) CommandID.GalleryFirst + cGalleryCount) {
				SetGallery(e, id - (int) CommandID.GalleryFirst + 1);
				return;
			}
			// A gallery added by an extension is known by its command ID (UpdateCommandStates).
			if (id >= cExtensionFirst && id <= cExtensionLast) {
				SetGallery(e, id);
				return;
			}
			if (id >= (int) CommandID.Stacked0 && id < (int) CommandID.Stacked0 + cStackedCount) {
				chart.Stacked = (Stacked) (id - (int) CommandID.Stacked0);
				chart.OnSetProp(SetPropFlag.General);
				return;
			}
			if (id >= (int) CommandID.Appearance2D && id < (int) CommandID.Appearance2D + cAxesStyleCount) {
				chart.AxesStyle = (AxesStyle) (id - (int) CommandID.Appearance2D);
				chart.OnSetProp(SetPropFlag.General);
				return;
			}
			if (id >= (int) CommandID.ColorsScheme2 && id < (int) CommandID.ColorsScheme2 + cSchemeCount) {
				chart.ade.m_nScheme = (Scheme) (id - (int) CommandID.ColorsScheme2);
				chart.OnSetProp(SetPropFlag.General);
				return;
			}
			if (id >= (int) CommandID.AxisXScroll && id < (int) CommandID.AxisXScroll + cAxisCommandCount) {
				ToggleAxis(chart.ada, id - (int) CommandID.AxisXScroll);
				chart.OnSetProp(SetPropFlag.AxisXProps);
				return;
			}
			if (id >= (int) CommandID.AxisYScroll && id < (int) CommandID.AxisYScroll + cAxisCommandCount) {
				ToggleAxis(chart.adb, id - (int) CommandID.AxisYScroll);
				chart.OnSetProp(SetPropFlag.AxisYProps);
				return;
			}
			switch ((CommandID) id) {
			case CommandID.CopyToClipboard:
				CopyToClipboard();
				break;
			case CommandID.ExportFile:
				ExportFile();
				break;
			case CommandID.ImportFile:
				ImportFile();
				break;
			case CommandID.Print:
				GetPrinter().PrintDialog();
				break;
			case CommandID.PrintPreview:
				GetPrinter().PrintPreview();
				break;
			case CommandID.Properties:
				PropertyPagesDialog.Show(chart.aek, chart, e.objExtra,
					chart.F7("UI.PropertyFrame", typeof(BinaryResourceSet)), 0);
				break;
			case CommandID.SetPropsExtra:
				RestoreFromStream();
				chart.OnSetProp(SetPropFlag.General);
				break;
			case CommandID.Palette:
				// zoom mode: the panel tracks a rectangle to zoom into while it is on; switched off,
				// the axes show their whole range again
				chart.abw = !chart.abw;
				if (!chart.abw)
					foreach (Axis axis in chart.adc)
						if (axis != null)
							axis.Zoom(0, 0);
				if (cmd != null)
					cmd.Checked = chart.abw;
				((ICommandBar) chart.aeb).OnCommandChange(null, -1, -1, -1, -1);
				break;
			case CommandID.SeriesTypeMixedProps:
				chart.Chart3D = !chart.Chart3D;
				chart.OnSetProp(SetPropFlag.General);
				break;
			case CommandID.GalleryStacked:
				chart.View3D = !chart.View3D;
				chart.OnSetProp(SetPropFlag.General);
				break;
			case CommandID.RightDepth:
				chart.Cluster = !chart.Cluster;
				chart.OnSetProp(SetPropFlag.General);
				break;
			case CommandID.Smooth:
				chart.SmoothFlags = ((int) chart.ade.m_nSmoothFlags & 3) != 0 ? SmoothFlags.None : SmoothFlags.Smoothing | SmoothFlags.Markers;
				chart.OnSetProp(SetPropFlag.General);
				break;
			case CommandID.AxisYVertical:
				ToggleAxis(chart.ada, 0);
				chart.OnSetProp(SetPropFlag.AxisXProps);
				break;
			case CommandID.SeriesTypeLine:
				ToggleAxis(chart.adb, 0);
				chart.OnSetProp(SetPropFlag.AxisYProps);
				break;
			case CommandID.LegendBoxVisible:
				ToggleBar(chart.aec, ChartType.mToolBar);
				break;
			case CommandID.GridPrincipal:
				ToggleBar(chart.adw, ChartType.mLegendBox);
				break;
			case CommandID.GridWhole:
				ToggleBar(chart.adx, ChartType.mDataLegendBox);
				break;
			case CommandID.LegendTitleBox:
				ToggleBar(chart.aed, ChartType.mAnnEditToolBar);
				break;
			case CommandID.SeriesAttr:
				ToggleBar(chart.ady, ChartType.mUserLegendBox);
				break;
			case CommandID.LabelsBox:
				ToggleBar(chart.adz, ChartType.mDataEditor);
				break;
			case CommandID.Font:
				chart.Font = DrawingUtils.ShowFontDialog(chart.Font);
				chart.OnSetProp(SetPropFlag.General);
				break;
			case CommandID.BackgroundFill:
				chart.aca = chart.acd.Colors[e.nID2];
				chart.OnSetProp(SetPropFlag.General);
				break;
			case CommandID.Plot:
				chart.acb = Color.FromArgb(chart.InsideColor.A, chart.acd.Colors[e.nID2]);
				chart.OnSetProp(SetPropFlag.General);
				break;
			case CommandID.SeriesColor:
				SetSeriesColor(e);
				break;
			case CommandID.PaletteName:
				chart.Palette = ((IContainerX) chart).PaletteNames[e.nID2];
				chart.OnSetProp(SetPropFlag.General);
				break;
			}
		}

		/// <summary>
		/// Runs before UpdateCommandStates, which checks the chart's gallery, stacking, axes style
		/// and scheme but unchecks no other choice of their lists, and checks no built-in gallery
		/// after Doughnut (it looks those up as extension IDs): so each list shows the one choice
		/// in force.
		/// </summary>
		internal void UpdateChoices(SetPropFlag flags)
		{
			ICommandBar bar = chart.aeb;
			if ((flags & SetPropFlag.Gallery) != 0) {
				foreach (int id in ((Command) bar.GetCommandFromPos(0x1e)).SubCommandID)
					if (id != -1 && bar[id] != null)
						bar[id].Checked = false;
				Gallery gallery = chart.ade.m_nGallery;
				if (gallery >= Gallery.Line && gallery <= Gallery.Bar)
					ChartBarHelper.GetGalleryCommand(bar, gallery).Checked = true;
			}
			Uncheck(bar, CommandID.Stacked0, cStackedCount);
			Uncheck(bar, CommandID.Appearance2D, cAxesStyleCount);
			Uncheck(bar, CommandID.ColorsScheme2, cSchemeCount);
		}

		private static void Uncheck(ICommandBar bar, CommandID first, int count)
		{
			for (int i = 0; i < count; i++)
				bar.GetCommandFromPos(first - CommandID.LegendBox + i).Checked = false;
		}

		/// <summary>
		/// From the menu of a series the gallery of that series changes, else that of all series.
		/// </summary>
		private void SetGallery(CommandsEventArgs e, int gallery)
		{
			chart.EG(GetSeriesIndex(e), gallery);
		}

		private void SetSeriesColor(CommandsEventArgs e)
		{
			int series = GetSeriesIndex(e);
			if (series < 0)
				return;
			SeriesAttributes attributes = chart.Series[series];
			attributes.Color = Color.FromArgb(attributes.Color.A, chart.acd.Colors[e.nID2]);
		}

		private static int GetSeriesIndex(CommandsEventArgs e)
		{
			object value = e.objExtra == null ? null : e.objExtra.GetValue(UIValue.SeriesIndex);
			return value is int ? (int) value : -1;
		}

		/// <summary>
		/// The six commands of an axis, in the order UpdateAxisCommands shows them.
		/// </summary>
		private static void ToggleAxis(Axis axis, int index)
		{
			switch (index) {
			case 0:
				axis.Gridlines = !axis.Gridlines;
				break;
			case 1:
				axis.Interlaced = !axis.Interlaced;
				break;
			case 2:
				axis.Visible = !axis.Visible;
				break;
			case 3:
				axis.Style ^= AxisStyle.HideLabels;
				break;
			case 4:
				axis.labelAngle = (short) (axis.labelAngle != 0 ? 0 : 90);
				break;
			case 5:
				axis.Style ^= AxisStyle.TicksMinor;
				break;
			}
		}

		private void ToggleBar(IBarClient client, ChartType type)
		{
			ChartBarHelper.UpdateBarType(chart, true, !ChartBarHelper.IsBarVisible(client), client, type);
		}

		/// <summary>The chart's own printer, with its page settings.</summary>
		private Printer GetPrinter()
		{
			if (m_printer == null)
				m_printer = chart.Printer;
			return m_printer;
		}

		/// <summary>
		/// Puts the chart on the clipboard as a picture and as the text of its data.
		/// </summary>
		private void CopyToClipboard()
		{
			MemoryStream picture = new MemoryStream();
			chart.Export(FileFormat.Bitmap, picture);
			picture.Position = 0;
			DataObject data = new DataObject();
			data.SetData(DataFormats.Bitmap, true, new Bitmap(picture));
			MemoryStream text = new MemoryStream();
			chart.Export(FileFormat.Text, text);
			text.Position = 0;
			data.SetData(DataFormats.UnicodeText, true, new StreamReader(text).ReadToEnd());
			Clipboard.SetDataObject(data, true);
		}
	}
}
