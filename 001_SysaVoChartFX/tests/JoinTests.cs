/*
 * Checks data binding and rendering through xUnit facts. A DataTable is bound with per-column
 * types, bar and line charts are exported to bitmaps whose pixels are sampled at positions
 * computed from the plot rectangle and the axes, and the text helper is drawn on a bare bitmap.
 * TwoSeriesBars and OneLine each build a fresh chart, and every test disposes the chart it gets.
 * SeriesPixels counts colours near a series colour, so anti-aliased edges still count; it is
 * internal, so other classes in this assembly call it too.
 */
using System;
using System.Data;
using System.Drawing;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;
using Xunit;

namespace SysaVo.ChartFX.Tests
{
	/// <summary>
	/// xUnit runs classes that share this collection name one after another, not in parallel with
	/// each other.
	/// </summary>
	[Collection("Chart licence")]
	public class JoinTests
	{
		[Fact]
		public void AColumnTypedNotUsedIsLeftOutAndAnUntypedOneKeepsItsInferredType()
		{
			DataTable t = new DataTable();
			t.Columns.Add("A", typeof(double));
			t.Columns.Add("B", typeof(double));
			t.Columns.Add("C", typeof(double));
			// The rows are (0, 10, 20), (1, 11, 21) and (2, 12, 22).
			for (int i = 0; i < 3; i++)
				t.Rows.Add(i, 10.0 + i, 20.0 + i);
			using (Chart chart = CoreTests.NewChart())
			{
				// the program writes the types as numbers: -2 unused, 2 value
				chart.DataType[0] = (DataType) 2;
				chart.DataType[1] = (DataType) (-2);
				chart.DataSource = t;
				// With column B dropped, A and C become series 0 and 1, so series 1 at point 0
				// reads C's first row, 20.
				Assert.Equal(2, chart.NSeries);
				Assert.Equal(20.0, ((IDataArray) chart.abp.Values)[1, 0]);
			}
		}

		/// <summary>
		/// Builds two series of two points, all 6. Values are written only between OpenData and
		/// CloseData, and gallery, 3D and export size are set after the data is closed.
		/// </summary>
		static Chart TwoSeriesBars(bool b3D)
		{
			Chart chart = CoreTests.NewChart();
			chart.OpenData(DataAccessMode.Values, 2, 2);
			IDataArray data = chart.ChartArea.DataArray;
			data[0, 0] = 6; data[0, 1] = 6;
			data[1, 0] = 6; data[1, 1] = 6;
			chart.CloseData(DataAccessMode.Values);
			chart.Gallery = Gallery.Bar;
			chart.Chart3D = b3D;
			chart.ExportSize = new Size(400, 300);
			return chart;
		}

		[Fact]
		public void UnstackedBarsOfTwoSeriesStandSideBySideInTheirSlot()
		{
			using (Chart chart = TwoSeriesBars(false))
			{
				Bitmap bmp = (Bitmap) chart.GetExportedImage(null);
				Rectangle plot = (Rectangle) chart.acx.m_rcChart;
				// Value 3 lies halfway up both bars, which reach 6.
				int y = chart.AxisY.ValueToPixel(3.0);
				// the first slot is the left half of the plot: series 0 in its left, series 1 in its right part
				Assert.Equal(chart.acd.SeriesColor(0).ToArgb() & 0xFFFFFF, bmp.GetPixel(plot.Left + plot.Width * 3 / 16, y).ToArgb() & 0xFFFFFF);
				// The x positions 3/16 and 5/16 of the plot width sit either side of the first
				// slot's centre at 4/16. The & 0xFFFFFF mask drops alpha, so only RGB is compared.
				Assert.Equal(chart.acd.SeriesColor(1).ToArgb() & 0xFFFFFF, bmp.GetPixel(plot.Left + plot.Width * 5 / 16, y).ToArgb() & 0xFFFFFF);
			}
		}

		[Fact]
		public void A3DBarChartDrawsItsBars()
		{
			using (Chart chart = TwoSeriesBars(true))
			{
				Bitmap bmp = (Bitmap) chart.GetExportedImage(null);
				int rgb = chart.acd.SeriesColor(0).ToArgb() & 0xFFFFFF, n = 0;
				// Only every second pixel in each direction is sampled, a quarter of the image, so
				// 200 hits stand for roughly 800 painted pixels.
				for (int y = 0; y < bmp.Height; y += 2)
					for (int x = 0; x < bmp.Width; x += 2)
						if ((bmp.GetPixel(x, y).ToArgb() & 0xFFFFFF) == rgb)
							n++;
				Assert.True(n > 200, "series pixels: " + n);
			}
		}

