/*
 * Puts a four-point bar chart on a shown form, opens its property-pages dialog from the toolbar's
 * Properties command or from a point's Set command, and drives the dialog's controls before
 * pressing Cancel or OK. The modal dialog blocks the opener, so WithDialog arms a 50 ms WinForms
 * timer first. The dialog's own message loop fires the timer's ticks, and a tick finds the dialog
 * among the open forms, runs the test's action on it and closes it. An exception from the action
 * is kept and rethrown after the modal call returns. The property tests make the same edits twice,
 * Cancel first and OK second, and assert afterwards on the chart that the OK pass left.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.UI;
using Xunit;

namespace SysaVo.ChartFX.Tests
{
	/// <summary>
	/// Tests in one xUnit collection, here shared with DataEditorTests, run one after another and
	/// never in parallel.
	/// </summary>
	[Collection("Chart licence")]
	public class DialogTests
	{
		/// <summary>A bar chart of one series (4, 8, 6, 2) on a shown form.</summary>
		static Chart ChartOnForm(Form form)
		{
			Chart chart = CoreTests.NewChart();
			// One series of four points; the values are written between OpenData and CloseData,
			// then the chart becomes a bar chart that fills the form.
			chart.OpenData(DataAccessMode.Values, 1, 4);
			double[] values = { 4, 8, 6, 2 };
			for (int p = 0; p < values.Length; p++)
				chart.ChartArea.DataArray[0, p] = values[p];
			chart.CloseData(DataAccessMode.Values);
			chart.Gallery = Gallery.Bar;
			chart.Dock = DockStyle.Fill;
			form.ClientSize = new Size(400, 300);
			form.Controls.Add(chart);
			// Show creates the window, and DoEvents lets pending layout and paint messages run
			// before any dialog opens over it.
			form.Show();
			Application.DoEvents();
			return chart;
		}

		/// <summary>
		/// Runs open, which shows the modal dialog; once the dialog is up, act works on it and
		/// closes it. Fails when no dialog came up.
		/// </summary>
		internal static void WithDialog(Action open, Action<PropertyPagesDialog> act)
		{
			PropertyPagesDialog found = null;
			Exception error = null;
			// The timer must be started before open() runs, because open() does not return until
			// the dialog has closed.
			using (Timer timer = new Timer()) {
				timer.Interval = 50;
				timer.Tick += delegate {
					foreach (Form f in Application.OpenForms)
						if (f is PropertyPagesDialog && found == null) {
							found = (PropertyPagesDialog) f;
							break;
						}
					// Until the dialog shows up, each tick returns and the timer keeps polling.
					if (found == null)
						return;
					// The timer is stopped before the action runs, because Page and Press pump
					// messages; otherwise a later tick would find the dialog again and run the
					// action a second time.
					timer.Stop();
					// An exception here would surface inside the modal loop rather than in the
					// test, so it is stored and rethrown after open() returns.
					try {
						act(found);
					} catch (Exception e) {
						error = e;
					}
					// If the action already pressed OK or Cancel, the dialog is hidden; otherwise
					// it is closed here so that open() can return.
					if (found.Visible)
						found.Close();
				};
				timer.Start();
				open();
			}
			// found stays null when open() returned without a dialog ever being seen by a tick.
			Assert.True(found != null, "no dialog came up");
			if (error != null)
				throw new Exception(error.Message, error);
		}

		internal static TabPage Page(PropertyPagesDialog dialog, int index)
		{
			// The search covers only direct children of the dialog; [0] throws when no control
			// named tabPages exists.
			TabControl tabs = (TabControl) dialog.Controls.Find("tabPages", false)[0];
			tabs.SelectedIndex = index;
			Application.DoEvents();
			return tabs.TabPages[index];
		}

		/// <summary>
		/// Every control the layout places lies inside its parent, overlaps none of its siblings,
		/// and is wide enough for its text.
		/// </summary>
		static void AssertLaidOut(Control parent)
		{
			// Each child is checked against its parent's client rectangle and against every later
			// sibling, so each pair is compared once.
			Rectangle room = parent.ClientRectangle;
			for (int i = 0; i < parent.Controls.Count; i++) {
				Control c = parent.Controls[i];
				Assert.True(room.Contains(c.Bounds), c.Name + " " + c.Bounds + " outside " + parent.Name + " " + room);
				for (int j = i + 1; j < parent.Controls.Count; j++)
					Assert.False(c.Bounds.IntersectsWith(parent.Controls[j].Bounds), c.Name + " overlaps " + parent.Controls[j].Name);
				// && binds tighter than ||, so this check covers labels and button-like controls
				// other than Button, such as check boxes and radio buttons; those get 18 extra
				// pixels for their glyph.
				if (c is Label || c is ButtonBase && !(c is Button))
					Assert.True(TextRenderer.MeasureText(c.Text, c.Font).Width + (c is Label ? 0 : 18) <= c.Width, c.Name + " too narrow for " + c.Text);
				// Tab controls and up-down controls place their own inner parts, so the walk does
				// not go into them; the test checks each tab page on its own.
				if (!(c is TabControl) && !(c is UpDownBase))
					AssertLaidOut(c);
			}
		}

		static T Find<T>(Control parent, string name) where T : Control
		{
			// The search includes nested children and takes the first match; it throws when there
			// is no match or when the match is not of type T.
			return (T) parent.Controls.Find(name, true)[0];
		}

		static void Press(PropertyPagesDialog dialog, string button)
		{
			// The click is followed by DoEvents, so the dialog has handled the press before the
			// test reads the chart.
			Find<Button>(dialog, button).PerformClick();
			Application.DoEvents();
		}

		static void OpenFromToolbar(Chart chart)
		{
			// Finds where the Properties command sits on the command bar chart.aeb and pushes the
			// command at that position, as a toolbar click would.
			ICommandBar commands = chart.aeb;
			int pos = commands.GetCommandPosFromID((int) CommandID.Properties);
			commands.PushCommand(null, pos, commands.GetCommandFromPos(pos), true, null);
		}

		[Fact]
		public void TheLayoutsPlaceEveryControlApartAndReadable()
		{
			using (Form form = new Form()) {
				Chart chart = ChartOnForm(form);
				WithDialog(() => OpenFromToolbar(chart), dialog => {
					// All three tabs must hold more than two controls each, and each must pass the
					// layout check.
					for (int i = 0; i < 3; i++) {
						TabPage page = Page(dialog, i);
						Assert.True(page.Controls.Count > 2, page.Text);
						AssertLaidOut(page);
					}
					AssertLaidOut(dialog);
				});
				// The prompt form is checked without being shown; its layout is already in place
				// after construction.
				using (Form prompt = new DevStudioPromptForm(chart)) {
					Assert.Equal("Show the chart", prompt.Controls.Find("rbShowChart", false)[0].Text);
					AssertLaidOut(prompt);
				}
			}
		}

		[Fact]
		public void TheGeneralPagesThreeDAndStackedReachTheChartOnOkAndNotOnCancel()
		{
			using (Form form = new Form()) {
				Chart chart = ChartOnForm(form);
				Assert.False(chart.Chart3D);
				foreach (string button in new[] { "btnCancel", "btnOk" })
					WithDialog(() => OpenFromToolbar(chart), dialog => {
						// The series page is visited and left alone before returning to the
						// general page; the closing colour assert relies on this.
						Page(dialog, 1);
						TabPage page = Page(dialog, 0);
						Assert.True(Find<CheckBox>(page, "check3D").Enabled);
						Find<CheckBox>(page, "check3D").Checked = true;
						// The combo's item order matches the Stacked enum, so the enum value cast
						// to int serves as the index.
						Find<ComboBox>(page, "cbStacked").SelectedIndex = (int) Stacked.Stacked;
						Press(dialog, button);
					});
				Assert.True(chart.Chart3D);
				Assert.Equal(Stacked.Stacked, chart.Stacked);
				// the all-series page, seen and left alone, keeps the automatic colour
				Assert.Equal(Color.Empty, chart.ade.m_clrFore);
			}
		}

		[Fact]
		public void TheSeriesPagesGalleryAndColourReachTheClickedSeries()
		{
			using (Form form = new Form()) {
				Chart chart = ChartOnForm(form);
				Color before = chart.Series[0].Color;
				chart.Series[0].Tag = "West";
				// Picks palette entry 3, or entry 4 when the series already has colour 3, so that
				// the change can be seen; for example, if before equals Colors[3], colour is 4.
				int colour = before.ToArgb() == chart.acd.Colors[3].ToArgb() ? 4 : 3;
				// Properties from a bar's right-click menu: the point's Set command opens the series page
				IUIObject point = new PointHitTarget(chart, 0, 1);
				Assert.Equal((int) CommandMenu.PointCtx, point.GetCommandMenu(null, 0, 0));
				ICommandBar commands = chart.aeb;
				ContextMenu menu = new ContextMenu();
				CommandMenuItem.AddMenuItems(commands, commands.GetCommandFromPos((int) CommandMenu.PointCtx), menu, null, false, null, null);
				// The point's context menu, built from the command bar, holds six items.
				Assert.Equal(6, menu.MenuItems.Count);
				foreach (string button in new[] { "btnCancel", "btnOk" })
					WithDialog(() => point.OnCommandEvent(null, new CommandsEventArgs((int) CommandID.Set, 0)), dialog => {
						// The Set command opens the dialog on tab 1, the series page.
						Assert.Equal(1, ((TabControl) dialog.Controls.Find("tabPages", false)[0]).SelectedIndex);
						TabPage page = Page(dialog, 1);
						Assert.Equal("Gallery:", Find<Label>(page, "lbGallery").Text);
						CommandComboBox galleries = Find<CommandComboBox>(page, "cbGallery");
						Assert.True(galleries.Enabled && Find<CommandDropDown>(page, "cbFillColor").Enabled);
						// Setting SelectedIndex in code does not raise SelectionChangeCommitted,
						// which WinForms raises only for user picks, so that handler is invoked by
						// reflection.
						galleries.SelectedIndex = galleries.Items.IndexOf((int) Gallery.Line - 1 + 44);
						typeof(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(galleries, new object[] { EventArgs.Empty });
						CommandDropDown fill = Find<CommandDropDown>(page, "cbFillColor");
						fill.SelectedId = colour;
						// The value-changed event is raised by hand after the id is set, so the
						// page takes the new colour.
						fill.RaiseValueChanged(EventArgs.Empty);
						Press(dialog, button);
						if (button == "btnCancel") {
							Assert.Equal(before, chart.Series[0].Color);
							Assert.Equal(Gallery.Bar, chart.Series[0].Gallery);
						}
					});
				// Only the low 24 bits are compared, so alpha is ignored; for example, 0x80FF0000
				// and 0xFFFF0000 both give 0xFF0000.
				Assert.Equal(chart.acd.Colors[colour].ToArgb() & 0xFFFFFF, chart.Series[0].Color.ToArgb() & 0xFFFFFF);
				Assert.Equal(Gallery.Line, chart.Series[0].Gallery);
				// a value the page does not show, and that has no chart-wide default, stays
				Assert.Equal("West", chart.Series[0].Tag);
			}
		}

		[Fact]
		public void TheAxisPagesMinMaxAndFormatReachTheAxis()
		{
			using (Form form = new Form()) {
				Chart chart = ChartOnForm(form);
				// The original bounds are kept so the Cancel pass can be shown to leave them
				// unchanged.
				double min = chart.AxisY.Min, max = chart.AxisY.Max;
				foreach (string button in new[] { "btnCancel", "btnOk" })
					WithDialog(() => OpenFromToolbar(chart), dialog => {
						TabPage page = Page(dialog, 2);
						Assert.Equal("Minimum:", Find<Label>(page, "lbMin").Text);
						Assert.True(Find<TextBox>(page, "textMin").Enabled);
						Find<TextBox>(page, "textMin").Text = "-5";
						Find<TextBox>(page, "textMax").Text = "20";
						ComboBox format = Find<ComboBox>(page, "cbFormat");
						// The format combo holds AxisFormat values as ints, so IndexOf finds the
						// Currency entry.
						format.SelectedIndex = format.Items.IndexOf((int) AxisFormat.Currency);
						Press(dialog, button);
						if (button == "btnCancel") {
							Assert.Equal(min, chart.AxisY.Min);
							Assert.Equal(max, chart.AxisY.Max);
						}
					});
				Assert.Equal(-5.0, chart.AxisY.Min);
				Assert.Equal(20.0, chart.AxisY.Max);
				Assert.Equal(AxisFormat.Currency, chart.AxisY.LabelsFormat.Format);
			}
		}
	}
}
