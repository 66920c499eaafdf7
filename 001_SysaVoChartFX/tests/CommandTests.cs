using System;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Reflection;
using System.Resources;
using System.Runtime.Serialization;
using System.Windows.Forms;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Extensions;
using Xunit;
using ToolBar = SysaVo.ChartFX.Base.ToolBar;

namespace SysaVo.ChartFX.Tests
{
	public class CommandTests
	{
		static CommandBar LoadTable()
		{
			ResourceSet res = new ResourceSet(typeof(ChartCore).Assembly.GetManifestResourceStream("SysaVo.ChartFX.Tools.Commands.resources"));
			CommandBar bar = new CommandBar();
			((ICommandBar) bar).Init(res, 16, 0x7300, 0x75ff, 0x7500);
			return bar;
		}

		// A chart without its constructor: the engine is not needed for the command layer.
		static Chart MakeChart(CommandBar bar)
		{
			Chart chart = (Chart) FormatterServices.GetUninitializedObject(typeof(Chart));
			GC.SuppressFinalize(chart);
			chart.aeb = bar;
			chart.ael = new ChartCommandHandler(chart);
			return chart;
		}

		[Fact]
		public void TheTableHoldsEveryCommandTheCodeNamesWithItsText()
		{
			ICommandBar bar = LoadTable();
			foreach (CommandID id in Enum.GetValues(typeof(CommandID))) {
				if (id == CommandID.UserLast)
					continue;
				Command cmd = bar.GetCommandFromPos(id - CommandID.LegendBox);
				Assert.True(cmd != null && cmd.ID == (int) id && cmd.Text.Length > 0, id.ToString());
			}
			Assert.Equal("Bar", ChartBarHelper.GetGalleryCommand(bar, Gallery.Bar).Text);
			Assert.Equal("Line", ChartBarHelper.GetGalleryCommand(bar, Gallery.Line).Text);
			foreach (int menu in new int[] { 0x1e, 0x25, 42, 102, (int) CommandID.PaletteName - 0x7300, (int) CommandMenu.PointCtx, (int) CommandMenu.Stripe, (int) CommandID.TitleMenu - 0x7300 })
				Assert.NotEqual(0, bar.GetCommandFromPos(menu).SubCommandID.Count);
			Assert.Equal(CommandID.View_ShowValuesOnPoints, (CommandID) bar.GetCommandFromPos((int) CommandMenuPos.View_ShowValuesOnPoints).ID);
		}

		[Fact]
		public void TheListsOfTheDialogCombosEndWhereTheNextListBegins()
		{
			CommandBar bar = LoadTable();
			CommandComboBox galleries = new CommandComboBox(bar);
			galleries.FillItems(30, 44, -1);
			Assert.Equal(19, galleries.Items.Count);
			CommandComboBox stacked = new CommandComboBox(bar);
			stacked.FillItems(-1, 64, -1);
			Assert.Equal(3, stacked.Items.Count);
		}

		[Fact]
		public void AToolbarCommandReachesTheHandlerAndChangesTheChart()
		{
			CommandBar bar = LoadTable();
			Chart chart = MakeChart(bar);
			int reported = 0;
			chart.InternalCommand += delegate(object sender, CommandUIEventArgs e) { reported = e.ID; };
			ICommandBar commands = bar;
			int pos = commands.GetCommandPosFromID((int) CommandID.Palette);
			commands.PushCommand(null, pos, commands.GetCommandFromPos(pos), true, null);
			Assert.Equal((int) CommandID.Palette, reported);
			Assert.True(chart.abw);
			Assert.True(commands.GetCommandFromPos(pos).Checked);
			Assert.NotEqual((ChartPaintFlags) 0, chart.acj & ChartPaintFlags.SetProp);
		}

		[Fact]
		public void ACommandTheApplicationHandlesOrThatIsDisabledDoesNothing()
		{
			CommandBar bar = LoadTable();
			Chart chart = MakeChart(bar);
			ICommandBar commands = bar;
			int pos = commands.GetCommandPosFromID((int) CommandID.Palette);
			Command zoom = commands.GetCommandFromPos(pos);
			CommandUIEventHandler handled = delegate(object sender, CommandUIEventArgs e) { e.Handled = true; };
			chart.InternalCommand += handled;
			commands.PushCommand(null, pos, zoom, true, null);
			Assert.False(chart.abw);
			chart.InternalCommand -= handled;

			bool reported = false;
			chart.InternalCommand += delegate(object sender, CommandUIEventArgs e) { reported = true; };
			zoom.Enabled = false;
			commands.PushCommand(null, pos, zoom, true, null);
			chart.ael.OnCommand(null, new CommandsEventArgs((int) CommandID.Palette, 0));
			Assert.False(chart.abw);
			Assert.False(reported);
		}

