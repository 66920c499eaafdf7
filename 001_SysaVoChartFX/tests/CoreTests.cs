using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;
using Xunit;

namespace SysaVo.ChartFX.Tests
{
	[Collection("Chart licence")]
	public class CoreTests
	{
		static readonly FieldInfo CachedLicense = typeof(RegistryLicenseProvider).GetField("CachedLicense", BindingFlags.Static | BindingFlags.NonPublic);

		internal static Chart NewChart()
		{
			CachedLicense.SetValue(null, new ChartLicense(typeof(Chart)));
			try
			{
				Chart chart = new Chart();
				chart.Size = new Size(400, 300);
				return chart;
			}
			finally
			{
				CachedLicense.SetValue(null, null);
			}
		}

		internal static void PutData(Chart chart, double[][] values)
		{
			chart.OpenData(DataAccessMode.Values, values.Length, values[0].Length);
			IDataArray data = chart.ChartArea.DataArray;
			for (int s = 0; s < values.Length; s++)
				for (int p = 0; p < values[s].Length; p++)
					data[s, p] = values[s][p];
			chart.CloseData(DataAccessMode.Values);
		}

		[Fact]
		public void WithoutAKeyTheChartRefusesToBeBuilt()
		{
			Assert.Throws<LicenseException>(() => new Chart());
		}

		[Fact]
		public void DataPutInThroughTheApiComesBack()
		{
			using (Chart chart = NewChart())
			{
				PutData(chart, new[] { new[] { 1.0, 2.0, 3.0 }, new[] { 4.0, 5.0, 6.0 } });
				Assert.Equal(2, chart.NSeries);
				Assert.Equal(3, chart.NValues);
				Assert.Equal(5.0, ((IDataArray) chart.abp.Values)[1, 1]);
				Assert.True(chart.Series.Count >= 2);
			}
		}

		/// <summary>
		/// A bind clears all data first (ClearDataFlag.All), the real-time buffer with it: the rows
		/// stand in their order, each under its own label, not wrapped into the buffer's ring.
		/// </summary>
		[Fact]
		public void RowsBoundIntoARealTimeChartStandInOrderUnderTheirLabels()
		{
			DataTable t = new DataTable();
			t.Columns.Add("Name", typeof(string));
			t.Columns.Add("A", typeof(double));
			for (int i = 0; i < 6; i++)
				t.Rows.Add("P" + i, (double) i);
			using (Chart chart = NewChart())
			{
				chart.RealTimeSettings.BufferSize = 4;
				chart.RealTimeSettings.Style = RealTimeStyle.Scroll;
				chart.DataSource = t;
				IDataArray y = chart.abp.Values;
				Assert.Equal(6, chart.NValues);
				for (int p = 0; p < 6; p++)
				{
					Assert.Equal((double) p, y[0, p]);
					Assert.Equal("P" + p, chart.AxisX.labels[p]);
				}
			}
		}

		[Fact]
		public void DataSourceTableFillsLabelsXValuesAndTwoSeries()
		{
			DataTable t = new DataTable();
			t.Columns.Add("Name", typeof(string));
			t.Columns.Add("When", typeof(DateTime));
			t.Columns.Add("A", typeof(double));
			t.Columns.Add("B", typeof(double));
			DateTime d0 = new DateTime(2024, 5, 1);
			for (int i = 0; i < 4; i++)
				t.Rows.Add("P" + i, d0.AddDays(i), i * 10.0, i + 0.5);
			using (Chart chart = NewChart())
			{
				chart.DataType[0] = DataType.Label;
				chart.DataType[1] = DataType.XValue;
				chart.DataType[2] = DataType.Value;
				chart.DataType[3] = DataType.Value;
				chart.DataSource = t;
				Assert.Equal(2, chart.NSeries);
				Assert.Equal(4, chart.NValues);
				IDataArray y = chart.abp.Values;
				IDataArray x = chart.abp.XValues;
				Assert.Equal(30.0, y[0, 3]);
				Assert.Equal(2.5, y[1, 2]);
				Assert.Equal(d0.AddDays(2).ToOADate(), x[0, 2]);
				Assert.Equal("P1", chart.AxisX.labels[1]);
			}
		}

		[Fact]
		public void ABarChartOfDatesLabelsEachBarWithItsDate()
		{
			DataTable t = new DataTable();
			t.Columns.Add("When", typeof(DateTime));
			t.Columns.Add("A", typeof(double));
			for (int i = 0; i < 4; i++)
				t.Rows.Add(new DateTime(2024, 5, 1).AddDays(i), 4.0 + i);
			using (Chart chart = NewChart())
			{
				chart.Gallery = Gallery.Bar;
				chart.DataSource = t;
				chart.ExportSize = chart.Size;
				chart.GetExportedImage(null);
				Assert.Equal(new[] { 1, 2, 3, 4 }, System.Linq.Enumerable.Select(chart.AxisX.GetStepValues(true), v => DateTime.FromOADate(v).Day));
			}
		}

		/// <summary>
		/// A bar's label is its own X value: five weekly dates from a Monday get a label on each
		/// week's bar, the last week's too, each with the date of its bar.
		/// </summary>
		[Fact]
		public void ABarChartOfWeeklyDatesLabelsEachBarWithItsOwnDate()
		{
			Assert.Equal(new[] { "03/03/2025", "03/10/2025", "03/17/2025", "03/24/2025", "03/31/2025" }, DrawnDateLabels(5, i => new DateTime(2025, 3, 3).AddDays(7 * i)));
		}

		/// <summary>The X axis labels drawn for a 400 x 300 bar chart of n dates.</summary>
		static System.Collections.Generic.List<string> DrawnDateLabels(int n, Func<int, DateTime> date)
		{
			DataTable t = new DataTable();
			t.Columns.Add("When", typeof(DateTime));
			t.Columns.Add("A", typeof(double));
			for (int i = 0; i < n; i++)
				t.Rows.Add(date(i), 4.0 + i);
			using (Chart chart = NewChart())
			{
				chart.Gallery = Gallery.Bar;
				chart.DataSource = t;
				chart.AxisX.LabelsFormat.Culture = System.Globalization.CultureInfo.InvariantCulture;
				chart.AxisX.Notify = true;
				System.Collections.Generic.List<string> drawn = new System.Collections.Generic.List<string>();
				chart.GetAxisLabel += (s, e) => { if (e.Axis == chart.AxisX) drawn.Add(e.Label); };
				chart.ExportSize = chart.Size;
				chart.GetExportedImage(null);
				return drawn;
			}
		}

