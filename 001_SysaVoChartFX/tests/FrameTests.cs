/*
 * Test doubles, plus tests for frame layout, border drawing, the data editor grid and title
 * docking. GraphicsOnly hands out a real Graphics and answers MeasureString, while each of its
 * drawing members throws, so the border and editor code under test must draw through the Graphics
 * property. FrameHost stands in for the chart inside a ContainerFrame and records the rectangle
 * that layout leaves it; FixedBarClient reports a fixed best size. The frame tests dock such bars
 * around a 400x300 host, call RecalcLayout and compare bar bounds with the host's client area. The
 * border tests paint onto a magenta bitmap, so pixels the border leaves untouched stay visible.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Borders;
using SysaVo.ChartFX.Extensions;
using Xunit;

namespace SysaVo.ChartFX.Tests
{
	/// <summary>Only Graphics is used by the adornments; every other member is out of reach.</summary>
	sealed class GraphicsOnly : IGraphicsEx
	{
		/// <summary>
		/// Dispose does nothing, so the wrapped Graphics stays owned by the caller's using block.
		/// </summary>
		public GraphicsOnly(Graphics g) { Graphics = g; }
		public Graphics Graphics { get; set; }
		public SmoothFlags Smooth { get; set; }
		public object CurrentObject { get; set; }
		public GraphicsExCaps Caps { get; set; }
		public Region Clip { get; set; }
		public void FillRectangle(Brush p0, Rectangle p1) { throw new NotSupportedException(); }
		public void FillRectangle(SolidBrush p0, Rectangle p1) { throw new NotSupportedException(); }
		public void FillRectangle(Brush p0, int p1, int p2, int p3, int p4) { throw new NotSupportedException(); }
		public void FillRectangle(HatchBrush p0, int p1, int p2, int p3, int p4) { throw new NotSupportedException(); }
		public void FillRectangle(LinearGradientBrush p0, int p1, int p2, int p3, int p4) { throw new NotSupportedException(); }
		public void DrawImage(Image p0, Rectangle p1) { throw new NotSupportedException(); }
		public void DrawImage(Image p0, int p1, int p2) { throw new NotSupportedException(); }
		public void DrawImage(Image p0, Rectangle p1, int p2, int p3, int p4, int p5, GraphicsUnit p6, System.Drawing.Imaging.ImageAttributes p7) { throw new NotSupportedException(); }
		public void DrawImage(Image p0, RectangleF p1) { throw new NotSupportedException(); }
		/// <summary>
		/// The only drawing-side member that works, because layout measures text through the
		/// wrapper.
		/// </summary>
		public SizeF MeasureString(string p0, Font p1) { return Graphics.MeasureString(p0, p1); }
		public int GetFontHeight(Font p0) { throw new NotSupportedException(); }
		public void Dispose() { }
		public void FillEllipse(PathGradientBrush p0, int p1, int p2, int p3, int p4) { throw new NotSupportedException(); }
		public void FillEllipse(Brush p0, int p1, int p2, int p3, int p4) { throw new NotSupportedException(); }
		public void DrawString(string p0, Font p1, Brush p2, Rectangle p3, StringFormat p4) { throw new NotSupportedException(); }
		public void DrawString(string p0, Font p1, Brush p2, int p3, int p4, StringFormat p5) { throw new NotSupportedException(); }
		public void FillPolygon(Brush p0, Point[] p1) { throw new NotSupportedException(); }
		public void FillPolygon(LinearGradientBrush p0, Point[] p1) { throw new NotSupportedException(); }
		public void DrawLine(Pen p0, int p1, int p2, int p3, int p4) { throw new NotSupportedException(); }
		public void DrawPolygon(Pen p0, Point[] p1) { throw new NotSupportedException(); }
		public void DrawRectangle(Pen p0, int p1, int p2, int p3, int p4) { throw new NotSupportedException(); }
		public void DrawEllipse(Pen p0, int p1, int p2, int p3, int p4) { throw new NotSupportedException(); }
		public void FillPath(Brush p0, GraphicsPath p1) { throw new NotSupportedException(); }
		public void DrawPath(Pen p0, GraphicsPath p1) { throw new NotSupportedException(); }
		public void DrawArc(Pen p0, int p1, int p2, int p3, int p4, double p5, double p6) { throw new NotSupportedException(); }
		public void DrawArc(Pen p0, int p1, int p2, int p3, int p4, float p5, double p6) { throw new NotSupportedException(); }
		public void DrawArc(Pen p0, int p1, int p2, int p3, int p4, int p5, int p6) { throw new NotSupportedException(); }
	}

	/// <summary>The chart's place in the frame: a container that records what the layout leaves it.</summary>
	sealed class FrameHost : ContainerControl, IFrameClient, IAdornmentHost
	{
		/// <summary>
		/// Written by LayoutClient for every state except Begin, so after RecalcLayout it holds the
		/// rectangle the bars left over.
		/// </summary>
		public Rectangle ClientArea;
		/// <summary>
		/// Gives the adornment a white back colour for the frame.
		/// </summary>
		public void GetAdornmentInfo(ref AdornmentInfo info) { info.clrBack = Color.White; }
		public void LayoutClient(BarLayoutEventArgs e, LayoutClientState state) { if (state != LayoutClientState.Begin) ClientArea = e.m_rect; }
		public IBar CreateKnownBar(int id) { return null; }
		public void PaintClient(PaintBar pb, IGraphicsEx gx, ref Rectangle r) { }
		public IDisplayInfo DisplayInfo { get; set; }
		void IAdornmentHost.RecalcLayout(bool repaint) { }
		void IAdornmentHost.PaintBackground(ref PaintInfo pi, ref Rectangle r, ToolBorder border) { }
	}

	/// <summary>A bar client that wants a fixed size.</summary>
	sealed class FixedBarClient : IBarClient
	{
		public Size Best;
		public Docked Docked { get; set; }
		public bool AutoSize { get; set; }
		/// <summary>
		/// Answers only BestSize, by writing Best into the event argument; every event returns 0.
		/// </summary>
		public int BarEvent(BarEvent be, object arg)
		{
			if (be == SysaVo.ChartFX.Base.BarEvent.BestSize)
				((BarBestSize) arg).size = Best;
			return 0;
		}
		public bool PaintClient(PaintBar fl, ref PaintInfo pi) { return true; }
		public bool ShowToolTips() { return false; }
		public bool GetToolTipText(Point pt, ref string stText) { return false; }
		/// <summary>
		/// Every point tests as a hit on the client itself.
		/// </summary>
		public object HitTest(bool bMoving, int xTest, int yTest, ref object oConfig, ref HitType htReturn) { return this; }
		public void GetCompactDisplay(IGraphicsEx gx, Docked wDockPos, ref Rectangle rect, ref Size sizeBorder, ref Size sizeTitle) { }
		public int Width { get; set; }
		public int Height { get; set; }
		public bool Visible { get; set; }
		public void Invalidate() { }
		public IBarImpl Bar { get { return null; } }
		public Color BackColor { get; set; }
	}

	public class FrameLayoutTests
	{
		/// <summary>
		/// Wraps a FixedBarClient in an auto-sized BarControl docked on the given side, adds it to
		/// the frame and makes it visible through IBarClient.
		/// </summary>
		static BarControl Dock(ContainerFrame frame, Docked side, Size best)
		{
			BarControl bar = new BarControl(new FixedBarClient { Best = best });
			bar.State.AutoSize = true;
			bar.State.Dock = side;
			frame.Add(bar, true, false);
			((IBarClient) bar).Visible = true;
			return bar;
		}

		static ContainerFrame MakeFrame(FrameHost host)
		{
			// The host is sized before the frame is built over it, and every frame test lays out
			// within 400x300.
			host.Size = new Size(400, 300);
			ContainerFrame frame = new ContainerFrame(host);
			// The Shadow flag is set for every test, and the default-border test still gets the
			// whole 400x300 as its client area.
			frame.frameFlags |= RenderFlags.Shadow;
			return frame;
		}

		[Fact]
		public void DockedBarsShrinkThePlotOnTheirSide()
		{
			using (FrameHost host = new FrameHost())
			{
				ContainerFrame frame = MakeFrame(host);
				BarControl top = Dock(frame, Docked.Top, new Size(50, 30));
				BarControl right = Dock(frame, Docked.Right, new Size(80, 20));
				BarControl bottom = Dock(frame, Docked.Bottom, new Size(60, 25));
				// Bars take room in the order they were added: top spans the full width 400 at
				// height 30; right then gets x = 400 - 80 = 320 and the remaining height 300 - 30
				// = 270; bottom gets the remaining width 320 at y = 300 - 25 = 275; the plot keeps
				// 275 - 30 = 245 rows.
				frame.RecalcLayout(null, LayoutFlag.None);

				Assert.Equal(new Rectangle(0, 0, 400, 30), top.Bounds);
				Assert.Equal(new Rectangle(320, 30, 80, 270), right.Bounds);
				Assert.Equal(new Rectangle(0, 275, 320, 25), bottom.Bounds);
				Assert.Equal(new Rectangle(0, 30, 320, 245), host.ClientArea);
				Assert.Equal(new Size(320, 245), frame.mainRect.Size);
			}
		}

		[Fact]
		public void HiddenBarsAndHandSizedBarsFollowTheirState()
		{
			using (FrameHost host = new FrameHost())
			{
				ContainerFrame frame = MakeFrame(host);
				BarControl left = Dock(frame, Docked.Left, new Size(70, 10));
				// The hand-set extent of 40 overrides the client's best width of 70.
				left.SetExtent(40, true);
				BarControl hidden = Dock(frame, Docked.Top, new Size(10, 50));
				((IBarClient) hidden).Visible = false;
				frame.RecalcLayout(null, LayoutFlag.None);

				Assert.Equal(new Rectangle(0, 0, 40, 300), left.Bounds);
				Assert.Equal(new Rectangle(40, 0, 360, 300), host.ClientArea);
			}
		}

		[Fact]
		public void CombinedDockValuesDockByTheirSideBits()
		{
			using (FrameHost host = new FrameHost())
			{
				ContainerFrame frame = MakeFrame(host);
				// the program's centred bottom legend, and the legend's own default (right)
				BarControl bottom = Dock(frame, Docked.Bottom | Docked.HCenter, new Size(50, 20));
				BarControl legend = Dock(frame, Docked.Top | Docked.Right | Docked.Limits, new Size(90, 40));
				// The bottom bar takes the full width at y = 300 - 20 = 280; the value carrying
				// both Top and Right bits docks on the right at x = 400 - 90 = 310, and only above
				// the bottom bar, which was added first.
				frame.RecalcLayout(null, LayoutFlag.None);

				Assert.Equal(new Rectangle(0, 280, 400, 20), bottom.Bounds);
				Assert.Equal(new Rectangle(310, 0, 90, 280), legend.Bounds);
				Assert.Equal(new Rectangle(0, 0, 310, 280), host.ClientArea);
			}
		}

		[Fact]
		public void AFlatBorderIsReservedAroundBarsAndPlot()
		{
			using (FrameHost host = new FrameHost())
			{
				ContainerFrame frame = MakeFrame(host);
				BarControl top = Dock(frame, Docked.Top, new Size(50, 30));
				frame.Adornment = new ImageBorder(ImageBorderType.DragBeveled);
				// The bevelled image border reserves 10 pixels on each side: the top bar sits at
				// (10, 10) with width 400 - 20 = 380, and the plot starts below it at y 40 with
				// height 300 - 10 - 40 = 250.
				frame.RecalcLayout(null, LayoutFlag.None);

				Assert.Equal(new Rectangle(10, 10, 380, 30), top.Bounds);
				Assert.Equal(new Rectangle(10, 40, 380, 250), host.ClientArea);
				Assert.True(((IFrame) frame).FullBorder);
			}
		}

		[Fact]
		public void TheDefaultBorderIsLeftToThePlot()
		{
			using (FrameHost host = new FrameHost())
			{
				ContainerFrame frame = MakeFrame(host);
				// With no adornment set, the frame uses a DefaultBorder that reserves nothing, so
				// the plot gets the whole host.
				frame.RecalcLayout(null, LayoutFlag.None);

				Assert.IsType<DefaultBorder>(frame.Adornment);
				Assert.False(((IFrame) frame).FullBorder);
				Assert.Equal(new Rectangle(0, 0, 400, 300), host.ClientArea);
			}
		}
	}

	public class BorderDrawingTests
	{
		static Rectangle DrawInto(Bitmap bmp, IAdornment adornment, Color back)
		{
			using (Graphics g = Graphics.FromImage(bmp))
			{
				// Magenta marks pixels the adornment did not touch; r is passed by ref and comes
				// back as the inner rectangle.
				g.Clear(Color.Magenta);
				Rectangle r = new Rectangle(0, 0, bmp.Width, bmp.Height);
				AdornmentInfo info = new AdornmentInfo();
				info.clrBack = back;
				PaintInfo pi = new PaintInfo();
				// Passing GraphicsOnly makes the draw throw if the adornment uses any wrapper
				// drawing member instead of the Graphics itself.
				adornment.Draw(AdornmentItem.Complete, new GraphicsOnly(g), ref r, ref info, ref pi);
				return r;
			}
		}

		[Fact]
		public void ImageBorderDrawsABevelledFrameAndFillsTheInside()
		{
			using (Bitmap bmp = new Bitmap(120, 80))
			{
				ImageBorder border = new ImageBorder(ImageBorderType.DragBeveled);
				border.Color = Color.FromArgb(200, 200, 200);
				Rectangle inner = DrawInto(bmp, border, Color.White);

				// A 120x80 bitmap less a 10-pixel band on each side gives the inner (10, 10, 100,
				// 60); pixel (60, 40) lies inside it and is filled with the white back colour.
				Assert.Equal(new Rectangle(10, 10, 100, 60), inner);
				Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(60, 40).ToArgb());
				// band, outer highlight (top left) and outer shadow (bottom right)
				Assert.Equal(border.Color.ToArgb(), bmp.GetPixel(5, 40).ToArgb());
				// Columns 0 and 119 are the outermost edge of the frame, on its left and right
				// sides.
				Color outerTopLeft = bmp.GetPixel(0, 40), outerBottomRight = bmp.GetPixel(119, 40);
				Assert.True(outerTopLeft.GetBrightness() > border.Color.GetBrightness());
				Assert.True(outerBottomRight.GetBrightness() < border.Color.GetBrightness());
				// the drag grip marks the middle of the top band, not its ends
				Assert.NotEqual(border.Color.ToArgb(), Row(bmp, 4, 40, 80));
				// Pixel (20, 4) lies in the top band, away from the grip, and shows the plain band
				// colour that Row uses as its reference.
				Assert.Equal(border.Color.ToArgb(), bmp.GetPixel(20, 4).ToArgb());
			}
		}

		static int Row(Bitmap bmp, int y, int x0, int x1)
		{
			// Returns the first colour on row y, between x0 and x1 - 1, that differs from pixel
			// (20, 4); if none differs, it returns the reference colour itself.
			for (int x = x0; x < x1; x++)
				if (bmp.GetPixel(x, y).ToArgb() != bmp.GetPixel(20, 4).ToArgb())
					return bmp.GetPixel(x, y).ToArgb();
			return bmp.GetPixel(20, 4).ToArgb();
		}

		[Fact]
		public void DefaultBorderDrawsOneLineAndSparesTheBackOnRequest()
		{
			using (Bitmap bmp = new Bitmap(50, 40))
			{
				DefaultBorder border = new DefaultBorder();
				border.Color = Color.Blue;
				Rectangle inner = DrawInto(bmp, border, Color.Transparent);

				// One line of one pixel on each side: a 50x40 bitmap gives the inner (1, 1, 48,
				// 38), and its corner pixels (0, 20) and (49, 39) are blue.
				Assert.Equal(new Rectangle(1, 1, 48, 38), inner);
				Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(0, 20).ToArgb());
				Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(49, 39).ToArgb());
				// a transparent back leaves what was there
				Assert.Equal(Color.Magenta.ToArgb(), bmp.GetPixel(25, 20).ToArgb());
			}
		}
	}

	[Collection("Chart licence")]
	public class DataEditorTests
	{
		static DataEditor Attach(ChartCore chart)
		{
			// The de-DE culture writes and reads a comma as the decimal mark, hence "4,5" and
			// "7,25" below.
			chart.acr = new System.Globalization.CultureInfo("de-DE");
			chart.abp = new SeriesData(chart);
			chart.abp.Series = 2;
			chart.abp.Points = 3;
			// Six values for two series of three points; (1, 0) shows 4.5 at index 3 and (1, 1)
			// shows the empty value at index 4, as an empty string.
			chart.abp.Values = new DataArray(chart.abp, DataAccessMode.AnyPtY, new double[] { 1, 2, 3, 4.5, SeriesData.EmptyValue, 6 });
			DataEditor editor = new DataEditor();
			BarControl bar = new BarControl(editor);
			// Hooks the editor to a new frame over the chart before it is painted or asked for
			// cells.
			editor.BarEvent(BarEvent.AddToFrame, new ContainerFrame(chart));
			return editor;
		}

		static void Paint(DataEditor editor, Rectangle r)
		{
			// The bitmap reaches r.Right by r.Bottom, so a rectangle offset to (5, 5) fits inside
			// it.
			using (Bitmap bmp = new Bitmap(r.Right, r.Bottom))
			using (Graphics g = Graphics.FromImage(bmp))
			{
				PaintInfo pi = new PaintInfo();
				pi.gx = new GraphicsOnly(g);
				pi.rClient = r;
				editor.PaintClient(PaintBar.Paint, ref pi);
			}
		}

		[Fact]
		public void TheGridShowsTheChartValuesAndMapsClicksToCells()
		{
			using (ChartCore chart = new ChartCore())
			{
				DataEditor editor = Attach(chart);
				Paint(editor, new Rectangle(5, 5, 300, 80));
				int rowHeight = Control.DefaultFont.Height + 4;

				Assert.Equal("4,5", editor.GetText(1, 0));
				Assert.Equal("", editor.GetText(1, 1));
				int s, p;
				// Measured from the grid origin (5, 5), x steps over the 64-pixel series column
				// and two 60-pixel point columns, landing 3 pixels into point 2; y steps over the
				// header row and the row of series 0, landing in series 1.
				Assert.True(editor.GetCell(5 + 64 + 2 * 60 + 3, 5 + 2 * rowHeight + 2, out s, out p));
				Assert.Equal(1, s);
				Assert.Equal(2, p);
				// header row and series column are no cells; neither is a point past the last
				Assert.False(editor.GetCell(5 + 64 + 3, 5 + 2, out s, out p));
				// Inside the series column.
				Assert.False(editor.GetCell(5 + 10, 5 + rowHeight + 2, out s, out p));
				// Column index 3, past the third and last point.
				Assert.False(editor.GetCell(5 + 64 + 3 * 60 + 3, 5 + rowHeight + 2, out s, out p));

				// After scrolling by one, the first point column shows point 1.
				editor.ScrollPosition = 1;
				Assert.True(editor.GetCell(5 + 64 + 3, 5 + rowHeight + 2, out s, out p));
				Assert.Equal(1, p);
			}
		}

		[Fact]
		public void TheBestSizeGrowsWithTheSeriesAndTakesTheWholeWidth()
		{
			using (ChartCore chart = new ChartCore())
			{
				DataEditor editor = Attach(chart);
				BarBestSize bbs = new BarBestSize { sizeAvail = new Size(400, 300), nDockPos = Docked.Bottom };
				editor.BarEvent(BarEvent.BestSize, bbs);
				int rowHeight = Control.DefaultFont.Height + 4;
				// Docked at the bottom, the editor takes the whole 400 available, and three rows
				// (the header and two series) plus one pixel: 3 * rowHeight + 1.
				Assert.Equal(new Size(400, 3 * rowHeight + 1), bbs.size);
			}
		}

		internal class DataWatch : IExtensionX, IDataX
		{
			internal int Changes;
			internal DataAccessMode Channels;
			public void Attach(IContainerX chart) { }
			public void InitializeCommands(object commands) { }
			/// <summary>
			/// Counts each call and collects the channels reported; it returns false every time.
			/// </summary>
			public bool DataChanged(DataAccessMode channel) { Changes++; Channels |= channel; return false; }
		}

		/// <summary>An edit goes the way of OpenData/CloseData, so a caller's data extension hears of it.</summary>
		[Fact]
		public void AnEditedValueReachesTheChartValuesAndADataExtension()
		{
			using (Chart chart = CoreTests.NewChart())
			{
				chart.OpenData(DataAccessMode.Values, 2, 3);
				chart.CloseData(DataAccessMode.Values);
				DataWatch watch = new DataWatch();
				chart.Extensions.Add(watch);
				((ChartCore) chart).DataEditor = true;
				chart.acr = new System.Globalization.CultureInfo("de-DE");
				// "7,25" parses under de-DE as 7.25 and lands at series 1, point 2; the data
				// extension is told once.
				Assert.True(chart.adn.SetValue(1, 2, "7,25"));
				Assert.Equal(7.25, ((IDataArray) chart.abp.Values)[1, 2]);
				Assert.Equal(1, watch.Changes);
				// Text that does not parse is refused, and the stored value stays 7.25.
				Assert.False(chart.adn.SetValue(1, 2, "abc"));
				Assert.Equal(7.25, ((IDataArray) chart.abp.Values)[1, 2]);
			}
		}
	}

	public class TitleLayoutTests
	{
		static TitleDockable Title(string text, DockArea side, TitleFlag flags = 0)
		{
			TitleDockable t = new TitleDockable();
			t.Text = text;
			t.DockArea = side;
			// Flags are ORed into the title's existing flags, so the default argument of 0 leaves
			// them as they are.
			t.flagsValue |= flags;
			return t;
		}

		[Fact]
		public void DockedTitlesReserveTheirBreadthOnTheirOwnSide()
		{
			TitleCollection titles = new TitleCollection();
			System.Collections.IList list = titles;
			list.Add(Title("Leistung", DockArea.Top));
			list.Add(Title("kW", DockArea.Left));
			list.Add(Title("Zeit", DockArea.Bottom, TitleFlag.Detached));
			list.Add(Title("rechts", DockArea.Right));

			using (Bitmap bmp = new Bitmap(1, 1))
			using (Graphics g = Graphics.FromImage(bmp))
			{
				// Height of one line of title text in the default font; each title expected to
				// take room is one line of that font.
				int h = (int) g.MeasureString("Leistung", DrawingUtils.CreateDefaultFont()).Height;
				Rectangle r = Rectangle.Empty;
				// The flags ask for the top, left and bottom sides only, so the title docked on
				// the right is on a side that was not asked for.
				titles.LB(SetPropFlag.Top | SetPropFlag.Left | SetPropFlag.Bottom, ref r, new GraphicsOnly(g));

				// left, top, right, bottom: the detached title and the one on an unasked side take nothing
				Assert.Equal(new Rectangle(h, h, 0, 0), r);
			}
		}
	}
}