		[Fact]
		public void AColourListItemIsDrawnByTheOwnerAndReportsItsPaletteIndex()
		{
			CommandBar bar = LoadTable();
			ICommandBar commands = bar;
			Command colors = commands[(int) CommandID.SeriesColor];
			CommandsEventArgs pushed = null;
			bar.CommandEvent += delegate(object sender, CommandsEventArgs e) { pushed = e; };
			commands.PushCommand(null, -5, colors, true, null);
			Assert.Equal((int) CommandID.SeriesColor, pushed.nID);
			Assert.Equal(5, pushed.nID2);

			DrawItemCmdEventArgs drawn = null;
			bar.DrawItem += delegate(object sender, DrawItemCmdEventArgs e) { drawn = e; };
			using (Bitmap bmp = new Bitmap(20, 20))
			using (Graphics g = Graphics.FromImage(bmp)) {
				DrawItemCmdEventArgs args = new DrawItemCmdEventArgs(g, null, new Rectangle(0, 0, 20, 20), 5, DrawItemState.None, 5, 0);
				bar.Painter.OnDrawItem(bar, args, CommandPaintFlags.bVisible | CommandPaintFlags.bChecked, colors, 5);
			}
			Assert.Equal(CommandID.SeriesColor, drawn.Index);
			Assert.Equal(5, drawn.SubIndex);
		}

		[Fact]
		public void RemoveAtTakesButtonsOffTheToolbar()
		{
			CommandBar bar = LoadTable();
			Chart chart = MakeChart(bar);
			ToolBar toolBar = new ToolBar();
			typeof(ChartBarHelper).GetMethod("InitToolBar", BindingFlags.Static | BindingFlags.NonPublic)
				.Invoke(null, new object[] { chart, toolBar, ChartType.mToolBar });
			Assert.Equal(21, toolBar.Count);
			toolBar.RemoveAt(5, 11);
			Assert.Equal(10, toolBar.Count);
			Assert.Equal((int) CommandID.GalleryList, toolBar[4]);
			Assert.Equal((int) CommandID.Palette, toolBar[5]);
			Assert.Equal((int) CommandID.Print, toolBar[9]);
		}

		[Fact]
		public void MonoMeasuresAMenuItemThroughTheCommandPainter()
		{
			ICommandBar commands = LoadTable();
			ContextMenu menu = new ContextMenu();
			CommandMenuItem.AddMenuItems(commands, commands.GetCommandFromPos(0x1e), menu, null, false, null, null);
			// Mono's menu asks an owner-drawn item for its size only when it has a MeasureItem handler.
			Assert.True((bool) typeof(MenuItem).GetProperty("MeasureEventDefined", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(menu.MenuItems[0]));
		}

		[Fact]
		public void AButtonWithoutAPictureIsAsWideAsItsText()
		{
			CommandBar bar = LoadTable();
			ToolBar toolBar = new ToolBar();
			toolBar.Commands = bar;
			((IToolBar) toolBar).Init(new int[] { (int) CommandID.Print });
			BarBestSize size = new BarBestSize();
			toolBar.BarEvent(BarEvent.BestSize, size);
			Assert.True(size.size.Width > TextRenderer.MeasureText("Print", Control.DefaultFont).Width);
		}

		class MouseExtension : IExtensionX, IMouseX
		{
			internal int Downs;
			public void Attach(IContainerX chart) { }
			public void InitializeCommands(object commands) { }
			public bool OnMouseDown(MouseEventArgs e) { Downs++; return true; }
			public bool OnMouseUp(MouseEventArgs e) { return false; }
			public bool OnMouseMove(MouseEventArgs e) { return false; }
		}

		[Fact]
		public void AMouseExtensionGetsTheMouseThroughItsChannel()
		{
			// a caller's extension implements what the manager accepts
			Assert.True(typeof(IExtensionX).IsPublic);
			ExtensionManager manager = new ExtensionManager();
			MouseExtension extension = new MouseExtension();
			manager.Add(extension);
			Assert.Equal(1, manager.Count);
			MouseEventArgs e = new MouseEventArgs(MouseButtons.Left, 1, 3, 4, 0);
			Assert.True(manager.InvokeExtensionMethod(TickKind.MouseX, IMouseXMethod.OnMouseDown, e));
			Assert.False(manager.InvokeExtensionMethod(TickKind.MouseX, IMouseXMethod.OnMouseUp, e));
			Assert.Equal(1, extension.Downs);
		}
	}

