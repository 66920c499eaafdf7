/*
 * Checks the GraphicsEx wrapper and the drawing helpers by drawing into small bitmaps and reading
 * pixels back. White gives a white canvas, and Ink returns the bounding box of its dark pixels, so
 * text tests can check where the text landed and how large it came out. Other tests cover turning
 * anti-aliasing on and off, whether disposing the wrapper disposes its Graphics, clip regions
 * saved and restored around nested clips, the wizard's canvas, margin strips, raised edges, and
 * the brushes made by BrushPenProvider.
 */
using System;
using System.Drawing;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;
using Xunit;

namespace SysaVo.ChartFX.Tests
{
	public class GraphicsTests
	{
		static Bitmap White(int w, int h)
		{
			Bitmap bmp = new Bitmap(w, h);
			using (Graphics g = Graphics.FromImage(bmp))
				g.Clear(Color.White);
			return bmp;
		}

		static bool Inked(Color c)
		{
			// A pixel counts as ink when its red channel is below 160 and it is not fully
			// transparent; white and light greys do not count, while black and blue do.
			return c.R < 160 && c.A > 0;
		}

		// The inked bounds of a bitmap, or Rectangle.Empty.
		static Rectangle Ink(Bitmap bmp)
		{
			// Starting values let the first inked pixel set all four sides; r stays -1 when
			// nothing is inked.
			int l = int.MaxValue, t = int.MaxValue, r = -1, b = -1;
			for (int y = 0; y < bmp.Height; y++)
				for (int x = 0; x < bmp.Width; x++)
					if (Inked(bmp.GetPixel(x, y)))
					{
						l = Math.Min(l, x); t = Math.Min(t, y);
						r = Math.Max(r, x); b = Math.Max(b, y);
					}
			// The + 1 makes the right and bottom edges exclusive; a single inked pixel at (3, 4)
			// gives (3, 4, 1, 1).
			return r < 0 ? Rectangle.Empty : Rectangle.FromLTRB(l, t, r + 1, b + 1);
		}