		/// <summary>
		/// The chart walks its rows by moving a binding manager's Position. A grid on the same form
		/// bound to the same view, on a tab not yet shown, must not follow: Mono's DataGrid throws
		/// "CurrentCell cannot be set at this time." when its manager moves before it has a handle.
		/// </summary>
		[Fact]
		public void DataSourceWalkLeavesTheFormsGridWhereItIs()
		{
			DataTable t = new DataTable();
			t.Columns.Add("When", typeof(DateTime));
			t.Columns.Add("A", typeof(double));
			for (int i = 0; i < 4; i++)
				t.Rows.Add(new DateTime(2024, 5, 1).AddHours(i), i * 10.0);
			using (Form form = new Form())
			using (Chart chart = NewChart())
			{
				DataGrid grid = new DataGrid();
				form.Controls.Add(grid);
				form.Controls.Add(chart);
				grid.DataSource = t.DefaultView;
				chart.DataSource = t.DefaultView;
				Assert.Equal(4, chart.NValues);
				Assert.Equal(0, form.BindingContext[t.DefaultView].Position);
			}
		}

		/// <summary>A table left for a text provider no longer reloads the chart when it changes.</summary>
		[Fact]
		public void ATableLeftForATextProviderNoLongerReloadsTheChart()
		{
			DataTable t = new DataTable();
			t.Columns.Add("A", typeof(double));
			t.Rows.Add(1.0);
			using (Chart chart = NewChart())
			{
				chart.DataSource = t;
				chart.DataSource = new TextProvider(new StringReader("A\n5\n6\n7\n"));
				t.Clear();
				Assert.Equal(3, chart.NValues);
				Assert.Equal(7.0, ((IDataArray) chart.abp.Values)[0, 2]);
			}
		}

		/// <summary>A chart whose binding manager stands on row 2 when it binds charts all rows.</summary>
		[Fact]
		public void ABindFromALaterRowChartsTheRowsBeforeIt()
		{
			DataTable t = new DataTable();
			t.Columns.Add("A", typeof(double));
			for (int i = 0; i < 4; i++)
				t.Rows.Add(i + 1.0);
			using (Chart chart = NewChart())
			{
				chart.BindingContext[t].Position = 2;
				chart.DataSource = t;
				Assert.Equal(1.0, ((IDataArray) chart.abp.Values)[0, 0]);
				Assert.Equal(2, chart.BindingContext[t].Position);
			}
		}

		/// <summary>A later text entry that is no number or date is a missing value, as an empty field is.</summary>
		[Fact]
		public void AnUnparsableTextEntryIsAMissingValue()
		{
			using (Chart chart = NewChart())
			{
				chart.DataSource = new TextProvider(new StringReader("D,A\n1/2/2020,5\nzz,x\n1/4/2020,7\n"));
				Assert.Equal(1e108, ((IDataArray) chart.abp.Values)[0, 1]);
				Assert.Equal(1e108, ((IDataArray) chart.abp.XValues)[0, 1]);
				Assert.Equal(7.0, ((IDataArray) chart.abp.Values)[0, 2]);
			}
		}

		/// <summary>A bound DataView whose RowFilter changes (a Reset) reloads the chart.</summary>
		[Fact]
		public void ANewRowFilterOnABoundViewReloadsTheChart()
		{
			DataTable t = new DataTable();
			t.Columns.Add("A", typeof(double));
			for (int i = 0; i < 3; i++)
				t.Rows.Add(i + 1.0);
			using (Chart chart = NewChart())
			{
				chart.DataSource = t.DefaultView;
				t.DefaultView.RowFilter = "A > 1";
				Assert.Equal(2, chart.NValues);
				Assert.Equal(2.0, ((IDataArray) chart.abp.Values)[0, 0]);
			}
		}

		/// <summary>After a bind that threw, the next Reset still reloads the chart.</summary>
		[Fact]
		public void AFailedBindLeavesLaterResetsReloadingTheChart()
		{
			DataTable t = new DataTable();
			t.Columns.Add("S", typeof(string));
			t.Rows.Add("x");
			using (Chart chart = NewChart())
			{
				chart.DataType[0] = DataType.Value;
				Assert.Throws<FormatException>(() => chart.DataSource = t);
				t.Rows[0][0] = "5";
				t.DefaultView.RowFilter = "S <> ''";
				Assert.Equal(5.0, ((IDataArray) chart.abp.Values)[0, 0]);
			}
		}

		static Chart Roundtrip(Chart chart, FileFormat format)
		{
			MemoryStream ms = new MemoryStream();
			chart.Export(format, ms);
			Chart copy = NewChart();
			copy.Import(format, new MemoryStream(ms.ToArray()));
			return copy;
		}

		[Theory]
		[InlineData(FileFormat.XML)]
		[InlineData(FileFormat.Binary)]
		[InlineData(FileFormat.Auto)]
		public void ExportImportKeepsGalleryTitlesSeriesAndValues(FileFormat format)
		{
			using (Chart chart = NewChart())
			{
				PutData(chart, new[] { new[] { 1.5, 2.5 }, new[] { 3.5, -4.5 } });
				chart.Gallery = Gallery.Line;
				TitleDockable title = new TitleDockable();
				title.Text = "Yield";
				chart.Titles.Add(title);
				chart.Series[1].Legend = "West";
				chart.Series[0].Color = Color.DarkOrange;
				chart.AxisX.Label[1] = "Feb";
				chart.Chart3D = true;
				chart.AngleX = 25;
				using (Chart copy = Roundtrip(chart, format))
				{
					Assert.True(copy.Chart3D);
					Assert.Equal(25, copy.AngleX);
					Assert.Equal(Gallery.Line, copy.Gallery);
					Assert.Equal("Yield", copy.Titles[0].Text);
					Assert.Equal("West", copy.Series[1].Legend);
					Assert.Equal(Color.DarkOrange.ToArgb(), copy.Series[0].Color.ToArgb());
					Assert.Equal("Feb", copy.AxisX.Label[1]);
					Assert.Equal(2, copy.NSeries);
					Assert.Equal(-4.5, ((IDataArray) copy.abp.Values)[1, 1]);
				}
			}
		}