	[Collection("Chart licence")]
	public class ChartCommandTests
	{
		[Fact]
		public void TheCommandsOfAChartStayEnabledAndShowItsState()
		{
			using (Chart chart = CoreTests.NewChart()) {
				chart.ToolBar = true;
				ICommandBar commands = chart.aeb;
				((IUIObject) new PointHitTarget(chart, 0, 1)).GetCommandMenu(null, 0, 0);
				Assert.True(commands.GetCommandFromPos(0x1e).Enabled);
				chart.Chart3D = true;
				Assert.True(commands[(int) CommandID.SeriesTypeMixedProps].Enabled);
				Assert.True(commands[(int) CommandID.SeriesTypeMixedProps].Checked);
				Assert.True(commands[(int) CommandID.GalleryStacked].Enabled);
			}
		}

		[Fact]
		public void ARightClickOnAnAxisShowsTheMenuOfThatAxis()
		{
			using (Chart chart = CoreTests.NewChart()) {
				ICommandBar commands = chart.Commands;
				foreach (Axis axis in new[] { chart.AxisX, chart.AxisY }) {
					int menu = ((IUIObject) axis).GetCommandMenu(null, 0, 0);
					Assert.NotEqual(-1, menu);
					// its first item, Gridlines, handed on as the panel does: to the axis, then the chart
					bool gridlines = axis.Gridlines;
					((IUIObject) chart.aek).OnCommandEvent(null, new CommandsEventArgs(axis, commands[menu].SubCommandID[0], 0, 0, 0));
					Assert.NotEqual(gridlines, axis.Gridlines);
				}
			}
		}

		[Fact]
		public void TheGalleryMenuChecksTheOneGalleryInForce()
		{
			using (Chart chart = CoreTests.NewChart()) {
				chart.ToolBar = true;
				ICommandBar commands = chart.aeb;
				chart.Gallery = Gallery.Area;
				chart.Gallery = Gallery.Bar;
				Assert.False(ChartBarHelper.GetGalleryCommand(commands, Gallery.Area).Checked);
				Assert.True(ChartBarHelper.GetGalleryCommand(commands, Gallery.Bar).Checked);
			}
		}

		[Fact]
		public void TheBackgroundAndPlotColoursOfTheMenusArePainted()
		{
			using (Chart chart = CoreTests.NewChart()) {
				chart.ExportSize = new Size(400, 300);
				chart.ael.OnCommand(null, new CommandsEventArgs((int) CommandID.BackgroundFill, 1));
				chart.ael.OnCommand(null, new CommandsEventArgs((int) CommandID.Plot, 2));
				Bitmap bmp = (Bitmap) chart.GetExportedImage(null);
				Rectangle plot = (Rectangle) chart.acx.m_rcChart;
				Assert.Equal(chart.acd.Colors[1].ToArgb(), bmp.GetPixel(plot.Left / 2, plot.Top / 2).ToArgb());
				Assert.Equal(chart.acd.Colors[2].ToArgb(), bmp.GetPixel(plot.Left + 5, plot.Top + 5).ToArgb());
			}
		}

		[Fact]
		public void APrintedChartHasItsLabelsOnThePage()
		{
			string file = Path.Combine(Path.GetTempPath(), "chart-print-test.ps");
			using (Chart chart = CoreTests.NewChart()) {
				chart.OpenData(DataAccessMode.Values, 1, 3);
				for (int p = 0; p < 3; p++)
					chart.ChartArea.DataArray[0, p] = p + 1;
				chart.CloseData(DataAccessMode.Values);
				chart.Printer.Document.PrinterSettings.PrintToFile = true;
				chart.Printer.Document.PrinterSettings.PrintFileName = file;
				chart.Printer.Print();
			}
			// cairo's PostScript places each text with "a b c d x y Tm" in points; the page is A4
			// with margins of half an inch.
			int texts = 0;
			foreach (string line in File.ReadAllLines(file)) {
				string[] w = line.Split(' ');
				if (w.Length != 7 || w[6] != "Tm")
					continue;
				texts++;
				double x = double.Parse(w[4], System.Globalization.CultureInfo.InvariantCulture), y = double.Parse(w[5], System.Globalization.CultureInfo.InvariantCulture);
				Assert.True(x >= 36 && x <= 559 && y >= 36 && y <= 806, line);
			}
			File.Delete(file);
			Assert.True(texts >= 6, texts + " texts");
		}

