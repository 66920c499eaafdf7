/*
 * Covers palettes, gallery property flags, series attributes, value accumulation in the marker
 * painter, pie labels and hit testing, the drawing of many galleries, markers, segment clipping
 * and the spline. Some tests build objects on their own: a ChartCore made without its constructor,
 * a MarkerPaint with null graphics, and private members reached by reflection. Others export a 400
 * x 300 chart, or paint a chart docked in a shown form, and read pixels back at positions from
 * ValueToPixel. BitmapGx forwards IGraphicsEx calls to a plain Graphics, so a marker can be drawn
 * onto a bitmap.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Reflection;
using System.Runtime.Serialization;
using System.Windows.Forms;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.GalleryObj;
using Xunit;

namespace SysaVo.ChartFX.Tests
{
	public class PaletteTests
	{
		[Fact]
		public void TheDefaultPaletteLoadsByName()
		{
			ColorPalette palette = new ColorPalette("Default");
			Assert.Equal(Color.FromArgb(31, 119, 180).ToArgb(), palette.SeriesColor(0).ToArgb());
			// Series colours repeat every 16 series.
			Assert.Equal(palette.SeriesColor(1), palette.SeriesColor(17));
			// With Color.Empty passed, the Back element resolves to the palette's own white.
			Assert.Equal(Color.White.ToArgb(), palette.ResolveColor(ElementColor.Back, Color.Empty).ToArgb());
		}

		[Fact]
		public void AnUnknownPaletteFallsBackToTheDefault()
		{
			ColorPalette palette = new ColorPalette("NoSuchPalette");
			// The requested name is not kept; the palette reports the name it fell back to.
			Assert.Equal("Default", palette.PaletteName);
			Assert.Equal(new ColorPalette("Default").SeriesColor(2), palette.SeriesColor(2));
		}
	}

	public class GalleryPropertyTests
	{
		static GalleryProp Props(IGalleryType gallery, Gallery index)
		{
			// The gallery enum goes to GetProperties as its integer value.
			return gallery.GetProperties((int)index);
		}

		[Fact]
		public void TheGalleriesLiteralPropertiesMeanWhatThePainterTests()
		{
			GalleryProp line = Props(new GalleryObj.Line(), Gallery.Line);
			// The mask includes Bar, so this requires the five named flags and no Bar flag, while
			// flags outside the mask are ignored.
			Assert.Equal(GalleryProp.Connected | GalleryProp.Line | GalleryProp.Marker | GalleryProp.XData | GalleryProp.HasAxes,
				line & (GalleryProp.Connected | GalleryProp.Line | GalleryProp.Marker | GalleryProp.XData | GalleryProp.HasAxes | GalleryProp.Bar));

			// A scatter chart is a line chart without the line.
			GalleryProp scatter = Props(new Scatter(), Gallery.Scatter);
			// This compares all flags, unmasked, so Scatter must differ from Line in exactly these
			// two.
			Assert.Equal(line & ~(GalleryProp.Connected | GalleryProp.Line), scatter);

			// Pareto needs the series total for its cumulative line.
			Assert.NotEqual(GalleryProp.None, Props(new Pareto(), Gallery.Pareto) & GalleryProp.ComputePercentage);

			GalleryProp pie = Props(new Pie(), Gallery.Pie);
			// HasAxes is in the mask but not in the expected value, so a pie must not have axes.
			Assert.Equal(GalleryProp.Pie | GalleryProp.MultiInstance | GalleryProp.ComputePercentage | GalleryProp.AbsoluteValues,
				pie & (GalleryProp.Pie | GalleryProp.MultiInstance | GalleryProp.ComputePercentage | GalleryProp.AbsoluteValues | GalleryProp.HasAxes));

			GalleryProp bar = Props(new Bar(), Gallery.Bar);
			// The mask includes Connected, so a bar must not be connected.
			Assert.Equal(GalleryProp.Bar | GalleryProp.SupportStacked | GalleryProp.HasAxes,
				bar & (GalleryProp.Bar | GalleryProp.SupportStacked | GalleryProp.HasAxes | GalleryProp.Connected));
			// A cylinder is a bar that does not stack.
			Assert.Equal(GalleryProp.None, Props(new Bar(), Gallery.Cylinder) & GalleryProp.SupportStacked);
		}
	}

	public class AttributeTests
	{
		[Fact]
		public void ASeriesOverridePaintsOverTheChartAttributes()
		{
			SeriesAttributes series = new SeriesAttributes();
			series.Stacked = true;
			series.MarkerSize = 7;
			series.PointLabels = true;

			AttributesBase attributes = new AttributesBase();
			// DL returns true here, and afterwards the plain attributes hold the three values set
			// on the series.
			Assert.True(series.DL(attributes));
			Assert.Equal(Stacked.Stacked, attributes.m_nStacked);
			Assert.Equal(7, attributes.m_nMarkerSize);
			// The painter tests Label for the flag PointLabels sets.
			Assert.True(attributes.IsType(ChartType.Label));
		}

		[Fact]
		public void EachSeriesAttributeMarksTheFlagThePainterTests()
		{
			// FlagFor maps each attribute code to the MultiFlag bit the painter checks for it.
			Assert.Equal(MultiFlag.Multiple, GlobalAttributes.FlagFor(AttributeCode.eGallery));
			Assert.Equal(MultiFlag.Visible, GlobalAttributes.FlagFor(AttributeCode.eVisible));
			Assert.Equal(MultiFlag.Stacked, GlobalAttributes.FlagFor(AttributeCode.eStacked));
			Assert.Equal(MultiFlag.Marker, GlobalAttributes.FlagFor(AttributeCode.MarkerShape));
			// a series' own colour is no stacking: bars stay side by side
			Assert.Equal(MultiFlag.ForeColorModified, GlobalAttributes.FlagFor(AttributeCode.Color));
			// Codes past the first 27 still have a place in the table.
			GlobalAttributes.FlagFor(AttributeCode.LineEndCap);
		}

		[Fact]
		public void RemovingASeriesRenumbersTheOnesAfterIt()
		{
			SeriesAttributesCollection collection = new SeriesAttributesCollection();
			for (int i = 0; i < 3; i++)
				collection.Add(new SeriesAttributes());

			// Removing the first of three leaves the former indices 1 and 2, which must now read 0
			// and 1.
			collection.RemoveAt(0);

			Assert.Equal(2, collection.Count);
			Assert.Equal(0, collection.GetSeriesOrNull(0).SeriesIndex);
			Assert.Equal(1, collection.GetSeriesOrNull(1).SeriesIndex);
		}

		/// <summary>
		/// A series in a collection of no chart yet threw on reading its legend (ToString too, as a
		/// collection editor lists it); it names itself by the legend it keeps until attached.
		/// </summary>
		[Fact]
		public void ASeriesNotOnAChartYetNamesItselfByItsLegend()
		{
			SeriesAttributesCollection collection = new SeriesAttributesCollection();
			SeriesAttributes series = new SeriesAttributes();
			series.Legend = "North";
			collection.Add(series);
			collection.Add(new SeriesAttributes());

			Assert.Equal("North", series.ToString());
			// The unnamed series at index 1 falls back to a name counted from one.
			Assert.Equal("Series #2", collection.GetSeriesOrNull(1).ToString());
		}
	}

	public class AccumulationTests
	{
		// A chart shell with only its data: the painter's value rules read nothing else.
		static ChartCore ChartWith(int series, int points, params double[] values)
		{
			// GetUninitializedObject gives a ChartCore whose constructor never ran.
			// SuppressFinalize keeps any finalizer from running on it later.
			ChartCore chart = (ChartCore)FormatterServices.GetUninitializedObject(typeof(ChartCore));
			GC.SuppressFinalize(chart);
			SeriesData data = new SeriesData(chart);
			data.SeriesCount = series;
			data.PointCount = data.StoredPoints = points;
			data.Values2 = new DataArray(data, DataAccessMode.AnyPtY, values);
			// The painter reaches the data only through abp, so this is the only field set.
			chart.abp = data;
			return chart;
		}

		static MarkerPaint Painter(ChartCore chart, GalleryProp props, Stacked stacked)
		{
			// Graphics is null because only value computation runs here, nothing is drawn.
			MarkerPaint paint = new MarkerPaint((IGraphicsEx)null);
			paint.chart = chart;
			paint.m_attributesThis = new AttributesBase();
			paint.m_attributesThis.m_nStacked = stacked;
			// SetGalleryProps is private, so it is invoked by reflection with the flags of the
			// chosen gallery.
			typeof(MarkerPaint).GetMethod("SetGalleryProps", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(paint, new object[] { props });
			return paint;
		}

		static double ValueAt(MarkerPaint paint, int series, int point)
		{
			// m_nIndex must be set before ComputeMarkerValue runs, because the computed m_dValue
			// is for that data index.
			paint.m_nIndex = paint.chart.abp.GetDataIndex(series, point);
			typeof(MarkerPaint).GetMethod("ComputeMarkerValue", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(paint, null);
			return paint.m_dValue;
		}

		[Fact]
		public void StackedValuesGrowSeparateStacksForPositiveAndNegative()
		{
			// Three series of one point each: 5, -2, 3.
			ChartCore chart = ChartWith(3, 1, 5, -2, 3);
			MarkerPaint paint = Painter(chart, ((IGalleryType)new Bar()).GetProperties((int)Gallery.Bar), Stacked.Stacked);

			// Series 2's 3 lands on the positive stack of 5, giving 8. Series 1's -2 starts a
			// separate negative stack, so it stays -2.
			Assert.Equal(5, ValueAt(paint, 0, 0));
			Assert.Equal(-2, ValueAt(paint, 1, 0));
			Assert.Equal(8, ValueAt(paint, 2, 0));
		}

		[Fact]
		public void APercentStackEndsAtAHundred()
		{
			ChartCore chart = ChartWith(2, 1, 1, 3);
			MarkerPaint paint = Painter(chart, ((IGalleryType)new Bar()).GetProperties((int)Gallery.Bar), Stacked.Percent);
			// As BeginLoop keeps it for a value axis without a percent format.
			paint.m_dTotalValue = chart.abp.SumSeriesAtValue(0) / 100;

			// The sum is 1 + 3 = 4, so m_dTotalValue is 0.04. Then 1 / 0.04 = 25 and (1 + 3) /
			// 0.04 = 100.
			Assert.Equal(25, ValueAt(paint, 0, 0), 9);
			Assert.Equal(100, ValueAt(paint, 1, 0), 9);
		}

		[Fact]
		public void APieSliceIsItsShareOfTheSeriesTotal()
		{
			// One series of three points: 1, -3, 4. Slices use absolute values.
			ChartCore chart = ChartWith(1, 3, 1, -3, 4);
			MarkerPaint paint = Painter(chart, ((IGalleryType)new Pie()).GetProperties((int)Gallery.Pie), Stacked.None);
			// A total per point left over from another pass must not rescale the slices.
			paint.m_dTotalValue = 50;
			paint.m_dTotalSeries = chart.abp.MaxSeriesSum(0);

			// The calls go in point order. m_dValue is the running total of absolute values: 1,
			// then 1 + 3 = 4, then 4 + 4 = 8. After point 1, m_dMarkerValue holds that slice's own
			// 3, which is 3/8 of m_dTotalSeries.
			Assert.Equal(1, ValueAt(paint, 0, 0));
			Assert.Equal(4, ValueAt(paint, 0, 1));
			Assert.Equal(3.0 / 8, paint.m_dMarkerValue / paint.m_dTotalSeries, 9);
			Assert.Equal(8, ValueAt(paint, 0, 2));
		}
	}

	[Collection("Chart licence")]
	public class PieChartTests
	{
		// Four slices of 10, 20, 30 and 40 % on a shown form, clockwise from the top.
		static Chart PieOnForm(Form form, Gallery gallery = Gallery.Pie)
		{
			// The values 10, 20, 30 and 40 add up to 100, so each value is also its percentage.
			Chart chart = CoreTests.NewChart();
			chart.OpenData(DataAccessMode.Values, 1, 4);
			for (int p = 0; p < 4; p++)
				chart.ChartArea.DataArray[0, p] = 10 * (p + 1);
			chart.CloseData(DataAccessMode.Values);
			chart.Gallery = gallery;
			chart.Dock = DockStyle.Fill;
			form.ClientSize = new Size(400, 300);
			form.Controls.Add(chart);
			form.Show();
			// DoEvents lets the shown form process its pending messages before the test paints.
			Application.DoEvents();
			return chart;
		}

		static Bitmap PaintPanel(Chart chart)
		{
			// OnPaint is protected on Control, so it is invoked by reflection on chart.aek. The
			// PaintEventArgs wrap a Graphics on a bitmap of aek's size.
			Bitmap bmp = new Bitmap(chart.aek.Width, chart.aek.Height);
			using (Graphics g = Graphics.FromImage(bmp))
				typeof(Control).GetMethod("OnPaint", BindingFlags.Instance | BindingFlags.NonPublic)
					.Invoke(chart.aek, new object[] { new PaintEventArgs(g, chart.aek.ClientRectangle) });
			return bmp;
		}

		// The middle of the pixels where test holds.
		static Point Centre(Bitmap bmp, Func<int, int, bool> test)
		{
			// The centre is the mean position of the matching pixels, truncated to whole pixels.
			long sx = 0, sy = 0, n = 0;
			for (int y = 0; y < bmp.Height; y++)
				for (int x = 0; x < bmp.Width; x++)
					if (test(x, y))
					{
						sx += x; sy += y; n++;
					}
			// The assert on n also prevents a division by zero when nothing matches.
			Assert.True(n > 0);
			return new Point((int)(sx / n), (int)(sy / n));
		}

		[Fact]
		public void EachSlicesLabelShowsItsShareBesideTheSlice()
		{
			using (Form form = new Form())
			{
				Chart chart = PieOnForm(form);
				chart.Series[0].PointLabels = true;
				// AxisY.Notify is set together with PointLabels in each test here that listens to
				// GetPointLabel.
				chart.AxisY.Notify = true;
				int shown = -1;
				string text = null;
				// Only the point equal to shown records its label; every other point is marked
				// Handled. With shown at -1, the first paint handles every point.
				chart.GetPointLabel += (s, e) => { if (e.Point == shown) text = e.Label; else e.Handled = true; };
				// The pie with room for labels, but none drawn.
				Bitmap plain = PaintPanel(chart);
				for (shown = 0; shown < 4; shown++)
				{
					Bitmap labelled = PaintPanel(chart);
					// For shown = 2 the label must contain "30.00%", formatted with the current
					// culture.
					Assert.Contains((10 * (shown + 1)).ToString("f2") + "%", text);
					// The label's ink lies on its own slice.
					Point label = Centre(labelled, (x, y) => labelled.GetPixel(x, y) != plain.GetPixel(x, y));
					// The slice colour is read from the unlabelled image, so the label's own ink
					// does not hide it.
					Assert.Equal(chart.acd.SeriesColor(shown).ToArgb(), plain.GetPixel(label.X, label.Y).ToArgb());
				}
			}
		}

		[Fact]
		public void ADoughnutLeavesItsMiddleEmpty()
		{
			using (Form form = new Form())
			{
				Chart chart = PieOnForm(form, Gallery.Doughnut);
				Bitmap bmp = PaintPanel(chart);
				int[] slices = new int[4];
				for (int p = 0; p < 4; p++)
					slices[p] = chart.acd.SeriesColor(p).ToArgb();
				// By symmetry the centroid of the whole ring falls in its hole, where no slice
				// colour may be.
				Point centre = Centre(bmp, (x, y) => Array.IndexOf(slices, bmp.GetPixel(x, y).ToArgb()) >= 0);
				Assert.DoesNotContain(bmp.GetPixel(centre.X, centre.Y).ToArgb(), slices);
			}
		}

		[Fact]
		public void A3DDoughnutIsTiltedAsA3DPie()
		{
			using (Form form = new Form())
			{
				Chart chart = PieOnForm(form, Gallery.Doughnut);
				chart.Chart3D = true;
				Bitmap bmp = PaintPanel(chart);
				int[] slices = new int[4];
				for (int p = 0; p < 4; p++)
					slices[p] = chart.acd.SeriesColor(p).ToArgb();
				int left = int.MaxValue, right = -1, top = int.MaxValue, bottom = -1;
				for (int y = 0; y < bmp.Height; y++)
					for (int x = 0; x < bmp.Width; x++)
						if (Array.IndexOf(slices, bmp.GetPixel(x, y).ToArgb()) >= 0)
						{
							left = Math.Min(left, x); right = Math.Max(right, x);
							top = Math.Min(top, y); bottom = Math.Max(bottom, y);
						}
				// A flat ring's box would be about square. For example, 300 wide and 200 high
				// passes, as 300 > 250.
				Assert.True(right - left > (bottom - top) * 5 / 4, "ring " + (right - left) + " x " + (bottom - top));
			}
		}

		[Fact]
		public void AClickInsideASliceHitsThatPointAndOutsideThePieNone()
		{
			using (Form form = new Form())
			{
				Chart chart = PieOnForm(form);
				Bitmap bmp = PaintPanel(chart);
				MouseEventArgsX got = null;
				chart.MouseDown += (s, e) => got = e;
				// The MouseEventArgs overload of ChartPanel's protected OnMouseDown is fetched
				// once and invoked on chart.aek for each click.
				MethodInfo down = typeof(ChartPanel).GetMethod("OnMouseDown", BindingFlags.Instance | BindingFlags.NonPublic, null, new[] { typeof(MouseEventArgs) }, null);
				for (int p = 0; p < 4; p++)
				{
					int colour = chart.acd.SeriesColor(p).ToArgb();
					// Each slice spans less than half the circle, so its wedge is convex and
					// contains its own centroid.
					Point inside = Centre(bmp, (x, y) => bmp.GetPixel(x, y).ToArgb() == colour);
					down.Invoke(chart.aek, new object[] { new MouseEventArgs(MouseButtons.Left, 1, inside.X, inside.Y, 0) });
					Assert.Equal(HitType.DataPoint, got.HitType);
					Assert.Equal(0, got.Series);
					Assert.Equal(p, got.Point);
				}
				// The point (5, height - 5) is near the bottom-left corner, outside the pie. The
				// handler overwrites got, so the checks below read this click.
				down.Invoke(chart.aek, new object[] { new MouseEventArgs(MouseButtons.Left, 1, 5, bmp.Height - 5, 0) });
				Assert.NotEqual(HitType.DataPoint, got.HitType);
				Assert.Equal(-1, got.Point);
			}
		}
	}

	[Collection("Chart licence")]
	public class GalleryPaintTests
	{
		// A 400 x 300 chart of the gallery, one array of values per series.
		static Chart ChartOf(Gallery gallery, bool threeD, params double[][] series)
		{
			Chart chart = CoreTests.NewChart();
			// The first array's length sets the point count for all series.
			chart.OpenData(DataAccessMode.Values, series.Length, series[0].Length);
			for (int s = 0; s < series.Length; s++)
				for (int p = 0; p < series[s].Length; p++)
					chart.ChartArea.DataArray[s, p] = series[s][p];
			chart.CloseData(DataAccessMode.Values);
			chart.Gallery = gallery;
			chart.Chart3D = threeD;
			chart.ExportSize = new Size(400, 300);
			return chart;
		}

		static int Count(Bitmap bmp, Rectangle r, Func<int, bool> test)
		{
			int n = 0;
			// The loop bounds are clamped to the bitmap, so a rectangle reaching past the image is
			// cut instead of making GetPixel throw.
			for (int y = Math.Max(r.Top, 0); y < Math.Min(r.Bottom, bmp.Height); y++)
				for (int x = Math.Max(r.Left, 0); x < Math.Min(r.Right, bmp.Width); x++)
					if (test(bmp.GetPixel(x, y).ToArgb()))
						n++;
			return n;
		}

		static readonly int White = Color.White.ToArgb();

		[Fact]
		public void AHighLowChartWithoutAWholeGroupOfSeriesPaintsNothing()
		{
			// Low, close and high make a group: two series are one short.
			using (Chart chart = ChartOf(Gallery.HighLow, false, new double[] { 2, 3, 4 }, new double[] { 6, 7, 8 }))
			{
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				int series = chart.acd.SeriesColor(0).ToArgb();
				// Not one pixel of the first series colour may appear anywhere.
				Assert.Equal(0, Count(bmp, new Rectangle(Point.Empty, bmp.Size), c => c == series));
			}
		}

		[Fact]
		public void A3DHighLowChartDrawsItsBoxes()
		{
			// Three series form one whole low, close, high group.
			using (Chart chart = ChartOf(Gallery.HighLow, true, new double[] { 2, 3, 4 }, new double[] { 4, 5, 6 }, new double[] { 6, 7, 8 }))
			{
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				int series = chart.acd.SeriesColor(0).ToArgb();
				Assert.True(Count(bmp, new Rectangle(Point.Empty, bmp.Size), c => c == series) > 100);
			}
		}

		[Fact]
		public void AnOpenHighLowCloseBarHasItsOpenAndCloseTicks()
		{
			// low, open, close, high
			using (Chart chart = ChartOf(Gallery.OpenHighLowClose, false, new double[] { 2, 2 }, new double[] { 4, 4 }, new double[] { 6, 6 }, new double[] { 8, 8 }))
			{
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				Rectangle plot = (Rectangle)chart.acx.m_rcChart;
				// The row of the open value is wider than a row of the body alone by the tick.
				Func<double, int> inked = v => Count(bmp, new Rectangle(plot.Left, chart.AxisY.ValueToPixel(v) - 1, plot.Width, 3), c => c != White);
				Assert.True(inked(4) > inked(7), inked(4) + " <= " + inked(7));
			}
		}

		[Fact]
		public void AParetoChartDrawsItsCumulativeLine()
		{
			using (Chart chart = ChartOf(Gallery.Pareto, false, new double[] { 40, 25, 15, 10, 6, 4 }))
			{
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				// Over the middle of the last bar, far above it, only the line can be drawn.
				Rectangle plot = (Rectangle)chart.acx.m_rcChart;
				// The column is one pixel wide at 11/12 of the plot width, the middle of the sixth
				// of six slots. It runs from the plot top down to value 10, above the last bar's
				// 4.
				Rectangle above = Rectangle.FromLTRB(plot.Left + plot.Width * 11 / 12, plot.Top, plot.Left + plot.Width * 11 / 12 + 1, chart.AxisY.ValueToPixel(10));
				Assert.True(Count(bmp, above, c => c != White) > 0);
			}
		}

		[Theory]
		[InlineData(false)]
		[InlineData(true)]
		public void AStackedAreaLaysEachSeriesOnTheOneBelow(bool threeD)
		{
			using (Chart chart = ChartOf(Gallery.Area, threeD, new double[] { 4, 4, 4 }, new double[] { 4, 4, 4 }))
			{
				chart.Stacked = Stacked.Stacked;
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				Rectangle plot = (Rectangle)chart.acx.m_rcChart;
				int x = plot.Left + plot.Width / 3;	// between two points: each segment is outlined
				// Value 2 lies in the lower series' band from 0 to 4, and value 6 in the upper
				// series' band from 4 to 8.
				Assert.Equal(chart.acd.SeriesColor(0).ToArgb(), bmp.GetPixel(x, chart.AxisY.ValueToPixel(2)).ToArgb());
				Assert.Equal(chart.acd.SeriesColor(1).ToArgb(), bmp.GetPixel(x, chart.AxisY.ValueToPixel(6)).ToArgb());
				// In 3D the stack ends in a wall behind its last point.
				if (threeD)
					Assert.NotEqual(White, bmp.GetPixel(chart.AxisX.ValueToPixel(3) + 3, chart.AxisY.ValueToPixel(2)).ToArgb());
			}
		}

		[Fact]
		public void TheSecondaryYAxisIsNotDrawnUntilItIsShown()
		{
			using (Chart chart = ChartOf(Gallery.Bar, false, new double[] { 4, 8, 6 }))
			{
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				Rectangle plot = (Rectangle)chart.acx.m_rcChart;
				// The strip runs from one pixel inside the plot's right edge to three outside it,
				// 2 pixels short of top and bottom.
				Rectangle right = Rectangle.FromLTRB(plot.Right - 1, plot.Top + 2, plot.Right + 3, plot.Bottom - 2);
				Assert.Equal(0, Count(bmp, right, c => c != White));
			}
		}

		[Fact]
		public void AnAxisSectionColoursItsLabelsAndLiesUnderTheSeries()
		{
			using (Chart chart = ChartOf(Gallery.Line, false, new double[] { 5, 5, 5 }, new double[] { 8, 8, 8 }))
			{
				AxisSection section = new AxisSection();
				section.From = 4;
				section.To = 6;
				section.TextColor = Color.Red;
				section.BackColor = Color.Yellow;
				// The section spans values 4 to 6 with red text on a yellow back.
				chart.AxisY.Sections.Add(section);
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				Rectangle plot = (Rectangle)chart.acx.m_rcChart;
				int y5 = chart.AxisY.ValueToPixel(5);
				Assert.Equal(chart.acd.SeriesColor(0).ToArgb(), bmp.GetPixel(plot.Left + plot.Width / 3, y5).ToArgb());
				// At value 5 the series line covers the section fill. Eight pixels lower, still
				// inside the band, the yellow shows.
				Assert.Equal(Color.Yellow.ToArgb(), bmp.GetPixel(plot.Left + plot.Width / 3, y5 + 8).ToArgb());
				// the label in the middle of the section is red, the one above it is not
				Func<int, int, Rectangle> label = (y, h) => Rectangle.FromLTRB(0, y - h, plot.Left - 2, y + h);
				// Anti-aliased text is not pure red, so any pixel with R above 160 and G below 100
				// counts.
				Func<int, bool> red = c => Color.FromArgb(c).R > 160 && Color.FromArgb(c).G < 100;
				Assert.True(Count(bmp, label(y5, 6), red) > 5);
				Assert.Equal(0, Count(bmp, label(chart.AxisY.ValueToPixel(8), 6), red));
			}
		}

		[Fact]
		public void AConstantLinesLabelInTheLinesColourIsDrawn()
		{
			using (Chart chart = ChartOf(Gallery.Bar, false, new double[] { 4, 8, 6 }))
			{
				ConstantLine line = new ConstantLine();
				line.Value = 5;
				line.Text = "Target";
				line.Flags = ConstantFlag.ColorLine;
				chart.ConstantLines.Add(line);
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				Rectangle plot = (Rectangle)chart.acx.m_rcChart;
				// the label sits above the line's left end, over the white above the first bar
				int y = chart.AxisY.ValueToPixel(5);
				// The 50 x 12 box starts 14 pixels above the line and 2 pixels inside the plot's
				// left edge.
				Assert.True(Count(bmp, new Rectangle(plot.Left + 2, y - 14, 50, 12), c => c != White) > 10);
			}
		}

		[Fact]
		public void AnAxisInTheSecondPaneHasTheLowerPartOfThePlot()
		{
			using (Chart chart = ChartOf(Gallery.Line, false, new double[] { 4, 8, 6 }, new double[] { 300, 500, 700 }))
			{
				chart.Series[1].YAxis = YAxis.Secondary;
				chart.AxisY2.Visible = true;
				chart.Panes.Add(new Pane());
				chart.Panes.Add(new Pane());
				// Series 1 and its secondary axis are put in pane 1, with values 300 to 700.
				chart.AxisY2.Pane = 1;
				chart.GetExportedImage(null);
				Rectangle plot = (Rectangle)chart.acx.m_rcChart;
				// Pane 0 must end above two thirds of the plot height, and pane 1 must start at or
				// below it. Value 700 on AxisY2 must then map below pane 0.
				Assert.True(chart.Panes[0].Bounds.Bottom < plot.Top + plot.Height * 2 / 3, chart.Panes[0].Bounds.ToString());
				Assert.True(chart.Panes[1].Bounds.Top >= chart.Panes[0].Bounds.Bottom, chart.Panes[1].Bounds.ToString());
				Assert.True(chart.AxisY2.ValueToPixel(700) > chart.Panes[0].Bounds.Bottom);
			}
		}

		[Fact]
		public void AChartWhosePaneWeighsNothingStillExports()
		{
			using (Chart chart = ChartOf(Gallery.Line, false, new double[] { 4, 8, 6 }))
			{
				chart.Panes[0].Proportion = 0;
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				// The export still produces the requested 400-pixel width.
				Assert.Equal(400, bmp.Width);
			}
		}

		[Fact]
		public void AConditionColoursThePointsItHolds()
		{
			using (Chart chart = ChartOf(Gallery.Bar, false, new double[] { 2, 8, 3 }))
			{
				ConditionalAttributes condition = new ConditionalAttributes();
				condition.Color = Color.Red;
				condition.Condition.From = 5;
				condition.Condition.To = 10;
				chart.ConditionalAttributes.Add(condition);
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				Rectangle plot = (Rectangle)chart.acx.m_rcChart;
				int y = chart.AxisY.ValueToPixel(1);
				// Only the middle value, 8, falls in 5 to 10. At value 1, a row every bar crosses,
				// the middle slot's centre at 1/2 is red and the first slot's centre at 1/6 keeps
				// the series colour.
				Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(plot.Left + plot.Width / 2, y).ToArgb());
				Assert.Equal(chart.acd.SeriesColor(0).ToArgb(), bmp.GetPixel(plot.Left + plot.Width / 6, y).ToArgb());
			}
		}

		[Theory]
		[InlineData(Gallery.Bar)]
		[InlineData(Gallery.Line)]
		public void PointLabelsShowTheValues(Gallery gallery)
		{
			using (Chart chart = ChartOf(gallery, false, new double[] { 2, 8, 3 }))
			{
				chart.Series[0].PointLabels = true;
				chart.AxisY.Notify = true;
				System.Collections.Generic.List<string> labels = new System.Collections.Generic.List<string>();
				chart.GetPointLabel += (s, e) => labels.Add(e.Label);
				chart.GetExportedImage(null);
				// Labels come in point order with two decimals, as the current culture formats
				// them.
				Assert.Equal(new[] { "2.00", "8.00", "3.00" }, labels.ToArray());
			}
		}

		[Fact]
		public void A3DCurveAreaIsFilledDownToTheAxis()
		{
			using (Chart chart = ChartOf(Gallery.CurveArea, true, new double[] { 4, 8, 6, 2, 5, 7 }))
			{
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				Rectangle plot = (Rectangle)chart.acx.m_rcChart;
				// Value 0.5 is below every point, the lowest being 2, so only fill reaching down
				// toward the axis can ink it.
				Assert.NotEqual(White, bmp.GetPixel(plot.Left + plot.Width / 2, chart.AxisY.ValueToPixel(0.5)).ToArgb());
			}
		}

		[Fact]
		public void A3DSurfaceStartsAtItsFrontRow()
		{
			// A hill: five rows of five points, 3 in the middle of the front row, 9 at the top.
			double[] profile = { 1, 2, 3, 2, 1 };
			double[][] rows = new double[5][];
			for (int s = 0; s < 5; s++)
				rows[s] = Array.ConvertAll(profile, v => v * profile[s]);
			using (Chart chart = ChartOf(Gallery.Surface, true, rows))
			{
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				Rectangle plot = (Rectangle)chart.acx.m_rcChart;
				// Just above the front row's middle the surface rises to the rows behind it; below
				// the front row's lowest value nothing is drawn.
				Assert.NotEqual(White, bmp.GetPixel(plot.Left + plot.Width * 2 / 5, chart.AxisY.ValueToPixel(3.5)).ToArgb());
				// Value 0.9 is just under the front row's minimum of 1. The box runs from there to
				// 2 pixels above the plot bottom.
				Rectangle below = Rectangle.FromLTRB(plot.Left + 3, chart.AxisY.ValueToPixel(0.9), plot.Right, plot.Bottom - 2);
				Assert.Equal(0, Count(bmp, below, c => c != White));
			}
		}

		[Fact]
		public void A3DPyramidStaysInsideThePlot()
		{
			using (Chart chart = ChartOf(Gallery.Pyramid, true, new double[] { 10, 20, 30, 40 }))
			{
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				Rectangle plot = (Rectangle)chart.acx.m_rcChart;
				// Inflating by 2 allows for the plot border. The scan also skips a 4-pixel margin
				// of the image.
				plot.Inflate(2, 2);
				int n = 0;
				for (int y = 4; y < bmp.Height - 4; y++)
					for (int x = 4; x < bmp.Width - 4; x++)
						if (!plot.Contains(x, y) && bmp.GetPixel(x, y).ToArgb() != White)
							n++;
				Assert.Equal(0, n);
			}
		}

		[Fact]
		public void TheAxesOfARotatedViewTurnWithIt()
		{
			using (Chart chart = ChartOf(Gallery.Bar, true, new double[] { 4, 8, 6, 2, 5 }))
			{
				chart.View3D = true;
				chart.AngleX = 20;
				chart.AngleY = 40;
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				// the last point's label hangs below the plot's front edge where the view shows it
				Point3D p = new Point3D();
				p.x = chart.AxisX.ValueToPixel(4);
				p.y = chart.acx.m_rcChart.bottom;
				// x is the pixel of X value 4, and y is the plot's bottom edge, read through the
				// bottom field. abz.Proyect maps this point to where the rotated view draws it.
				Point at = chart.abz.Proyect(ref p);
				// The box is 20 wide and 12 high and starts 3 pixels below the projected point.
				Assert.True(Count(bmp, new Rectangle(at.X - 10, at.Y + 3, 20, 12), c => c != White) > 5);
			}
		}

		[Fact]
		public void EachSeriesOfAPyramidChartGetsItsPyramid()
		{
			using (Chart chart = ChartOf(Gallery.Pyramid, false, new double[] { 10, 20 }, new double[] { 30, 40 }))
			{
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				int first = chart.acd.SeriesColor(0).ToArgb();
				Assert.True(Count(bmp, new Rectangle(0, 0, 200, 300), c => c == first) > 100);
				// The image is split at x = 200. Each half must hold more than 100 pixels of the
				// first palette colour, so something is drawn on both sides.
				Assert.True(Count(bmp, new Rectangle(200, 0, 200, 300), c => c == first) > 100);
			}
		}

		[Fact]
		public void ASurfaceRunsFromTheFirstPointsLabelToTheLasts()
		{
			using (Chart chart = ChartOf(Gallery.Surface, false, new double[] { 4, 8, 6, 2, 5 }, new double[] { 5, 7, 6, 3, 4 }))
			{
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				Rectangle plot = (Rectangle)chart.acx.m_rcChart;
				// five slots: the points stand in their middles, at 1/10 … 9/10 of the plot
				Func<int, int> inked = tenth => Count(bmp, new Rectangle(plot.Left + plot.Width * tenth / 20, plot.Top, 1, plot.Height - 2), c => c != White);
				// inked(n) looks at x = n/20 of the plot width. inked(1), at 0.05, is left of the
				// first point at 0.1 and must be blank. inked(17), at 0.85, lies between the
				// points at 0.7 and 0.9 and must hold ink.
				Assert.Equal(0, inked(1));
				Assert.True(inked(17) > 0);
			}
		}

		[Fact]
		public void ARadarsGridlinesDrawItsSpokes()
		{
			using (Chart chart = ChartOf(Gallery.Radar, false, new double[] { 4, 8, 6, 2, 5 }))
			{
				chart.AxisX.Gridlines = true;
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				int grid = chart.AxisX.GridInfo.Color.ToArgb();
				// Only pixels exactly in the gridline colour count.
				Assert.True(Count(bmp, new Rectangle(Point.Empty, bmp.Size), c => c == grid) > 20);
			}
		}

		[Fact]
		public void ARadarsValueGridlinesDrawItsRings()
		{
			using (Chart chart = ChartOf(Gallery.Radar, false, new double[] { 4, 8, 6, 2, 5 }))
			{
				chart.AxisY.Gridlines = true;
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				int grid = chart.AxisY.GridInfo.Color.ToArgb();
				Assert.True(Count(bmp, new Rectangle(Point.Empty, bmp.Size), c => c == grid) > 100);
				// the other galleries keep their zero baseline
				Assert.True((chart.AxisY.Style & AxisStyle.Fixed) != 0);
			}
		}

		[Fact]
		public void AHatchedPointIsFilledWithItsHatch()
		{
			using (Chart chart = ChartOf(Gallery.Bar, false, new double[] { 8, 8 }))
			{
				chart.Point[0, 0].Scheme = Scheme.Hatch;
				Bitmap bmp = (Bitmap)chart.GetExportedImage(null);
				Rectangle plot = (Rectangle)chart.acx.m_rcChart;
				// The box is the middle of the first bar: from 1/8 to 3/8 of the width, the centre
				// part of the first of two slots, and from value 2 to 6 inside a bar of 8.
				Rectangle bar = Rectangle.FromLTRB(plot.Left + plot.Width / 8, chart.AxisY.ValueToPixel(6), plot.Left + plot.Width * 3 / 8, chart.AxisY.ValueToPixel(2));
				int series = chart.acd.SeriesColor(0).ToArgb();
				int n = Count(bmp, bar, c => c == series);
				// A solid fill would match every pixel, so a hatch must leave more than a quarter
				// in other colours. For example, a 50 x 100 box allows at most 3750 matches.
				Assert.InRange(n, 10, bar.Width * bar.Height * 3 / 4);
			}
		}
	}

	public class MarkerTests
	{
		static Bitmap DrawMarker(MarkerShape shape, int series)
		{
			// The marker is centred at (10, 10) on a 21 x 21 white bitmap, with size 3, red fill
			// and black pens.
			Bitmap bitmap = new Bitmap(21, 21);
			using (Graphics g = Graphics.FromImage(bitmap))
			{
				g.Clear(Color.White);
				MarkerPaint paint = new MarkerPaint(new BitmapGx(g));
				paint.m_px3D = Chart3DRenderer.CreateDefault();
				paint.m_attributesThis = new AttributesBase();
				paint.m_attributesThis.m_nMarkerShape = shape;
				paint.m_attributesThis.m_nMarkerSize = 3;
				paint.m_nCurSer = series;
				paint.m_brushFill = Brushes.Red;
				paint.m_penMarker = paint.m_penMarkerLeft = Pens.Black;
				paint.DrawMarker(10, 10, 0);
			}
			return bitmap;
		}

		static Rectangle InkBounds(Bitmap bitmap)
		{
			int left = int.MaxValue, top = int.MaxValue, right = -1, bottom = -1;
			for (int y = 0; y < bitmap.Height; y++)
				for (int x = 0; x < bitmap.Width; x++)
					if (bitmap.GetPixel(x, y).ToArgb() != Color.White.ToArgb())
					{
						left = Math.Min(left, x);
						top = Math.Min(top, y);
						right = Math.Max(right, x);
						bottom = Math.Max(bottom, y);
					}
			// Right and bottom are the last inked pixels, so one is added to make the rectangle's
			// far edges exclusive.
			return Rectangle.FromLTRB(left, top, right + 1, bottom + 1);
		}

		[Fact]
		public void ASquareMarkerSpansTwiceItsSizePlusTheBorder()
		{
			using (Bitmap bitmap = DrawMarker(MarkerShape.Rect, 0))
				Assert.Equal(new Rectangle(7, 7, 7, 7), InkBounds(bitmap));
		}

		[Fact]
		public void TheManyShapeGivesEachSeriesItsOwnMarker()
		{
			// Series 0 gets a square, series 1 a circle, whose bounding corner stays empty.
			using (Bitmap square = DrawMarker(MarkerShape.Many, 0))
			using (Bitmap circle = DrawMarker(MarkerShape.Many, 1))
			{
				Assert.NotEqual(Color.White.ToArgb(), square.GetPixel(8, 8).ToArgb());
				// (7, 7) is the corner of the circle's bounding box, outside the circle; (8, 8)
				// lies inside the square.
				Assert.Equal(Color.White.ToArgb(), circle.GetPixel(7, 7).ToArgb());
				Assert.NotEqual(Color.White.ToArgb(), circle.GetPixel(10, 10).ToArgb());
			}
		}

		[Fact]
		public void ASegmentLeavingThePlotIsCutAtItsEdge()
		{
			MarkerPaint paint = new MarkerPaint((IGraphicsEx)null);
			RECT segment = new RECT(0, 0, 10, 20);
			RECT bounds = new RECT(0, 0, 11, 21);
			IntPoint[] points = new IntPoint[3];
			int count = 0;

			// The segment runs from (0, 0) to (10, 20), so x = y / 2. At y = 10 it crosses at (5,
			// 10), the one point added.
			paint.ClipSkylineY(ref segment, ref bounds, ref points, ref count, 10);
			Assert.Equal(1, count);
			Assert.Equal(5, points[0].X);
			Assert.Equal(10, points[0].Y);

			// A crossing outside the bounds is not a point of the segment in the plot.
			paint.ClipSkylineX(ref segment, ref bounds, ref points, ref count, 12);
			// At x = 12 the line would be at y = 24, past the bounds' bottom of 21, so the count
			// stays 1.
			Assert.Equal(1, count);
		}
	}

	public class SplineTests
	{
		static int SplineY(Point[] points, int x, int segment)
		{
			Curve curve = new Curve();
			Type t = typeof(Curve);
			BindingFlags f = BindingFlags.Instance | BindingFlags.NonPublic;
			// ComputeSpline needs the points and the three private work arrays of the same length,
			// all set by reflection before it runs.
			t.GetField("m_points", f).SetValue(curve, points);
			t.GetField("m_xp", f).SetValue(curve, new double[points.Length]);
			t.GetField("m_yp", f).SetValue(curve, new double[points.Length]);
			t.GetField("m_ypp", f).SetValue(curve, new double[points.Length]);
			curve.ComputeSpline(null, 0, points.Length - 1);
			// GetY is private; it takes x and the segment index and returns an int, so 6.875 comes
			// back as 6.
			return (int)t.GetMethod("GetY", f).Invoke(curve, new object[] { x, segment, null });
		}

		[Fact]
		public void TheCurveIsTheNaturalSplineThroughThePoints()
		{
			// Through (0,0), (10,10), (20,0) the natural spline is 1.5x - 0.005x^3 on the first
			// segment: 6.875 at x = 5, above the straight line's 5.
			Point[] peak = { new Point(0, 0), new Point(10, 10), new Point(20, 0) };
			Assert.Equal(6, SplineY(peak, 5, 0));
			Assert.Equal(10, SplineY(peak, 10, 1));

			// Points on a line give the line itself.
			Point[] straight = { new Point(0, 0), new Point(10, 10), new Point(20, 20), new Point(30, 30) };
			// Points on y = x give 15 at x = 15, in segment 1 from 10 to 20.
			Assert.Equal(15, SplineY(straight, 15, 1));
		}

		[Fact]
		public void RepeatedXValuesDoNotBreakTheSpline()
		{
			Point[] repeated = { new Point(0, 0), new Point(10, 10), new Point(10, 20), new Point(20, 0) };
			// Two points share x = 10, which makes a zero-width interval. The test asks only for a
			// finite value within ±100 at x = 15 in the last segment.
			int y = SplineY(repeated, 15, 2);
			Assert.InRange(y, -100, 100);
		}
	}

	/// <summary>
	/// The graphics interface over a plain Graphics, for the marker tests.
	/// </summary>
	sealed class BitmapGx : IGraphicsEx
	{
		/// <summary>
		/// The wrapped Graphics belongs to the caller; Dispose here does nothing, and the setter
		/// can swap the target.
		/// </summary>
		Graphics g;
		public BitmapGx(Graphics g) { this.g = g; }
		/// <summary>
		/// Smooth, CurrentObject and Caps are plain stored values and are never passed to the
		/// Graphics.
		/// </summary>
		public SmoothFlags Smooth { get; set; }
		public void FillRectangle(Brush b, Rectangle r) { g.FillRectangle(b, r); }
		public void FillRectangle(SolidBrush b, Rectangle r) { g.FillRectangle(b, r); }
		public void FillRectangle(Brush b, int x, int y, int w, int h) { g.FillRectangle(b, x, y, w, h); }
		public void FillRectangle(HatchBrush b, int x, int y, int w, int h) { g.FillRectangle(b, x, y, w, h); }
		public void FillRectangle(LinearGradientBrush b, int x, int y, int w, int h) { g.FillRectangle(b, x, y, w, h); }
		public void DrawImage(Image i, Rectangle r) { g.DrawImage(i, r); }
		public void DrawImage(Image i, int x, int y) { g.DrawImage(i, x, y); }
		public void DrawImage(Image i, Rectangle r, int x, int y, int w, int h, GraphicsUnit u, ImageAttributes a) { g.DrawImage(i, r, x, y, w, h, u, a); }
		public void DrawImage(Image i, RectangleF r) { g.DrawImage(i, r); }
		public Graphics Graphics { get { return g; } set { g = value; } }
		public SizeF MeasureString(string s, Font f) { return g.MeasureString(s, f); }
		public object CurrentObject { get; set; }
		public int GetFontHeight(Font f) { return f.Height; }
		public void Dispose() { }
		public void FillEllipse(PathGradientBrush b, int x, int y, int w, int h) { g.FillEllipse(b, x, y, w, h); }
		public void FillEllipse(Brush b, int x, int y, int w, int h) { g.FillEllipse(b, x, y, w, h); }
		public void DrawString(string s, Font f, Brush b, Rectangle r, StringFormat sf) { g.DrawString(s, f, b, r, sf); }
		public void DrawString(string s, Font f, Brush b, int x, int y, StringFormat sf) { g.DrawString(s, f, b, x, y, sf); }
		public GraphicsExCaps Caps { get; set; }
		public void FillPolygon(Brush b, Point[] p) { g.FillPolygon(b, p); }
		public void FillPolygon(LinearGradientBrush b, Point[] p) { g.FillPolygon(b, p); }
		public void DrawLine(Pen p, int x1, int y1, int x2, int y2) { g.DrawLine(p, x1, y1, x2, y2); }
		public void DrawPolygon(Pen p, Point[] pts) { g.DrawPolygon(p, pts); }
		public void DrawRectangle(Pen p, int x, int y, int w, int h) { g.DrawRectangle(p, x, y, w, h); }
		public void DrawEllipse(Pen p, int x, int y, int w, int h) { g.DrawEllipse(p, x, y, w, h); }
		public void FillPath(Brush b, GraphicsPath p) { g.FillPath(b, p); }
		public void DrawPath(Pen p, GraphicsPath path) { g.DrawPath(p, path); }
		/// <summary>
		/// The double-angle overloads cast to float for the Graphics call.
		/// </summary>
		public void DrawArc(Pen p, int x, int y, int w, int h, double a, double s) { g.DrawArc(p, x, y, w, h, (float)a, (float)s); }
		public void DrawArc(Pen p, int x, int y, int w, int h, float a, double s) { g.DrawArc(p, x, y, w, h, a, (float)s); }
		public void DrawArc(Pen p, int x, int y, int w, int h, int a, int s) { g.DrawArc(p, x, y, w, h, a, s); }
		public Region Clip { get { return g.Clip; } set { g.Clip = value; } }
	}
}