		[Theory]
		[InlineData(FileFormat.XML)]
		[InlineData(FileFormat.Binary)]
		public void ExportImportKeepsConstantLinesStripesAndSections(FileFormat format)
		{
			using (Chart chart = NewChart())
			{
				PutData(chart, new[] { new[] { 10.0, 40.0 } });
				ConstantLine line = new ConstantLine();
				line.Value = 25;
				line.Text = "Target";
				chart.ConstantLines.Add(line);
				Stripe stripe = new Stripe();
				stripe.From = 12;
				stripe.To = 16;
				chart.Stripes.Add(stripe);
				AxisSection section = new AxisSection();
				section.From = 30;
				section.To = 35;
				chart.AxisY.Sections.Add(section);
				using (Chart copy = Roundtrip(chart, format))
				{
					Assert.Equal("Target", copy.ConstantLines[0].Text);
					Assert.Equal(25, copy.ConstantLines[0].Value);
					Assert.Equal(16, copy.Stripes[0].To);
					Assert.Equal(35, copy.AxisY.Sections[0].To);
				}
			}
		}

		/// <summary>An XML file keeps its decimals whichever culture writes it and whichever reads it.</summary>
		[Theory]
		[InlineData("de-DE", "de-DE")]
		[InlineData("de-DE", "en-US")]
		[InlineData("en-US", "de-DE")]
		public void AnXmlFileKeepsItsDecimalsAcrossCultures(string writer, string reader)
		{
			System.Globalization.CultureInfo before = System.Threading.Thread.CurrentThread.CurrentCulture;
			try
			{
				System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo(writer);
				using (Chart chart = NewChart())
				{
					PutData(chart, new[] { new[] { 2.5, 4.0 } });
					ConstantLine line = new ConstantLine();
					line.Value = 4.5;
					chart.ConstantLines.Add(line);
					Stripe stripe = new Stripe();
					stripe.From = 1.5;
					stripe.To = 2.5;
					chart.Stripes.Add(stripe);
					MemoryStream ms = new MemoryStream();
					chart.Export(FileFormat.XML, ms);
					System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo(reader);
					using (Chart copy = NewChart())
					{
						copy.Import(FileFormat.XML, new MemoryStream(ms.ToArray()));
						Assert.Equal(new[] { 4.5, 1.5, 2.5, 2.5 }, new[] { copy.ConstantLines[0].Value, copy.Stripes[0].From, copy.Stripes[0].To, ((IDataArray) copy.abp.Values)[0, 0] });
						// the labels follow the chart's own culture
						copy.Culture = chart.Culture;
						Assert.Equal(Picture(chart), Picture(copy));
					}
				}
			}
			finally
			{
				System.Threading.Thread.CurrentThread.CurrentCulture = before;
			}
		}

		[Theory]
		[InlineData(FileFormat.XML)]
		[InlineData(FileFormat.Binary)]
		[InlineData(FileFormat.Auto)]
		public void ExportImportKeepsPointAttributesConditionsAndPanes(FileFormat format)
		{
			using (Chart chart = NewChart())
			{
				PutData(chart, new[] { new[] { 1.0, 2.0, 3.0 } });
				chart.Point[0, 2].Color = Color.Magenta;
				chart.Panes[0].Proportion = 3;
				using (Chart copy = Roundtrip(chart, format))
				{
					// the third bar is painted in the point's own colour
					copy.ExportSize = new Size(400, 300);
					Bitmap bmp = (Bitmap) copy.GetExportedImage(null);
					Rectangle plot = (Rectangle) copy.acx.m_rcChart;
					Assert.Equal(Color.Magenta.ToArgb(), bmp.GetPixel(plot.Left + plot.Width * 5 / 6, copy.AxisY.ValueToPixel(1.0)).ToArgb());
					Assert.Equal(3, copy.Panes[0].Proportion);
				}
				// conditions set the points themselves, so they go to a file on their own
				chart.ConditionalAttributes.Add(new ConditionalAttributes());
				chart.ConditionalAttributes[0].Condition.To = 1.5;
				using (Chart copy = Roundtrip(chart, format))
					Assert.Equal(1.5, copy.ConditionalAttributes[0].Condition.To);
				// two panes at their defaults, the second with a series on the shown secondary Y axis
				PutData(chart, new[] { new[] { 1.0, 2.0, 3.0 }, new[] { 100.0, 300.0, 200.0 } });
				chart.Panes[0].Proportion = chart.Panes[1].Proportion = 1;
				chart.Series[1].YAxis = YAxis.Secondary;
				chart.AxisY2.Pane = 1;
				chart.AxisY2.Visible = true;
				using (Chart copy = Roundtrip(chart, format))
					Assert.Equal(Picture(chart), Picture(copy));
			}
		}

		/// <summary>
		/// A chart file shows the legend boxes that were shown and hides the others, read into the
		/// same shown chart or into a new one.
		/// </summary>
		[Theory]
		[InlineData(FileFormat.XML)]
		[InlineData(FileFormat.Binary)]
		public void AChartFileBringsBackItsLegendBoxes(FileFormat format)
		{
			using (Form form = new Form())
			{
				Chart chart = ChartOnForm(form);
				chart.LegendBoxVisible = true;
				MemoryStream ms = new MemoryStream();
				chart.Export(format, ms);
				chart.LegendBoxVisible = false;
				chart.SerLegBox = true;
				chart.Import(format, new MemoryStream(ms.ToArray()));
				Assert.Equal(new[] { true, false }, new[] { chart.LegendBoxVisible, chart.SerLegBox });
				using (Chart copy = Roundtrip(chart, format))
					Assert.Equal(new[] { true, false }, new[] { copy.LegendBoxVisible, copy.SerLegBox });
			}
		}

		/// <summary>
		/// A binary chart file without a picture takes the picture of all series away: the chart
		/// hands out no picture, not the one the load disposed.
		/// </summary>
		[Fact]
		public void ABinaryFileWithoutAPictureTakesTheSeriesPictureAway()
		{
			using (Chart plain = NewChart())
			using (Chart chart = NewChart())
			{
				MemoryStream ms = new MemoryStream();
				plain.Export(FileFormat.Binary, ms);
				chart.ade.m_image = new Bitmap(8, 8);
				chart.Import(FileFormat.Binary, new MemoryStream(ms.ToArray()));
				Assert.Null(chart.Series[0].Picture);
			}
		}