		/// <summary>
		/// The pages step along the X axis by its minor step, which a paint computes: a chart
		/// never shown was printed scrolled off its points.
		/// </summary>
		[Fact]
		public void AChartNeverShownPrintsItsSeriesOnThePage()
		{
			PreviewPrintController preview = new PreviewPrintController();
			using (Chart chart = CoreTests.NewChart()) {
				chart.OpenData(DataAccessMode.Values, 1, 3);
				for (int p = 0; p < 3; p++)
					chart.ChartArea.DataArray[0, p] = p + 1;
				chart.CloseData(DataAccessMode.Values);
				chart.Gallery = Gallery.Bar;
				chart.Printer.Document.PrintController = preview;
				chart.Printer.Print();
				Bitmap page = (Bitmap) preview.GetPreviewPageInfo()[0].Image;
				Assert.True(JoinTests.SeriesPixels(chart, page, 0, new Rectangle(Point.Empty, page.Size)) > 1000);
			}
		}

		/// <summary>
		/// A PrintDocument of the caller's own, given through Printer.Document, prints the chart
		/// too: its pages came out blank, as the printer's handlers were attached only to a
		/// document of its own.
		/// </summary>
		[Fact]
		public void AChartPrintedThroughTheCallersDocumentHasItsSeriesOnThePage()
		{
			PreviewPrintController preview = new PreviewPrintController();
			using (Chart chart = CoreTests.NewChart()) {
				CoreTests.PutData(chart, new double[][] { new double[] { 1, 2, 3 } });
				chart.Gallery = Gallery.Bar;
				PrintDocument document = new PrintDocument();
				document.PrintController = preview;
				chart.Printer.Document = document;
				chart.Printer.Print();
				Bitmap page = (Bitmap) preview.GetPreviewPageInfo()[0].Image;
				Assert.True(JoinTests.SeriesPixels(chart, page, 0, new Rectangle(Point.Empty, page.Size)) > 1000);
			}
		}

		/// <summary>
		/// Zoomed to three of seven bars (and on the values, as the toolbar's zoom does), each page
		/// shows the bars of a view, the last page the last bars; the chart keeps its views, though
		/// the page steps its values by another step than the screen.
		/// </summary>
		[Fact]
		public void AZoomedChartPrintsAViewAPageAndKeepsItsViews()
		{
			PreviewPrintController preview = new PreviewPrintController();
			using (Form form = new Form()) {
				Chart chart = CoreTests.ChartOnForm(form, 1, 2, 3, 4, 5, 6, 7);
				chart.AxisX.Zoom(0.5, 3.5);
				chart.AxisY.Zoom(2, 5);
				double[] views = Views(chart);
				chart.Printer.Document.PrintController = preview;
				chart.Printer.Print();
				foreach (PreviewPageInfo page in preview.GetPreviewPageInfo())
					Assert.True(JoinTests.SeriesPixels(chart, (Bitmap) page.Image, 0, new Rectangle(Point.Empty, page.Image.Size)) > 1000);
				Assert.Equal(views, Views(chart));
			}
		}

		static double[] Views(Chart chart)
		{
			double[] views = new double[4];
			CoreTests.PaintPanel(chart);
			chart.AxisX.GetScrollView(out views[0], out views[1]);
			chart.AxisY.GetScrollView(out views[2], out views[3]);
			return views;
		}

		[Fact]
		public void AChartWithItsToolbarShownGoesToAChartFileAndBack()
		{
			using (Chart chart = CoreTests.NewChart())
			using (Chart copy = CoreTests.NewChart())
			using (MemoryStream file = new MemoryStream()) {
				chart.Gallery = Gallery.Bar;
				chart.ToolBar = true;
				chart.Export(FileFormat.Binary, file);
				file.Position = 0;
				copy.Import(FileFormat.Binary, file);
				Assert.Equal(Gallery.Bar, copy.Gallery);
			}
		}
	}
}
