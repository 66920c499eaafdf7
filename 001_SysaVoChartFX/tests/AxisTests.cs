/*
 * Unit tests for axis scaling, step choice, label formatting and measuring, sections, the label
 * event and the scroll bar thumb. They run on standalone axes with a blank chart and a fake
 * measurer. CategoryAxisTests builds real charts on forms through CoreTests and checks zooming,
 * paging, inversion and hiding of the X axis, both by the reported scroll view and by pixels read
 * back from painted bitmaps. FixedMeasure is the IGraphicsEx both groups use for layout without a
 * screen.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Runtime.Serialization;
using System.Windows.Forms;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;
using Xunit;

namespace SysaVo.ChartFX.Tests
{
	// The axes are tested on their own: a chart object whose constructor never ran stands in for
	// the owner (only its plain fields are read), and text is measured 7 pixels per character
	// and 10 high, so steps do not depend on the fonts of the machine.
	public class AxisTests
	{
		/// <summary>
		/// Every field is zero or null. Finalization is suppressed so that no finalizer runs on an
		/// object that was never built.
		/// </summary>
		static T Blank<T>()
		{
			T o = (T)FormatterServices.GetUninitializedObject(typeof(T));
			GC.SuppressFinalize(o);
			return o;
		}

		/// <summary>
		/// Shared by every test in the class. Info builds them once, so a field set on the display
		/// info, such as m_rcChart, carries over between tests.
		/// </summary>
		static Chart chart;
		static ChartDisplayInfo displayInfo;

		static ChartDisplayInfo Info()
		{
			if (displayInfo == null)
			{
				chart = Blank<Chart>();
				displayInfo = new ChartDisplayInfo(chart);
			}
			return displayInfo;
		}

		static MarkerPaint Painter()
		{
			// Only m_gx is set; every other painter field stays zero.
			MarkerPaint pm = Blank<MarkerPaint>();
			pm.m_gx = new FixedMeasure();
			return pm;
		}

		static AxisCollection Axes()
		{
			AxisCollection axes = AxisCollection.CreateStandard();
			foreach (Axis axis in axes)
			{
				// Each axis gets a font only because measuring takes one; FixedMeasure ignores it.
				axis.customFont = new Font(FontFamily.GenericSansSerif, 8);
				axis.DisplayInfo = Info();
			}
			return axes;
		}

		/// <summary>
		/// Min and Max are read only after this whole sequence has run.
		/// </summary>
		static void Scan(AxisCollection axes, Axis axis, params double[] values)
		{
			axes.K1();
			foreach (double d in values)
				axis.ExpandRange(d);
			axes.K2(false);
		}

		/// <summary>
		/// Each row gives two data values, whether ForceZeroInScaling stays on, the expected
		/// rounded limits, and the step on a 300-pixel axis. For the third row, 60 units over 20
		/// labels gives 3; for the second, 16 over 20 is 0.8, taken as 1.
		/// </summary>
		[Theory]
		[InlineData(3.7, 96, true, 0, 100, 10)]
		[InlineData(42, 58, false, 42, 58, 1)]
		[InlineData(-58, -42, true, -60, 0, 3)]
		[InlineData(0.012, 0.087, true, 0, 0.09, 0.01)]
		public void AutoScaleRoundsTheDataRangeAndPicksTheStep(double a, double b, bool forceZero, double min, double max, double step)
		{
			AxisCollection axes = Axes();
			Axis y = axes.KB((short)YAxis.Primary);
			// Zero forcing stays on unless the row turns it off.
			if (!forceZero)
				y.style &= ~AxisStyle.ForceZeroInScaling;
			Scan(axes, y, a, b);
			Assert.Equal(min, y.Min, 10);
			Assert.Equal(max, y.Max, 10);

			// 300 pixels give room for 20 labels 15 pixels high (10 and half of it as gap).
			y.CalculateStep(Painter(), 300);
			Assert.Equal(step, y.Step, 10);
			// An automatic step leaves StepBase negative. AStepSetByHandIsKept sets it to 25
			// instead.
			Assert.True(y.StepBase < 0);
		}

		[Fact]
		public void AStepSetByHandIsKept()
		{
			AxisCollection axes = Axes();
			Axis y = axes[0];
			Scan(axes, y, 0, 96);
			// A positive stepBase must come back out of CalculateStep unchanged as the step.
			y.stepBase = 25;
			y.CalculateStep(Painter(), 300);
			Assert.Equal(25, y.Step);
		}

		[Fact]
		public void LogarithmicAxisRoundsToDecades()
		{
			AxisCollection axes = Axes();
			Axis y = axes[0];
			// With base 10 the limits widen to whole powers of ten: 3 falls to 1 and 4500 rises to
			// 10000.
			y.logBase = 10;
			y.style &= ~AxisStyle.ForceZeroInScaling;
			Scan(axes, y, 3, 4500);
			Assert.Equal(1, y.Min, 10);
			Assert.Equal(10000, y.Max, 10);
		}

		[Fact]
		public void DateAxisStepsInCalendarUnitsAndFormatsWithTheCulture()
		{
			AxisCollection axes = Axes();
			Axis y = axes[0];
			y.style &= ~AxisStyle.ForceZeroInScaling;
			// The culture and format are changed while the axis is detached, and it is attached
			// again before the scan.
			y.DisplayInfo = null;
			y.LabelsFormat.Culture = new CultureInfo("de-DE");
			y.LabelsFormat.Format = AxisFormat.Date;
			y.DisplayInfo = Info();
			Scan(axes, y, new DateTime(2024, 1, 1).ToOADate(), new DateTime(2024, 12, 31).ToOADate());

			// 365 days in 20 labels is 18.25 days, which a date axis widens to a month; a number
			// axis would take 20.
			y.CalculateStep(Painter(), 300);
			Assert.Equal(30, y.Step);
			// The German culture writes dates as day.month.year with two-digit day and month.
			Assert.Equal("15.03.2024", y.LabelsFormat.FormatNumber(new DateTime(2024, 3, 15).ToOADate()));

			y.DisplayInfo = null;
			y.LabelsFormat.Format = AxisFormat.Time;
			Assert.Equal("14:30:00", y.LabelsFormat.FormatNumber(new DateTime(2024, 3, 15, 14, 30, 0).ToOADate()));
		}

		[Fact]
		public void NumberAxisOverTheSameRangeStepsByRoundNumbers()
		{
			AxisCollection axes = Axes();
			Axis y = axes[0];
			y.style &= ~AxisStyle.ForceZeroInScaling;
			Scan(axes, y, 0, 365);
			y.minValue = y.scaledMin = 0;
			y.maxValue = y.scaledMax = 365;
			y.CalculateStep(Painter(), 300);
			Assert.Equal(20, y.Step);
		}

		[Fact]
		public void ScalePassMapsEachAxisOntoThePlot()
		{
			AxisCollection axes = Axes();
			Axis y = axes.KB((short)YAxis.Primary);
			Axis y2 = axes.KB((short)YAxis.Secondary);
			y2.Visible = true;
			axes.K1();
			y.ExpandRange(96);
			y2.ExpandRange(950);
			axes.K2(false);
			Info().m_rcChart = new RECT(50, 20, 450, 320);
			axes.UpdateScale(Painter());

			Assert.Equal(170, y.ValueToPixel(50));
			Assert.Equal(170, y2.ValueToPixel(500));
			Assert.Equal(50, y.PixelToValue(170), 10);
			Assert.Equal(20, y.ValueToPixel(100));

			// Eleven labels from 0 to 100, ten apart, with two decimals in the invariant culture.
			y.LabelsFormat.Culture = CultureInfo.InvariantCulture;
			List<string> labels = new List<string>();
			foreach (double v in y.GetStepValues(true))
				labels.Add(y.GetLabelText(null, 0, y.ScaleToValue(v)));
			Assert.Equal(11, labels.Count);
			Assert.Equal("0.00", labels[0]);
			Assert.Equal("50.00", labels[5]);
			Assert.Equal("100.00", labels[10]);
		}

		[Fact]
		public void DateAxisLabelsFallOnMonthEnds()
		{
			AxisCollection axes = Axes();
			Axis y = axes[0];
			y.style &= ~AxisStyle.ForceZeroInScaling;
			y.DisplayInfo = null;
			y.LabelsFormat.Culture = CultureInfo.InvariantCulture;
			y.LabelsFormat.Format = AxisFormat.Date;
			y.DisplayInfo = Info();
			Scan(axes, y, new DateTime(2024, 1, 1).ToOADate(), new DateTime(2024, 12, 31).ToOADate());
			Info().m_rcChart = new RECT(50, 20, 450, 320);
			axes.UpdateScale(Painter());

			List<double> values = new List<double>(y.GetStepValues(true));
			Assert.Equal(new DateTime(2024, 1, 31), DateTime.FromOADate(values[0]));
			Assert.Equal(new DateTime(2024, 2, 29), DateTime.FromOADate(values[1]));
			Assert.Equal("Jan `24", y.GetLabelText(null, 0, values[0]));
			Assert.Equal("Feb", y.GetLabelText(null, 0, values[1]));
		}

		/// <summary>
		/// At 7 pixels a character, "100.00" is 42 wide. The custom format quotes kW as a literal,
		/// so its widest label is "100.0 kW", 56 wide, with a label count of 0. Once text labels
		/// are added, the longest text, "February", sets the width and the count is 2.
		/// </summary>
		[Fact]
		public void LabelsAreMeasuredWithTheCustomFormatOrAsText()
		{
			AxisCollection axes = Axes();
			Axis y = axes[0];
			Scan(axes, y, 0, 96);
			Size size;
			int labels;
			y.MeasureLabels(new FixedMeasure(), false, out size, out labels);
			Assert.Equal(7 * "100.00".Length, size.Width);

			y.DisplayInfo = null;
			y.LabelsFormat.Culture = CultureInfo.InvariantCulture;
			y.LabelsFormat.CustomFormat = "0.0 'kW'";
			y.DisplayInfo = Info();
			y.MeasureLabels(new FixedMeasure(), false, out size, out labels);
			Assert.Equal(7 * "100.0 kW".Length, size.Width);
			Assert.Equal(0, labels);

			y.Label.Add("Jan");
			y.Label.Add("February");
			y.MeasureLabels(new FixedMeasure(), false, out size, out labels);
			Assert.Equal(7 * "February".Length, size.Width);
			Assert.Equal(2, labels);
			Assert.Equal(1, y.labels.avd);
		}

		/// <summary>
		/// Each axis rounds its own data: 2..9.5 gives 0..10, and 200..950 gives 0..1000. The
		/// secondary axis sits on the far side. Item(5) returns null for that index.
		/// </summary>
		[Fact]
		public void SecondaryAxisKeepsItsOwnScaleOnTheFarSide()
		{
			AxisCollection axes = Axes();
			Axis y = axes.KB((short)YAxis.Primary);
			Axis y2 = axes.KB((short)YAxis.Secondary);
			axes.K1();
			y.ExpandRange(2);
			y.ExpandRange(9.5);
			y2.ExpandRange(200);
			y2.ExpandRange(950);
			axes.K2(false);

			Assert.Equal(new double[] { 0, 10 }, new[] { y.Min, y.Max });
			Assert.Equal(new double[] { 0, 1000 }, new[] { y2.Min, y2.Max });
			Assert.Equal(YAxis.Secondary, y2.AxisPos);
			Assert.Equal(AxisPosition.Far, y2.Position);
			Assert.Equal(AxisPosition.Default, y.Position);
			Assert.False(axes[(int)AxisItem.AxisX].isYAxis);
			Assert.Null(axes.Item(5));
		}

		/// <summary>
		/// A section covering 10..20 is found for 15 but not for 5 or 25. The match also binds the
		/// section to the axis and leaves the tick passed by ref at Outside.
		/// </summary>
		[Fact]
		public void ASectionAppliesBetweenFromAndTo()
		{
			AxisCollection axes = Axes();
			Axis y = axes[0];
			AxisSection section = new AxisSection();
			section.fromValue = 10;
			section.toValue = 20;
			AxisSectionCollection sections = new AxisSectionCollection(y);
			sections.items.Add(section);
			sections.ResetState(y, false);

			MarkerPaint pm = Painter();
			Font font = y.customFont;
			DrawText text = null;
			bool interlaced = false;
			Pen pen = null;
			TickMark tick = TickMark.Outside;
			Color tickColor = Color.Empty;
			Assert.Null(sections.FindSectionForValue(pm, false, 5, ref font, ref text, ref interlaced, ref pen, ref tick, ref tickColor));
			Assert.Same(section, sections.FindSectionForValue(pm, false, 15, ref font, ref text, ref interlaced, ref pen, ref tick, ref tickColor));
			Assert.Same(y, section.Axis);
			Assert.Equal(TickMark.Outside, tick);
			Assert.Null(sections.FindSectionForValue(pm, false, 25, ref font, ref text, ref interlaced, ref pen, ref tick, ref tickColor));
		}

		[Fact]
		public void AxisLabelEventChangesTheLabelOnlyWhenNotifyIsSet()
		{
			AxisCollection axes = Axes();
			Axis y = axes[0];
			// The handler goes on the shared blank chart, so it is removed in finally to keep it
			// out of other tests. Without the Notify style, the label passes through untouched.
			chart.GetAxisLabel += Rename;
			try
			{
				Assert.Equal("5", y.GetAxisLabel("5"));
				y.style |= AxisStyle.Notify;
				Assert.Equal("five", y.GetAxisLabel("5"));
			}
			finally
			{
				chart.GetAxisLabel -= Rename;
			}
		}

		static void Rename(object sender, AxisLabelEventArgs e)
		{
			if (e.Label == "5")
				e.Label = "five";
		}

		static Rectangle Thumb(ScrollBarState bar)
		{
			// The thumb rectangle is private, so it is read by reflection.
			return (Rectangle)typeof(ScrollBarState).GetField("m_dragRect", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(bar);
		}

		/// <summary>
		/// On a 100-pixel bar the track is 97 pixels long. A quarter of it gives a thumb 24 wide
		/// starting at x 1, so the middle is at 13 and 73 pixels are free. Dragging by those 73
		/// pixels reaches the end position 8, and the thumb's right edge then sits at 98. A press
		/// at x 2 lies off the thumb: its offset is 2 - 1 - 12 = -11, and -11 × 8 / 73 rounds to
		/// -1, which is clamped to 0.
		/// </summary>
		[Fact]
		public void DraggingTheThumbOverTheFreeTrackScrollsToTheEnd()
		{
			ScrollBarState bar = new ScrollBarState();
			Rectangle rc = new Rectangle(0, 0, 100, 8);
			bar.Attach(new FixedMeasure(), ScrollBarState.ScrollBarFlags.Horizontal, Color.White, Color.Black, ref rc, 0.25, 0, 8);
			Rectangle thumb = Thumb(bar);
			int middle = thumb.X + thumb.Width / 2;
			bar.BeginTrack(middle, 4);
			Assert.True(bar.IsDirty());
			Assert.True(bar.MoveTo(middle + rc.Width - 3 - thumb.Width, 4));
			Assert.Equal(8, bar.Position);

			bar.Attach(new FixedMeasure(), ScrollBarState.ScrollBarFlags.Horizontal, Color.White, Color.Black, ref rc, 0.25, bar.Position, 8);
			Assert.Equal(rc.Right - 2, Thumb(bar).Right);

			// A press beside the thumb moves it there first.
			bar.BeginTrack(2, 4);
			Assert.Equal(0, bar.Position);
		}
	}

	/// <summary>The X axis of a chart of seven bars 1..7 (P1..P7) on a form: zoom, scroll, inversion, hiding.</summary>
	[Collection("Chart licence")]
	public class CategoryAxisTests
	{
		static Chart SevenBars(Form form)
		{
			// Point n has value n, so P7 is the only bar that reaches 6.5.
			return CoreTests.ChartOnForm(form, 1, 2, 3, 4, 5, 6, 7);
		}

		static double[] View(Chart chart)
		{
			double min, max;
			// Painted first so that the scroll view reflects the latest zoom.
			CoreTests.PaintPanel(chart);
			chart.AxisX.GetScrollView(out min, out max);
			return new[] { min, max };
		}

		[Fact]
		public void ZoomingToTheReportedViewKeepsIt()
		{
			using (Form form = new Form())
			{
				Chart chart = SevenBars(form);
				chart.AxisX.Zoom(2.2, 4.8);
				double[] view = View(chart);
				// Zooming to exactly the reported view must not move it again.
				chart.AxisX.Zoom(view[0], view[1]);
				Assert.Equal(view, View(chart));
			}
		}

		/// <summary>Whole limits name the categories shown whole (as ZoomToTrackRect hands them), others the slots they reach.</summary>
		[Fact]
		public void ZoomingToCategoriesShowsTheirWholeSlots()
		{
			using (Form form = new Form())
			{
				Chart chart = SevenBars(form);
				chart.AxisX.Zoom(2, 3);
				Assert.Equal(new[] { 1.5, 3.5 }, View(chart));
				// Categories sit on whole numbers, each with a slot of ±0.5. 2.2 falls in P2's
				// slot and 4.8 in P5's, so the view widens to 1.5..5.5.
				chart.AxisX.Zoom(2.2, 4.8);
				Assert.Equal(new[] { 1.5, 5.5 }, View(chart));
			}
		}

		[Fact]
		public void AZoomBeforeTheFirstLayoutIsKept()
		{
			using (Chart chart = CoreTests.NewChart())
			{
				CoreTests.PutData(chart, new[] { new[] { 1.0, 2, 3, 4, 5, 6, 7 } });
				chart.LegendBoxVisible = true;
				chart.AxisX.Zoom(1.5, 3.5);
				// the first export, its values legend too (drawn before the scale pass), as the next
				System.IO.MemoryStream first = new System.IO.MemoryStream(), next = new System.IO.MemoryStream();
				chart.Export(FileFormat.Bitmap, first);
				chart.Export(FileFormat.Bitmap, next);
				// The bytes must match, so the first export, made before any layout, already
				// honors the zoom.
				Assert.Equal(next.ToArray(), first.ToArray());
				Assert.Equal(new[] { 1.5, 3.5 }, View(chart));
			}
		}

		[Fact]
		public void PageDownFromAZoomedViewShowsTheNextPointsInView()
		{
			using (Form form = new Form())
			{
				Chart chart = SevenBars(form);
				chart.AxisX.Zoom(0.5, 3.5);
				Assert.Equal(new[] { 0.5, 3.5 }, View(chart));
				// OnKeyDown is protected and is called by reflection. A three-slot view pages by
				// its own width, from 0.5..3.5 to 3.5..6.5.
				typeof(Chart).GetMethod("OnKeyDown", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
					.Invoke(chart, new object[] { new KeyEventArgs(Keys.PageDown) });
				Assert.Equal(new[] { 3.5, 6.5 }, View(chart));
			}
		}

		/// <summary>
		/// Only the highest bar in view reaches dValue (P7 6.5 of all seven): a bar there shows in
		/// which of the nSlots slots it stands.
		/// </summary>
		static bool HighestInSlot(Chart chart, double dValue, int slot, int nSlots)
		{
			Bitmap bmp = CoreTests.PaintPanel(chart);
			Rectangle plot = (Rectangle) chart.acx.m_rcChart;
			// Reads the pixel at the centre of slot s of n, plot.Left + plot.Width × (2s + 1) /
			// (2n); slot 6 of 7 is at 13/14 of the width. Only RGB is compared, with alpha masked
			// off.
			Color c = bmp.GetPixel(plot.Left + plot.Width * (2 * slot + 1) / (2 * nSlots), chart.AxisY.ValueToPixel(dValue));
			return (c.ToArgb() & 0xFFFFFF) == (chart.acd.SeriesColor(0).ToArgb() & 0xFFFFFF);
		}

		[Fact]
		public void AnInvertedCategoryAxisShowsTheCategoriesFromRightToLeftAndTurnsBack()
		{
			using (Form form = new Form())
			{
				Chart chart = SevenBars(form);
				chart.AxisX.Inverted = true;
				// Inverted, P7 stands in the leftmost slot; turned back, it returns to slot 6.
				Assert.True(HighestInSlot(chart, 6.5, 0, 7));
				chart.AxisX.Inverted = false;
				Assert.True(HighestInSlot(chart, 6.5, 6, 7));
			}
		}

		[Fact]
		public void AHiddenAxisStillPlacesThePointsOverThePlot()
		{
			using (Chart chart = CoreTests.NewChart())
			{
				CoreTests.PutData(chart, new[] { new[] { 1.0, 2, 3, 4, 5, 6, 7 } });
				chart.Gallery = Gallery.Bar;
				chart.AxisX.Visible = false;
				Assert.True(HighestInSlot(chart, 6.5, 6, 7));
				// and zoomed, though hidden from the start it has measured no labels
				chart.AxisX.Zoom(2.5, 5.5);
				Assert.Equal(new[] { 2.5, 5.5 }, View(chart));
			}
		}

		/// <summary>Zoomed to P3..P5, the view turns with the axis: P5 on the left, then back on the right.</summary>
		[Fact]
		public void AZoomedViewTurnsWithTheAxis()
		{
			using (Form form = new Form())
			{
				Chart chart = SevenBars(form);
				chart.AxisX.Zoom(2.5, 5.5);
				chart.AxisX.Inverted = true;
				Assert.True(HighestInSlot(chart, 4.5, 0, 3));
				chart.AxisX.Inverted = false;
				Assert.True(HighestInSlot(chart, 4.5, 2, 3));
			}
		}

		/// <summary>Zoomed to P3..P5 and turned either way, the tip at the plot's right, before the next paint too, names P3, then P5.</summary>
		[Fact]
		public void TheTipRightAfterTurningAZoomedAxisNamesThePointThere()
		{
			using (Form form = new Form())
			{
				Chart chart = SevenBars(form);
				chart.AxisX.Zoom(3, 5);
				CoreTests.PaintPanel(chart);
				Rectangle plot = (Rectangle) chart.acx.m_rcChart;
				// Zoom(3, 5) shows three whole slots, so 5/6 of the width is the centre of the
				// rightmost one. Height 0.7 lies inside every bar, since all values are at least
				// 1.
				Point p = new Point(plot.Left + plot.Width * 5 / 6, chart.AxisY.ValueToPixel(0.7));
				string tip = null;
				chart.AxisX.Inverted = true;
				Assert.True(((IHitTester) chart.aek).HitTest2(p, ref tip));
				Assert.Equal("3.00", tip);
				CoreTests.PaintPanel(chart);
				chart.AxisX.Inverted = false;
				Assert.True(((IHitTester) chart.aek).HitTest2(p, ref tip));
				Assert.Equal("5.00", tip);
			}
		}

		/// <summary>An inverted axis's limits, given higher first right after Inverted is set, zoom in.</summary>
		[Fact]
		public void ZoomingRightAfterInvertingTheAxisZoomsIn()
		{
			using (Form form = new Form())
			{
				Chart chart = SevenBars(form);
				chart.AxisX.Inverted = true;
				chart.AxisX.Zoom(5.5, 2.5);
				Assert.Equal(new[] { 2.5, 5.5 }, View(chart));
			}
		}

		/// <summary>The values legend lists the points in view from P3 also on an inverted axis.</summary>
		[Fact]
		public void TheValuesLegendOfAnInvertedZoomedAxisListsThePointsInView()
		{
			using (Form form = new Form())
			{
				Chart chart = SevenBars(form);
				chart.AxisX.Inverted = true;
				CoreTests.PaintPanel(chart);
				chart.AxisX.Zoom(5.5, 2.5);
				chart.LegendBoxVisible = true;
				CoreTests.PaintPanel(chart);
				// ScrollPos is zero-based, so 2 is P3, the first point in view.
				Assert.Equal(2, chart.LegendBoxObj.ScrollPos);
			}
		}

		/// <summary>
		/// Zoomed to P3..P5, a values legend listed in reverse (ShowIndividual) starts at P5, the last
		/// point in view; it started at P7, the scroll position counted twice.
		/// </summary>
		[Fact]
		public void AReversedValuesLegendOfAZoomedAxisStartsAtTheLastPointInView()
		{
			using (Form form = new Form())
			{
				Chart chart = SevenBars(form);
				chart.AxisX.Zoom(2.5, 5.5);
				chart.LegendBoxVisible = true;
				chart.LegendBoxObj.Flags |= LegendBoxFlag.ShowIndividual;
				CoreTests.PaintPanel(chart);
				Control bar = (Control) chart.LegendBoxObj.BarHost.Control;
				// The legend bar's OnPaint is protected and is called by reflection into an
				// off-screen bitmap.
				using (Bitmap bmp = new Bitmap(bar.Width, bar.Height))
				using (Graphics g = Graphics.FromImage(bmp))
					typeof(Control).GetMethod("OnPaint", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
						.Invoke(bar, new object[] { new PaintEventArgs(g, bar.ClientRectangle) });
				// the topmost entry names its point
				Rectangle r = chart.LegendBoxObj.BarHost.PaintRectangle;
				HighlightEventArgs e = new HighlightEventArgs();
				// Walks down the middle column until a row reports a highlight. e.Point is
				// zero-based, so 4 is P5.
				int y = r.Top;
				while (y < r.Bottom && !((IHighlightSource) chart.LegendBoxObj).IsHighlight(new Point(r.Left + r.Width / 2, y), e))
					y++;
				Assert.Equal(4, e.Point);
			}
		}
	}

	/// <summary>
	/// Every drawing call does nothing, so only layout and scaling arithmetic is exercised.
	/// </summary>
	sealed class FixedMeasure : IGraphicsEx
	{
		public SmoothFlags Smooth { get; set; }
		public Graphics Graphics { get; set; }
		public object CurrentObject { get; set; }
		public GraphicsExCaps Caps { get; set; }
		public Region Clip { get; set; }
		/// <summary>
		/// A null string measures as empty: width 0, height still 10.
		/// </summary>
		public SizeF MeasureString(string s, Font font) { return new SizeF(7 * (s ?? "").Length, 10); }
		public int GetFontHeight(Font font) { return 10; }
		public void Dispose() { }
		public void FillRectangle(Brush b, Rectangle r) { }
		public void FillRectangle(SolidBrush b, Rectangle r) { }
		public void FillRectangle(Brush b, int x, int y, int w, int h) { }
		public void FillRectangle(HatchBrush b, int x, int y, int w, int h) { }
		public void FillRectangle(LinearGradientBrush b, int x, int y, int w, int h) { }
		public void DrawImage(Image i, Rectangle r) { }
		public void DrawImage(Image i, int x, int y) { }
		public void DrawImage(Image i, Rectangle r, int a, int b, int c, int d, GraphicsUnit u, System.Drawing.Imaging.ImageAttributes ia) { }
		public void DrawImage(Image i, RectangleF r) { }
		public void FillEllipse(PathGradientBrush b, int x, int y, int w, int h) { }
		public void FillEllipse(Brush b, int x, int y, int w, int h) { }
		public void DrawString(string s, Font f, Brush b, Rectangle r, StringFormat sf) { }
		public void DrawString(string s, Font f, Brush b, int x, int y, StringFormat sf) { }
		public void FillPolygon(Brush b, Point[] p) { }
		public void FillPolygon(LinearGradientBrush b, Point[] p) { }
		public void DrawLine(Pen p, int x1, int y1, int x2, int y2) { }
		public void DrawPolygon(Pen p, Point[] pts) { }
		public void DrawRectangle(Pen p, int x, int y, int w, int h) { }
		public void DrawEllipse(Pen p, int x, int y, int w, int h) { }
		public void FillPath(Brush b, GraphicsPath p) { }
		public void DrawPath(Pen p, GraphicsPath path) { }
		public void DrawArc(Pen p, int x, int y, int w, int h, double a, double b) { }
		public void DrawArc(Pen p, int x, int y, int w, int h, float a, double b) { }
		public void DrawArc(Pen p, int x, int y, int w, int h, int a, int b) { }
	}
}