		/// <summary>
		/// An axis with a custom format, read from a binary file without one, labels by the file's
		/// Format and Decimals.
		/// </summary>
		[Fact]
		public void ABinaryFileWithoutACustomFormatLabelsByItsDecimals()
		{
			using (Chart plain = NewChart())
			using (Chart chart = NewChart())
			{
				plain.AxisY.LabelsFormat.Culture = System.Globalization.CultureInfo.InvariantCulture;
				plain.AxisY.LabelsFormat.Decimals = 2;
				MemoryStream ms = new MemoryStream();
				plain.Export(FileFormat.Binary, ms);
				chart.AxisY.LabelsFormat.CustomFormat = "0.0 'kW'";
				chart.Import(FileFormat.Binary, new MemoryStream(ms.ToArray()));
				Assert.Equal("1.50", chart.AxisY.LabelsFormat.FormatNumber(1.5));
			}
		}

		/// <summary>
		/// A floating values legend of a chart without points divided by its zero column count when
		/// sized; it is laid out empty and the chart exported.
		/// </summary>
		[Fact]
		public void AFloatingLegendOfAChartWithoutPointsIsLaidOutEmpty()
		{
			using (Chart chart = NewChart())
			{
				chart.OpenData(DataAccessMode.Values, 1, 0);
				chart.CloseData(DataAccessMode.Values);
				chart.LegendBoxVisible = true;
				chart.LegendBoxObj.Docked = Docked.Floating;
				chart.ExportSize = new Size(400, 300);
				Assert.NotNull(chart.GetExportedImage(null));
				Assert.Equal(new[] { 0, 0 }, new[] { chart.LegendBoxObj.RowCount, chart.LegendBoxObj.ColumnCount });
			}
		}

		/// <summary>
		/// An item inserted into a user legend took no label slot and left the later items their old
		/// index, so removing an item removed another and the items showed their neighbours' (key)
		/// labels; an item without a key label is removed too.
		/// </summary>
		[Fact]
		public void UserLegendItemsKeepTheirLabelsWhenItemsAreInsertedAndRemoved()
		{
			using (Chart chart = NewChart())
			{
				UserLegendBox legend = chart.UserLegendBoxObj;
				for (int i = 0; i < 4; i++)
					legend.Item[i].Label = "L" + i;
				legend.Item[1].KeyLabel = "K1";
				legend.Item.RemoveAt(3);
				UserLegendBoxItem added = new UserLegendBoxItem();
				legend.Item.Insert(0, added);
				legend.Item.Remove(legend.Item[1]);
				Assert.Equal(0, legend.Item.IndexOf(added));
				Assert.Equal(new[] { "L1", "K1", "L2", "" }, new[] { legend.Item[1].Label, legend.Item[1].KeyLabel, legend.Item[2].Label, legend.Item[2].KeyLabel });
			}
		}

		/// <summary>The chart's picture at 400 x 300, pixel by pixel.</summary>
		static int[] Picture(Chart chart)
		{
			chart.ExportSize = new Size(400, 300);
			Bitmap bmp = (Bitmap) chart.GetExportedImage(null);
			int[] argb = new int[bmp.Width * bmp.Height];
			for (int i = 0; i < argb.Length; i++)
				argb[i] = bmp.GetPixel(i % bmp.Width, i / bmp.Width).ToArgb();
			return argb;
		}

		/// <summary>
		/// XML leaves out what equals its default: that the X axis lies along the bottom, and the
		/// side of an axis title. The loaded chart keeps them from its own axes.
		/// </summary>
		[Fact]
		public void AnXmlChartKeepsItsAxesAndTheirTitlesOnTheirSides()
		{
			using (Chart chart = NewChart())
			{
				PutData(chart, new[] { new[] { 1.0, 2.0 } });
				chart.AxisY.Title.Text = "kWh";
				using (Chart copy = Roundtrip(chart, FileFormat.XML))
				{
					Assert.False(copy.AxisX.isYAxis);
					Assert.Equal(DockArea.Left, copy.AxisY.Title.dockAreaValue);
				}
			}
		}

		/// <summary>A point saved with a link and the link-data-source flag loads the flag into its link.</summary>
		[Fact]
		public void AnXmlPointWithALinkAndItsDataSourceFlagLoadsAndPaints()
		{
			using (Chart chart = NewChart())
			{
				PutData(chart, new[] { new[] { 1.0, 2.0 } });
				chart.Point[0, 1].Link.Url = "http://a.example/";
				MemoryStream ms = new MemoryStream();
				chart.Export(FileFormat.XML, ms);
				string xml = System.Text.Encoding.UTF8.GetString(ms.ToArray()).Replace("</LINK>", "</LINK><LINKDATASOURCE>True</LINKDATASOURCE>");
				using (Chart copy = NewChart())
				{
					copy.Import(FileFormat.XML, new MemoryStream(System.Text.Encoding.UTF8.GetBytes(xml)));
					Assert.Equal("http://a.example/", copy.Point[0, 1].Link.Url);
					Assert.Equal(Picture(chart), Picture(copy));
				}
			}
		}

		[Fact]
		public void AFileThatIsNoChartIsRefusedByTheXmlImport()
		{
			using (Chart chart = NewChart())
				Assert.Throws<FormatException>(() => chart.Import(FileFormat.XML, new MemoryStream(new byte[] { 1, 2, 3 })));
		}

		[Fact]
		public void BitmapExportHasTheExportSize()
		{
			using (Chart chart = NewChart())
			{
				PutData(chart, new[] { new[] { 1.0, 3.0, 2.0 } });
				chart.ExportSize = new Size(250, 170);
				Image img = chart.Export(FileFormat.Bitmap, new MemoryStream());
				Assert.Equal(new Size(250, 170), img.Size);
			}
		}

		[Fact]
		public void AGalleryChangeReachesTheAttributesAndTheLayout()
		{
			using (Chart chart = NewChart())
			{
				PutData(chart, new[] { new[] { 1.0, 2.0 } });
				chart.acx.m_dwFlags &= ~ScaleFlags.Decimate;
				chart.Gallery = Gallery.Area;
				Assert.Equal(Gallery.Area, chart.ade.m_nGallery);
				Assert.IsType<SysaVo.ChartFX.GalleryObj.Area>(chart.ade.m_pGalleryType);
				Assert.NotEqual((ScaleFlags) 0, chart.acx.m_dwFlags & ScaleFlags.Decimate);
			}
		}