		[Fact]
		public void FilledPolygonCoversItsInsideOnly()
		{
			using (Bitmap bmp = White(40, 40))
			{
				GraphicsEx gx = new GraphicsEx(Graphics.FromImage(bmp));
				// The hypotenuse runs where x + y = 40; (10, 10) sums to 20 and lies inside, while
				// (30, 30) sums to 60 and lies outside.
				gx.FillPolygon(Brushes.Blue, new[] { new Point(5, 5), new Point(35, 5), new Point(5, 35) });
				gx.Dispose();
				Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(10, 10).ToArgb());
				Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(30, 30).ToArgb());
			}
		}

		// Counts the pixels of a diagonal line that are neither black nor white.
		static int GreyPixels(SmoothFlags flags, out GraphicsExCaps caps)
		{
			using (Bitmap bmp = White(40, 40))
			using (Pen pen = new Pen(Color.Black, 1))
			{
				GraphicsEx gx = new GraphicsEx(Graphics.FromImage(bmp));
				DrawingUtils.ApplySmoothing(gx, flags);
				caps = gx.Caps;
				gx.DrawLine(pen, 2, 5, 37, 30);
				gx.Dispose();
				int n = 0;
				for (int y = 0; y < 40; y++)
					for (int x = 0; x < 40; x++)
					{
						// On a black line over white, the green channel is 0 or 255 unless
						// anti-aliasing blends it; values from 11 to 244 count as grey.
						int v = bmp.GetPixel(x, y).G;
						if (v > 10 && v < 245)
							n++;
					}
				return n;
			}
		}

		[Fact]
		public void SmoothingTurnsAntiAliasingOnAndOff()
		{
			GraphicsExCaps caps;
			Assert.Equal(0, GreyPixels(SmoothFlags.None, out caps));
			Assert.Equal((GraphicsExCaps)0, caps & GraphicsExCaps.Smoothing);
			// the chart's default flags
			Assert.True(GreyPixels(SmoothFlags.ZValue | SmoothFlags.IgnoreWrap, out caps) > 10);
			Assert.Equal(GraphicsExCaps.Smoothing, caps & GraphicsExCaps.Smoothing);
		}

		[Fact]
		public void OwnGraphicsIsDisposedWithTheWrapperButAPaintsIsNot()
		{
			using (Bitmap bmp = new Bitmap(4, 4))
			{
				Graphics own = Graphics.FromImage(bmp);
				// The one-argument wrapper disposes the Graphics it was given, so a later Clear
				// throws.
				new GraphicsEx(own).Dispose();
				Assert.ThrowsAny<Exception>(() => own.Clear(Color.Red));

				using (Graphics paint = Graphics.FromImage(bmp))
				{
					// With false as the second argument, the Graphics outlives the wrapper and can
					// still be drawn on.
					new GraphicsEx(paint, false, null).Dispose();
					paint.Clear(Color.Red);
				}
			}
		}

		[Fact]
		public void ClipComesBackToThePaintsAndStaysTheCallers()
		{
			using (Bitmap bmp = White(40, 40))
			using (Graphics paint = Graphics.FromImage(bmp))
			{
				// OnPaint: the paint's Graphics is clipped to the invalid area
				paint.SetClip(new Rectangle(0, 0, 30, 40));
				GraphicsEx gx = new GraphicsEx(paint, false, null);

				// MarkerPaint.PaintAllMarkers: keep the full clip, clip to the plot
				Region full = gx.Clip;
				gx.Clip = new Region(new Rectangle(10, 10, 30, 30));

				// BarLayout inside it: back up, clip to the bar, restore, dispose both regions
				Region cliprgn = gx.Clip;
				Region saveclip = new Region(new Rectangle(10, 10, 5, 5));
				gx.Clip = saveclip;
				gx.FillRectangle(Brushes.Red, 0, 0, 40, 40);
				gx.Clip = cliprgn;
				cliprgn.Dispose();
				saveclip.Dispose();
				gx.FillRectangle(Brushes.Blue, 16, 16, 24, 24);

				// the plot clip is still there to back up, and the full one comes back
				gx.Clip.Dispose();
				gx.Clip = full;
				gx.FillRectangle(Brushes.Green, 0, 0, 40, 8);
				gx.Dispose();

				// The red fill was clipped to (10, 10, 5, 5), so (12, 12) is red and (5, 12) stays
				// white.
				Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(12, 12).ToArgb());
				Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(5, 12).ToArgb());
				// The blue fill ran under the plot clip, but (35, 35) stays white because the
				// paint's own clip ends at x 30.
				Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(25, 25).ToArgb());
				Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(35, 35).ToArgb());
				// With the full clip restored, the green strip reaches (5, 5) but not (35, 5),
				// which lies outside the paint's clip.
				Assert.Equal(Color.Green.ToArgb(), bmp.GetPixel(5, 5).ToArgb());
				Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(35, 5).ToArgb());
			}
		}

		// A legend item: "Wide Wide Wide" in a box half as wide as the text and three lines high.
		static Rectangle LegendText(DT dt, out Rectangle box, out Bitmap bmp)
		{
			bmp = White(200, 100);
			using (Font font = new Font(DrawingUtils.DefaultFontFamily, 12))
			{
				GraphicsEx gx = new GraphicsEx(Graphics.FromImage(bmp));
				string text = "Wide Wide Wide";
				Size sz = gx.MeasureString(text, font).ToSize();
				// The box is half as wide as the measured text and three lines tall, so the text
				// cannot fit on one line.
				box = new Rectangle(10, 10, sz.Width / 2, sz.Height * 3);
				Rectangle r = box;
				DrawText drawText = DrawText.FromDT(Color.Black, dt);
				drawText.DrawString(gx, font, text, ref r, Color.Empty);
				drawText.Dispose();
				gx.Dispose();
				// The drawing call hands back the rectangle unchanged, and the test insists on
				// that before measuring the ink.
				Assert.Equal(box, r);
				return Ink(bmp);
			}
		}

		[Fact]
		public void WordWrapBreaksIntoTheNextLine()
		{
			Bitmap bmp;
			Rectangle box;
			Rectangle ink = LegendText(DT.Left | DT.VWrap, out box, out bmp);
			bmp.Dispose();
			Assert.True(box.Contains(ink));
			// More than one line of ink means the text was broken across lines.
			Assert.True(ink.Height > box.Height / 3, "wrapped text takes more than one line");
		}

		[Fact]
		public void EndEllipsisCutsTheLineWithDots()
		{
			Bitmap bmp;
			Rectangle box;
			Rectangle ink = LegendText(DT.Left | DT.EndEllipsis, out box, out bmp);
			using (bmp)
			{
				Assert.True(box.Contains(ink));
				Assert.True(ink.Height < box.Height / 3, "one line only");
				// the last inked columns hold the dots: ink only in the lower part of the line
				for (int x = ink.Right - 2; x < ink.Right; x++)
					for (int y = ink.Top; y < ink.Top + ink.Height / 2; y++)
						Assert.False(Inked(bmp.GetPixel(x, y)), "no letter stroke at the end");
			}
		}

		[Fact]
		public void PointLabelStandsCentredOnItsPoint()
		{
			// the default point label alignment (MarkerPaint: FromDT(..., DT.WRP|DT.SINGLELINE|align))
			using (Bitmap bmp = White(200, 100))
			using (Font font = new Font(DrawingUtils.DefaultFontFamily, 10))
			{
				GraphicsEx gx = new GraphicsEx(Graphics.FromImage(bmp));
				DrawText label = DrawText.FromDT(Color.Black, DT.WRP | DT.SINGLELINE | DT.BottomCenter, 0, 0);
				label.DrawString(gx, font, "1234", new Point(100, 60));
				label.Dispose();
				gx.Dispose();
				Rectangle ink = Ink(bmp);
				// Anchored at (100, 60) and aligned bottom-centre, the ink ends at or above y 60
				// but within 10 pixels of it, and its centre lies within 3 pixels of x 100.
				Assert.True(ink.Bottom <= 60 && ink.Bottom > 50);
				Assert.InRange((ink.Left + ink.Right) / 2, 97, 103);
			}
		}

		[Fact]
		public void RotatedTitleRunsAlongItsBand()
		{
			// a left title: the 30x180 band is swapped to the text's own frame, drawn at 90 degrees
			using (Bitmap bmp = White(100, 200))
			using (Font font = new Font(DrawingUtils.DefaultFontFamily, 10))
			{
				GraphicsEx gx = new GraphicsEx(Graphics.FromImage(bmp));
				Rectangle band = new Rectangle(10, 10, 30, 180);
				Rectangle r = band;
				// The 30x180 band is turned into the text's own frame before drawing, and the call
				// gives back the band unchanged.
				DrawingUtils.SwapRectangleDimensions(ref r);
				DrawText drawText = new DrawText(Color.Black, StringAlignment.Center, StringAlignment.Near, DT.NoClip, 900, 900, true);
				drawText.DrawString(gx, font, "Leistung kW", ref r);
				drawText.Dispose();
				gx.Dispose();
				Assert.Equal(band, r);
				Rectangle ink = Ink(bmp);
				Assert.True(band.Contains(ink));
				// Ink more than twice as tall as it is wide shows that the text runs down the
				// band.
				Assert.True(ink.Height > 2 * ink.Width);
			}
		}

		[Fact]
		public void WizardCanvasOutlivesItsGraphics()
		{
			// the order of FrameBase.CreateBitmap (FrameBase.cs)
			IGraphicsWizard gs = new ChartGraphicsWizard();
			Graphics g = gs.GetBitmap(null, 120, 80);
			GraphicsEx gx = new GraphicsEx(g);
			gx.FillRectangle(Brushes.Red, 0, 0, 10, 10);
			// The canvas is taken before the wrapper and the wizard are disposed, and it stays
			// usable afterwards with its size and its red pixel.
			Bitmap bitmap = gs.GetCanvas(true);
			gx.Dispose();
			gs.Dispose();
			using (bitmap)
			{
				Assert.Equal(new Size(120, 80), bitmap.Size);
				Assert.Equal(Color.Red.ToArgb(), bitmap.GetPixel(5, 5).ToArgb());
			}
		}

		[Fact]
		public void MarginStripsLieBetweenControlAndChart()
		{
			Rectangle control = new Rectangle(0, 0, 200, 100);
			Rectangle chart = Rectangle.FromLTRB(30, 10, 180, 70);
			// Each strip lies between the control's edge and the chart on one side: the left strip
			// is x 0 to 30 over the chart's rows 10 to 70, the top strip is y 0 to 10 over columns
			// 30 to 180, and None gives the whole control.
			Rectangle[] r = DrawingUtils.GetRectangleDistances(ref control, ref chart, 0);
			Assert.Equal(Rectangle.FromLTRB(0, 10, 30, 70), r[(int)DockArea.Left]);
			Assert.Equal(Rectangle.FromLTRB(30, 0, 180, 10), r[(int)DockArea.Top]);
			Assert.Equal(Rectangle.FromLTRB(180, 10, 200, 70), r[(int)DockArea.Right]);
			Assert.Equal(Rectangle.FromLTRB(30, 70, 180, 100), r[(int)DockArea.Bottom]);
			Assert.Equal(control, r[(int)DockArea.None]);

			// the 15-pixel strip of ChartDisplayInfo.GetMarginRects is kept out at the bottom
			RECT rc = new RECT(0, 0, 200, 100), rch = new RECT(30, 10, 180, 70);
			r = DrawingUtils.SK(ref rc, ref rch, 15);
			// Both bottoms come to the control's 100 less the 15 passed in.
			Assert.Equal(85, r[(int)DockArea.Bottom].Bottom);
			Assert.Equal(85, r[(int)DockArea.None].Bottom);
		}

		[Fact]
		public void OutlineEdgeIsRaisedAndAdjusts()
		{
			using (Bitmap bmp = White(20, 20))
			{
				GraphicsEx gx = new GraphicsEx(Graphics.FromImage(bmp));
				Rectangle r = new Rectangle(2, 2, 16, 16);
				DefaultBorderCore.DrawEdge(gx, ref r, BorderCoreType.RECT, BorderCoreFlag.ALL | BorderCoreFlag.ADJUSTED, Color.Silver, false);
				gx.Dispose();
				// The rectangle (2, 2, 16, 16) shrinks by 2 pixels on each side, to (4, 4, 12,
				// 12).
				Assert.Equal(new Rectangle(4, 4, 12, 12), r);
				// A raised edge: the top-left corner is brighter than silver, the bottom-right
				// corner darker, and the inside is left white.
				Assert.True(bmp.GetPixel(2, 2).GetBrightness() > Color.Silver.GetBrightness());
				Assert.True(bmp.GetPixel(17, 17).GetBrightness() < Color.Silver.GetBrightness());
				Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(10, 10).ToArgb());
			}
		}

		[Fact]
		public void ProviderMakesSeriesBrushesAndFreesThemOnPop()
		{
			// GetUninitializedObject creates objects without running any constructor, so only the
			// fields set here hold values.
			PaintMarkBase paint = (PaintMarkBase)System.Runtime.Serialization.FormatterServices.GetUninitializedObject(typeof(MarkerPaint));
			// not through its constructor, which belongs to the attribute model
			paint.m_attributesThis = (AttributesBase)System.Runtime.Serialization.FormatterServices.GetUninitializedObject(typeof(AttributesBase));
			paint.m_attributesThis.m_clrFore = Color.FromArgb(200, 100, 40);
			BrushPenProvider provider = new BrushPenProvider(paint);

			SolidBrush brush = (SolidBrush)provider.GetBrush();
			SolidBrush depth = (SolidBrush)provider.GetDepthBrush();
			Assert.Equal(paint.m_attributesThis.m_clrFore, brush.Color);
			// The depth brush is a darker shade of the fore colour.
			Assert.True(depth.Color.GetBrightness() < brush.Color.GetBrightness());

			provider.PopBrush(false);
			using (Bitmap bmp = new Bitmap(4, 4))
			using (Graphics g = Graphics.FromImage(bmp))
				Assert.ThrowsAny<Exception>(() => g.FillRectangle(brush, 0, 0, 2, 2));
		}
	}
}