		[Fact]
		public void OneLineTextWithEllipsisIsDrawnInABoxOneLineHigh()
		{
			using (Bitmap bmp = new Bitmap(200, 30))
			using (Graphics g = Graphics.FromImage(bmp))
			{
				g.Clear(Color.White);
				Font font = DrawingUtils.CreateDefaultFont();
				Rectangle r = new Rectangle(2, 2, 150, 20);
				// The 150 x 20 box at (2, 2) is one default-font line high. The rectangle goes by
				// ref, so the call may change it.
				DrawText.FromDT(Color.Black, DT.Left | DT.EndEllipsis).DrawString(new GraphicsEx(g), font, "North", ref r, Color.Empty);
				int n = 0;
				// Every pixel darker than half brightness counts as ink on the white background.
				for (int y = 0; y < bmp.Height; y++)
					for (int x = 0; x < bmp.Width; x++)
						if (bmp.GetPixel(x, y).GetBrightness() < 0.5f)
							n++;
				Assert.True(n > 20, "text pixels: " + n);
			}
		}

		[Fact]
		public void AnExportDrawsTheDockedLegend()
		{
			using (Chart chart = TwoSeriesBars(false))
			{
				chart.SerLegBox = true;
				chart.SerLegBoxObj.Docked = Docked.Bottom;
				Bitmap bmp = (Bitmap) chart.GetExportedImage(null);
				Rectangle plot = (Rectangle) chart.acx.m_rcChart;
				// The scan starts 20 pixels below the plot's bottom edge, which keeps the bars,
				// ending at the plot, out of it.
				int rgb = chart.acd.SeriesColor(1).ToArgb() & 0xFFFFFF, n = 0;
				// the second series shows below the plot only as its legend marker
				for (int y = plot.Bottom + 20; y < bmp.Height; y++)
					for (int x = 0; x < bmp.Width; x++)
						if ((bmp.GetPixel(x, y).ToArgb() & 0xFFFFFF) == rgb)
							n++;
				Assert.True(n > 10, "legend marker pixels: " + n);
			}
		}

		// Pixels near the series colour (anti-aliased lines blend at their edges).
		internal static int SeriesPixels(Chart chart, Bitmap bmp, int series, Rectangle r)
		{
			Color c = chart.acd.SeriesColor(series);
			int n = 0;
			// The rectangle is not clamped, so r must lie inside the bitmap; GetPixel throws
			// outside it.
			for (int y = r.Top; y < r.Bottom; y++)
				for (int x = r.Left; x < r.Right; x++)
				{
					Color p = bmp.GetPixel(x, y);
					// The RGB distance is the sum of the channel differences. For example, (31,
					// 119, 180) against a pixel (50, 130, 190) gives 19 + 11 + 10 = 40, under 60,
					// so that pixel counts.
					if (Math.Abs(p.R - c.R) + Math.Abs(p.G - c.G) + Math.Abs(p.B - c.B) < 60)
						n++;
				}
			return n;
		}

		/// <summary>
		/// One series of two equal points, so the line is a horizontal segment at value 5.
		/// </summary>
		static Chart OneLine(bool b3D)
		{
			Chart chart = CoreTests.NewChart();
			chart.OpenData(DataAccessMode.Values, 1, 2);
			chart.ChartArea.DataArray[0, 0] = 5;
			chart.ChartArea.DataArray[0, 1] = 5;
			chart.CloseData(DataAccessMode.Values);
			chart.Gallery = Gallery.Lines;
			chart.Chart3D = b3D;
			chart.ExportSize = new Size(400, 300);
			return chart;
		}

		[Fact]
		public void ALineChartLeftAtItsDefaultsDrawsItsLineInTheSeriesColour()
		{
			using (Chart chart = OneLine(false))
			{
				Bitmap bmp = (Bitmap) chart.GetExportedImage(null);
				Rectangle plot = (Rectangle) chart.acx.m_rcChart;
				// The strip covers 2/5 to 3/5 of the plot width and y ± 3. At least plot.Width / 5
				// matches means about one hit per column, as an unbroken line gives.
				int y = chart.AxisY.ValueToPixel(5.0);
				// a strip across the middle of the segment, away from the markers
				Assert.True(SeriesPixels(chart, bmp, 0, new Rectangle(plot.Left + plot.Width * 2 / 5, y - 3, plot.Width / 5, 7)) >= plot.Width / 5);
			}
		}

		[Fact]
		public void A3DLineChartDrawsItsLineAsARibbon()
		{
			int flat, ribbon;
			using (Chart chart = OneLine(false))
				flat = SeriesPixels(chart, (Bitmap) chart.GetExportedImage(null), 0, new Rectangle(0, 0, 400, 300));
			using (Chart chart = OneLine(true))
				ribbon = SeriesPixels(chart, (Bitmap) chart.GetExportedImage(null), 0, new Rectangle(0, 0, 400, 300));
			// Both counts cover the whole 400 x 300 image. The ribbon must cover more than five
			// times the flat line's pixels.
			Assert.True(ribbon > 5 * flat, "flat " + flat + ", ribbon " + ribbon);
		}
	}
}