		[Fact]
		public void ABarChartPaintsSeriesColourWhereTheValuesLie()
		{
			using (Chart chart = NewChart())
			{
				PutData(chart, new[] { new[] { 4.0, 8.0, 6.0, 2.0 } });
				chart.Gallery = Gallery.Bar;
				chart.ExportSize = new Size(400, 300);
				Bitmap bmp = (Bitmap) chart.GetExportedImage(null);
				int series = chart.acd.SeriesColor(0).ToArgb() & 0xFFFFFF;
				// four categories share the plot's width; inside the bar of 8 at half its height,
				// beside it the bar of 2 ends below that height
				Rectangle plot = (Rectangle) chart.acx.m_rcChart;
				int y = chart.AxisY.ValueToPixel(4.0);
				Assert.Equal(series, bmp.GetPixel(plot.Left + plot.Width * 3 / 8, y).ToArgb() & 0xFFFFFF);
				Assert.NotEqual(series, bmp.GetPixel(plot.Left + plot.Width * 7 / 8, y).ToArgb() & 0xFFFFFF);
				Assert.Equal(series, bmp.GetPixel(plot.Left + plot.Width * 7 / 8, chart.AxisY.ValueToPixel(1.0)).ToArgb() & 0xFFFFFF);
			}
		}

		[Fact]
		public void ExampleWritesAPictureOfItsData()
		{
			string png = Path.Combine(Path.GetTempPath(), "sysavo-example-" + Guid.NewGuid().ToString("N") + ".png");
			CachedLicense.SetValue(null, new ChartLicense(typeof(Chart)));
			int rc;
			try
			{
				rc = SysaVo.ChartFX.Example.Program.Run(new[] { png, "--gallery", "Bar", "--title", "Yield", "North=2,8,4" });
			}
			finally
			{
				CachedLicense.SetValue(null, null);
			}
			Assert.Equal(0, rc);
			using (Bitmap bmp = new Bitmap(png))
			{
				Assert.Equal(new Size(640, 400), bmp.Size);
				int series = 0;
				ColorPalette palette = new ColorPalette("Default");
				int rgb = palette.SeriesColor(0).ToArgb() & 0xFFFFFF;
				for (int y = 0; y < bmp.Height; y += 2)
					for (int x = 0; x < bmp.Width; x += 2)
						if ((bmp.GetPixel(x, y).ToArgb() & 0xFFFFFF) == rgb)
							series++;
				Assert.True(series > 100, "series pixels: " + series);
			}
			File.Delete(png);
		}
	
		[Fact]
		public void ALineChartDrawsItsLineInTheSeriesColour()
		{
			using (Chart chart = NewChart())
			{
				PutData(chart, new[] { new[] { 2.0, 6.0, 3.0, 7.0 } });
				chart.Gallery = Gallery.Line;
				chart.ExportSize = new Size(400, 300);
				Bitmap bmp = (Bitmap) chart.GetExportedImage(null);
				// the line is drawn in the series colour (smoothed, so its edge pixels come near it)
				Color c = chart.acd.SeriesColor(0);
				Rectangle plot = (Rectangle) chart.acx.m_rcChart;
				int n = 0;
				for (int y = plot.Top; y < plot.Bottom; y++)
					for (int x = plot.Left; x < plot.Right; x++)
					{
						Color p = bmp.GetPixel(x, y);
						if (Math.Abs(p.R - c.R) + Math.Abs(p.G - c.G) + Math.Abs(p.B - c.B) < 100)
							n++;
					}
				// three segments across the plot, at least a pixel wide
				Assert.True(n > plot.Width / 2, "line pixels: " + n);
			}
		}

		[Fact]
		public void ThePageRendererDrawsTheChartIntoAPage()
		{
			using (Chart chart = NewChart())
			{
				PutData(chart, new[] { new[] { 4.0, 8.0, 6.0, 2.0 } });
				chart.Gallery = Gallery.Bar;
				Bitmap page = new Bitmap(600, 450);
				using (Graphics g = Graphics.FromImage(page))
				{
					IGraphicsEx gx = new GraphicsEx(g);
					Rectangle r = new Rectangle(0, 0, 600, 450);
					LayoutFlag from, fixedFlags;
					chart.pGraphStd.ComputePage(gx, ref r, PaintBar.BackColor | PaintBar.Forecolor | PaintBar.Background, out from, out fixedFlags);
					chart.pGraphStd.DrawPageFromRatio(gx, ref r, PaintBar.BackColor | PaintBar.Forecolor | PaintBar.Background, from);
					chart.pGraphStd.ComputeCharts(null, fixedFlags);
				}
				Rectangle plot = (Rectangle) chart.acx.m_rcChart;
				Assert.True(plot.Width > 400, "plot laid out for the page: " + plot);
				int series = chart.acd.SeriesColor(0).ToArgb() & 0xFFFFFF;
				Assert.Equal(series, page.GetPixel(plot.Left + plot.Width * 3 / 8, chart.AxisY.ValueToPixel(4.0)).ToArgb() & 0xFFFFFF);
			}
		}

		/// <summary>A chart of bars (4, 8, 6, 2 unless given) on a shown form, laid out and painted once.</summary>
		internal static Chart ChartOnForm(Form form, params double[] values)
		{
			Chart chart = NewChart();
			PutData(chart, new[] { values.Length != 0 ? values : new[] { 4.0, 8.0, 6.0, 2.0 } });
			chart.Gallery = Gallery.Bar;
			chart.Dock = DockStyle.Fill;
			form.ClientSize = new Size(400, 300);
			form.Controls.Add(chart);
			form.Show();
			Application.DoEvents();
			PaintPanel(chart);
			return chart;
		}

		/// <summary>The paint surface drawn into a bitmap through its own OnPaint.</summary>
		internal static Bitmap PaintPanel(Chart chart)
		{
			ChartPanel panel = chart.aek;
			Bitmap bmp = new Bitmap(panel.Width, panel.Height);
			using (Graphics g = Graphics.FromImage(bmp))
				typeof(Control).GetMethod("OnPaint", BindingFlags.Instance | BindingFlags.NonPublic)
					.Invoke(panel, new object[] { new PaintEventArgs(g, panel.ClientRectangle) });
			return bmp;
		}

		static Point BarCenter(Chart chart, int index, double value)
		{
			Rectangle plot = (Rectangle) chart.acx.m_rcChart;
			return new Point(plot.Left + plot.Width * (2 * index + 1) / 8, chart.AxisY.ValueToPixel(value));
		}

		[Fact]
		public void AChartOnAFormPaintsItsBars()
		{
			using (Form form = new Form())
			{
				Chart chart = ChartOnForm(form);
				Bitmap bmp = PaintPanel(chart);
				int series = chart.acd.SeriesColor(0).ToArgb() & 0xFFFFFF;
				Point p = BarCenter(chart, 1, 4.0);
				Assert.Equal(series, bmp.GetPixel(p.X, p.Y).ToArgb() & 0xFFFFFF);
			}
		}

		[Fact]
		public void AClickOnABarRaisesMouseDownWithThePoint()
		{
			using (Form form = new Form())
			{
				Chart chart = ChartOnForm(form);
				MouseEventArgsX got = null;
				chart.MouseDown += (s, e) => got = e;
				Point p = BarCenter(chart, 2, 3.0);
				typeof(ChartPanel).GetMethod("OnMouseDown", BindingFlags.Instance | BindingFlags.NonPublic, null, new[] { typeof(MouseEventArgs) }, null)
					.Invoke(chart.aek, new object[] { new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0) });
				Assert.NotNull(got);
				Assert.Equal(HitType.DataPoint, got.HitType);
				Assert.Equal(0, got.Series);
				Assert.Equal(2, got.Point);
			}
		}

		[Fact]
		public void AMouseMoveOverNothingReportsNoSeriesAndNoPoint()
		{
			using (Form form = new Form())
			{
				Chart chart = ChartOnForm(form);
				MouseEventArgsX got = null;
				chart.MouseMove += (s, e) => got = e;
				typeof(ChartPanel).GetMethod("OnMouseMove", BindingFlags.Instance | BindingFlags.NonPublic, null, new[] { typeof(MouseEventArgs) }, null)
					.Invoke(chart.aek, new object[] { new MouseEventArgs(MouseButtons.None, 0, 5, 5, 0) });
				Assert.NotNull(got);
				Assert.Equal(HitType.None, got.HitType);
				Assert.Equal(-1, got.Series);
				Assert.Equal(-1, got.Point);
			}
		}

		[Fact]
		public void AMouseOverABarAsksGetTipForThatPoint()
		{
			using (Form form = new Form())
			{
				Chart chart = ChartOnForm(form);
				GetTipEventArgs got = null;
				string asked = null;
				chart.GetTip += (s, e) => { got = e; asked = e.Text; e.Text = "bar " + e.Point; };
				Point p = BarCenter(chart, 1, 2.0);
				string tip = null;
				bool hit = ((IHitTester) chart.aek).HitTest2(p, ref tip);
				Assert.True(hit);
				Assert.NotNull(got);
				Assert.Equal(1, got.Point);
				// the point's own tip (its value) comes with the event
				Assert.Equal("8.00", asked);
				Assert.Equal("bar 1", tip);
			}
		}

		[Fact]
		public void AHighlightedBarIsRepaintedWithTheOthersDimmed()
		{
			using (Form form = new Form())
			{
				Chart chart = ChartOnForm(form);
				bool invalidated = false;
				chart.aek.Invalidated += (s, e) => invalidated = true;
				Point p = BarCenter(chart, 1, 2.0);
				HighlightEventArgs args = new HighlightEventArgs();
				Assert.True(((IHighlightSource) chart.aek).IsHighlight(p, args));
				chart.HighlightSettings.HighlightItem(chart.aek, args);
				Assert.True(invalidated);
				Bitmap bmp = PaintPanel(chart);
				int series = chart.acd.SeriesColor(0).ToArgb() & 0xFFFFFF;
				Assert.Equal(series, bmp.GetPixel(p.X, p.Y).ToArgb() & 0xFFFFFF);
				Point other = BarCenter(chart, 2, 2.0);
				Assert.NotEqual(series, bmp.GetPixel(other.X, other.Y).ToArgb() & 0xFFFFFF);
			}
		}

		/// <summary>A caller's gallery: bars, under a command of their own.</summary>
		sealed class BarsOfMine : IGalleryType
		{
			readonly IGalleryType m_bar = new SysaVo.ChartFX.GalleryObj.Bar();
			public GalleryProp GetProperties(int n) { return m_bar.GetProperties((int) Gallery.Bar); }
			public int GetNumSeries(int n) { return 1; }
			public void Paint(int n, PaintMarkBase pm, out int maxSer, out int creaMarker) { m_bar.Paint((int) Gallery.Bar, pm, out maxSer, out creaMarker); }
			public void Reset() { }
			public object GetAttr(int n, GalleryAttribute attr, int index, PaintMarkBase pm)
			{
				switch (attr)
				{
					case GalleryAttribute.Picture: return new Bitmap(16, 16);
					case GalleryAttribute.Name: return new[] { "Mine" };
					case GalleryAttribute.Count: return 1;
					case GalleryAttribute.PatchCount: return 1;
				}
				return m_bar.GetAttr((int) Gallery.Bar, attr, index, pm);
			}
		}

		/// <summary>The same bars with no picture, so no command is bound to them.</summary>
		sealed class PlainBarsOfMine : IGalleryType
		{
			readonly IGalleryType m_bars = new BarsOfMine();
			public GalleryProp GetProperties(int n) { return m_bars.GetProperties(n); }
			public int GetNumSeries(int n) { return 1; }
			public void Paint(int n, PaintMarkBase pm, out int maxSer, out int creaMarker) { m_bars.Paint(n, pm, out maxSer, out creaMarker); }
			public void Reset() { }
			public object GetAttr(int n, GalleryAttribute attr, int index, PaintMarkBase pm)
			{
				return attr == GalleryAttribute.Picture ? null : m_bars.GetAttr(n, attr, index, pm);
			}
		}

		/// <summary>A gallery without a command, added again beside one with a command, replaces the first.</summary>
		[Fact]
		public void AGalleryWithoutAPictureCanBeAddedAgain()
		{
			using (Chart chart = NewChart())
			{
				chart.Extensions.Add(new BarsOfMine());
				chart.Extensions.Add(new PlainBarsOfMine());
				PlainBarsOfMine again = new PlainBarsOfMine();
				chart.Extensions.Add(again);
				Assert.Equal(2, chart.Extensions.Count);
				Assert.Same(again, chart.Extensions[1]);
			}
		}

		/// <summary>The highlight asks the gallery for its highlight attributes, not for PatchCount.</summary>
		[Fact]
		public void AGalleryExtensionPaintsItsHighlightedBar()
		{
			using (Form form = new Form())
			{
				Chart chart = ChartOnForm(form);
				BarsOfMine mine = new BarsOfMine();
				chart.Extensions.Add(mine);
				int index;
				chart.Gallery = (Gallery) chart.adr.FindGalleryIndex(mine, out index);
				PaintPanel(chart);
				Point p = BarCenter(chart, 1, 2.0);
				HighlightEventArgs args = new HighlightEventArgs();
				Assert.True(((IHighlightSource) chart.aek).IsHighlight(p, args));
				chart.HighlightSettings.HighlightItem(chart.aek, args);
				Bitmap bmp = PaintPanel(chart);
				int series = chart.acd.SeriesColor(0).ToArgb() & 0xFFFFFF;
				Assert.Equal(series, bmp.GetPixel(p.X, p.Y).ToArgb() & 0xFFFFFF);
				Point other = BarCenter(chart, 2, 2.0);
				Assert.NotEqual(series, bmp.GetPixel(other.X, other.Y).ToArgb() & 0xFFFFFF);
			}
		}

		[Fact]
		public void AZoomedAxisShowsItsScrollBarAndAClickOrTheZoomButtonEndsTheZoom()
		{
			using (Form form = new Form())
			{
				Chart chart = ChartOnForm(form);
				Rectangle plot = (Rectangle) chart.acx.m_rcChart;
				// a drag over the two middle bars, then a click on the second bar
				chart.aek.ZoomToTrackRect(plot.Left + plot.Width / 4, plot.Top, plot.Left + plot.Width * 3 / 4, plot.Bottom);
				PaintPanel(chart);
				Assert.NotEqual(0, chart.AxisX.ScrollSize);
				Assert.NotNull(chart.AxisX.scrollBar);
				Point p = BarCenter(chart, 1, 2.0);
				chart.aek.ZoomToTrackRect(p.X, p.Y, p.X, p.Y);
				PaintPanel(chart);
				Assert.Equal(0, chart.AxisX.ScrollSize);
				// zoomed in zoom mode, the zoom button switched off
				chart.ael.OnCommand(null, new CommandsEventArgs((int) CommandID.Palette, 0));
				chart.aek.ZoomToTrackRect(plot.Left + plot.Width / 4, plot.Top, plot.Left + plot.Width * 3 / 4, plot.Bottom);
				PaintPanel(chart);
				Assert.NotEqual(0, chart.AxisX.ScrollSize);
				chart.ael.OnCommand(null, new CommandsEventArgs((int) CommandID.Palette, 0));
				Assert.False(chart.abw);
				Assert.Equal(0, chart.AxisX.ScrollSize);
			}
		}

		/// <summary>
		/// A press on a zoomed axis's scroll bar beside the thumb moves the thumb there and the
		/// view with it, in zoom mode too (where it zoomed out).
		/// </summary>
		[Fact]
		public void APressOnTheScrollBarBesideTheThumbScrollsThere()
		{
			using (Form form = new Form())
			{
				Chart chart = ChartOnForm(form);
				// the toolbar's zoom button on, then one of the four bars in view
				chart.ael.OnCommand(null, new CommandsEventArgs((int) CommandID.Palette, 0));
				chart.AxisX.Zoom(0.5, 1.5);
				PaintPanel(chart);
				PressBesideTheThumb(chart, chart.AxisX.scrollBar.ThumbBounds);
				PaintPanel(chart);
				double min, max;
				chart.AxisX.GetScrollView(out min, out max);
				Assert.Equal(new[] { 3.5, 4.5 }, new[] { min, max });
			}
		}

		/// <summary>A press of the left button on the scroll bar near its right end, and its release.</summary>
		static void PressBesideTheThumb(Chart chart, Rectangle bar)
		{
			MouseEventArgs e = new MouseEventArgs(MouseButtons.Left, 1, bar.Right - 3, bar.Top + bar.Height / 2, 0);
			foreach (string name in new[] { "OnMouseDown", "OnMouseUp" })
				typeof(ChartPanel).GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic, null, new[] { typeof(MouseEventArgs) }, null).Invoke(chart.aek, new object[] { e });
		}

		/// <summary>
		/// An export lays the chart out into its bitmap; the chart on screen, above it its
		/// toolbar, is laid out again, so a press on its scroll bar right after scrolls.
		/// </summary>
		[Fact]
		public void APressOnTheScrollBarRightAfterAnExportScrolls()
		{
			using (Form form = new Form())
			{
				Chart chart = ChartOnForm(form);
				chart.ToolBar = true;
				chart.AxisX.Zoom(0.5, 1.5);
				Application.DoEvents();
				Rectangle bar = chart.AxisX.scrollBar.ThumbBounds;
				chart.Export(FileFormat.Bitmap, new MemoryStream());
				Application.DoEvents();
				PressBesideTheThumb(chart, bar);
				double min, max;
				chart.AxisX.GetScrollView(out min, out max);
				Assert.Equal(new[] { 3.5, 4.5 }, new[] { min, max });
			}
		}

		[Fact]
		public void AZoomRectangleOverTwoBarsShowsBothBars()
		{
			using (Form form = new Form())
			{
				Chart chart = ChartOnForm(form);
				// from the left edge of the second bar to the right edge of the third
				Point a = BarCenter(chart, 1, 8.0), b = BarCenter(chart, 2, 0.0);
				chart.aek.ZoomToTrackRect(a.X - 20, a.Y, b.X + 20, b.Y);
				PaintPanel(chart);
				double min, max;
				chart.AxisX.GetScrollView(out min, out max);
				Assert.Equal(1.5, min, 6);
				Assert.Equal(3.5, max, 6);
			}
		}

		/// <summary>
		/// A date axis stepping a day, over three days of 6-minute values: a zoom within a day
		/// (09:00 to 15:00) shows that day, one over a day's end (03:40 to 18:35 the next) both days.
		/// </summary>
		[Fact]
		public void AZoomRectangleNarrowerThanAStepShowsTheStepsItTouches()
		{
			DataTable t = new DataTable();
			t.Columns.Add("When", typeof(DateTime));
			t.Columns.Add("A", typeof(double));
			DateTime day = new DateTime(2025, 6, 3);
			for (int i = 0; i < 720; i++)
				t.Rows.Add(day.AddMinutes(6 * i), (double) (i % 240));
			using (Chart chart = NewChart())
			{
				chart.Gallery = Gallery.Area;
				chart.AxisX.LabelsFormat.Format = AxisFormat.Date;
				chart.DataType[0] = DataType.X;
				chart.DataSource = t;
				PaintPanel(chart);
				foreach (double[] hours in new[] { new[] { 33.0, 39.0 }, new[] { 27 + 40 / 60.0, 66 + 35 / 60.0 } })
				{
					double min = day.AddHours(hours[0]).ToOADate(), max = day.AddHours(hours[1]).ToOADate();
					chart.AxisX.Zoom(min, max);
					PaintPanel(chart);
					double a, b;
					chart.AxisX.GetScrollView(out a, out b);
					Assert.True(a <= min && b >= max, DateTime.FromOADate(a) + " .. " + DateTime.FromOADate(b));
				}
			}
		}

		/// <summary>
		/// New data for a zoomed X axis whose minor step is half a point counts the hidden steps in
		/// halves, as the scale pass does, and does not divide by the step cut down to 0.
		/// </summary>
		[Fact]
		public void NewDataForAZoomedAxisWithAHalfMinorStepKeepsItsScroll()
		{
			using (Form form = new Form())
			{
				Chart chart = ChartOnForm(form, 4, 8, 6, 2, 5, 7, 3, 1);
				Rectangle plot = (Rectangle) chart.acx.m_rcChart;
				chart.aek.ZoomToTrackRect(plot.Left + plot.Width / 4, plot.Top, plot.Left + plot.Width * 3 / 4, plot.Bottom);
				chart.AxisX.MinorStep = 0.5;
				PaintPanel(chart);
				int steps = chart.AxisX.ScrollSize;
				chart.OpenData(DataAccessMode.Values, 1, 8);
				chart.CloseData(DataAccessMode.Values | DataAccessMode.AdjustAxis);
				Assert.Equal(new[] { 8, 8 }, new[] { steps, chart.AxisX.ScrollSize });
			}
		}

		[Fact]
		public void GetAxisLabelChangesTheLabelsDrawn()
		{
			using (Form form = new Form())
			{
				Chart chart = ChartOnForm(form);
				Rectangle plot = (Rectangle) chart.acx.m_rcChart;
				// below the axis's outside tick marks
				Rectangle below = new Rectangle(plot.Left, plot.Bottom + AxisBase.TickLength + 2, plot.Width, 16);
				int before = DarkPixels(PaintPanel(chart), below);
				int asked = 0;
				// the event sees an axis's labels only when the axis asks for it (Axis.Notify)
				chart.AxisX.Notify = true;
				chart.GetAxisLabel += (s, e) => { if (e.Axis == chart.AxisX) { asked++; e.Label = ""; } };
				int after = DarkPixels(PaintPanel(chart), below);
				Assert.Equal(4, asked);
				Assert.True(before > 20, "labels before: " + before);
				Assert.Equal(0, after);
			}
		}

		static int DarkPixels(Bitmap bmp, Rectangle r)
		{
			int n = 0;
			for (int y = r.Top; y < r.Bottom && y < bmp.Height; y++)
				for (int x = r.Left; x < r.Right && x < bmp.Width; x++)
					if (bmp.GetPixel(x, y).GetBrightness() < 0.5f)
						n++;
			return n;
		}

		/// <summary>A chart file that replaces the data tells a data extension, as a bind or an edit does.</summary>
		[Theory]
		[InlineData(FileFormat.XML)]
		[InlineData(FileFormat.Binary)]
		[InlineData(FileFormat.Auto)]
		public void AChartFileReadInTellsADataExtension(FileFormat format)
		{
			using (Chart chart = NewChart())
			{
				PutData(chart, new[] { new[] { 1.0, 2.0 } });
				MemoryStream ms = new MemoryStream();
				chart.Export(format, ms);
				DataEditorTests.DataWatch watch = new DataEditorTests.DataWatch();
				chart.Extensions.Add(watch);
				chart.Import(format, new MemoryStream(ms.ToArray()));
				Assert.Equal(1, watch.Changes);
			}
		}

		/// <summary>A bind with an initial-value column closes the initial values too, so a data extension hears of them.</summary>
		[Fact]
		public void ABoundInitialValueColumnTellsADataExtension()
		{
			DataTable t = new DataTable();
			t.Columns.Add("Low", typeof(double));
			t.Columns.Add("High", typeof(double));
			t.Rows.Add(1.0, 3.0);
			using (Chart chart = NewChart())
			{
				DataEditorTests.DataWatch watch = new DataEditorTests.DataWatch();
				chart.Extensions.Add(watch);
				chart.DataType[0] = DataType.IniValue;
				chart.DataSource = t;
				Assert.Equal(1.0, ((IDataArray) chart.abp.IniValues)[0, 0]);
				Assert.Equal(DataAccessMode.Values | DataAccessMode.IniValues, watch.Channels);
			}
		}

		/// <summary>
		/// Monthly labels need two bars' room: the data's last month, one bar after the 05/01
		/// label, gets none rather than one drawn over it.
		/// </summary>
		[Fact]
		public void ADateLabelWithoutRoomAtTheDataEndIsLeftOut()
		{
			Assert.Equal(new[] { "01/01/2026", "03/01/2026", "05/01/2026" }, DrawnDateLabels(6, i => new DateTime(2026, 1, 1).AddMonths(i)));
		}

		/// <summary>A new series colour (as from the bar's menu) repaints the legend's swatch.</summary>
		[Fact]
		public void ASeriesColourChangeRepaintsTheLegend()
		{
			using (Form form = new Form())
			{
				Chart chart = ChartOnForm(form);
				chart.SerLegBox = true;
				Application.DoEvents();
				bool invalidated = false;
				((Control) chart.SerLegBoxObj.BarHost.Control).Invalidated += (s, e) => invalidated = true;
				chart.Series[0].Color = Color.Red;
				Assert.True(invalidated);
			}
		}
	}
}
