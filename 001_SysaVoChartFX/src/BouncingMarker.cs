/*
 * Animates a chain of bouncing markers over a control. Each marker is a filled circle with
 * centered text and a trailing line, and it moves one pixel per timer tick in one of four
 * directions. After enough ticks a marker can spawn a child that is painted on top of it. A marker
 * stops once it leaves the control's client area.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal partial class BouncingMarker : IDisposable
	{
		public void Dispose()
		{
			// Stops timer 1 before disposing the child, so no tick runs against a half-torn-down
			// chain. Disposal then recurses down through every descendant.
			this.timer.StopTimer(1, true);
			if (this.child != null)
			{
				this.child.Dispose();
			}
		}

		private void OnTimerTick(object sender, EventArgs e)
		{
			// A marker spawns at most one child, and only on the tick where ticks equals exactly
			// 100. Each child gets remaining - 1, so the chain ends when a marker reaches zero.
			if (this.remaining > 0 && this.child == null && this.ticks == 100)
			{
				this.child = new BouncingMarker(this.control, this.palette, this.remaining - 1);
			}
			// The marker is finished once its bounds no longer overlap the visible client area.
			if (Rectangle.Intersect(this.control.ClientRectangle, this.bounds).IsEmpty)
			{
				this.Stop();
				this.control.Refresh();
				return;
			}
			this.ticks += 1;
			// Direction 0 moves right, 1 down, 2 left and 3 up, one pixel per tick.
			switch (this.direction)
			{
			case 0:
				this.bounds.X += 1;
				break;
			case 1:
				this.bounds.Y += 1;
				break;
			case 2:
				this.bounds.X -= 1;
				break;
			case 3:
				this.bounds.Y -= 1;
				break;
			}
			// Once a child exists, this marker stops triggering repaints on its own ticks.
			if (this.child == null)
			{
				this.control.Refresh();
			}
		}

		public void Paint(Graphics graphics)
		{
			GraphicsEx graphicsEx = new GraphicsEx(graphics);
			graphicsEx.Smooth = (SmoothFlags.AntiAlias | SmoothFlags.QualityMode);
			int x1;
			int y1;
			int x2;
			int y2;
			// The tail runs from half the control's size behind the marker up to its trailing
			// edge. For example, moving right with a control width of 400 and bounds.Left of 100,
			// the line spans x = -100 to x = 100 at the vertical center.
			switch (this.direction)
			{
			case 0:
				x1 = this.bounds.Left - this.control.Width / 2;
				y1 = (this.bounds.Top + this.bounds.Bottom) / 2;
				x2 = this.bounds.Left;
				y2 = y1;
				break;
			case 1:
				x1 = (this.bounds.Left + this.bounds.Right) / 2;
				y1 = this.bounds.Top - this.control.Height / 2;
				x2 = x1;
				y2 = this.bounds.Top;
				break;
			case 2:
				x1 = this.bounds.Right;
				y1 = (this.bounds.Top + this.bounds.Bottom) / 2;
				x2 = this.bounds.Right + this.control.Width / 2;
				y2 = y1;
				break;
			case 3:
				x1 = (this.bounds.Left + this.bounds.Right) / 2;
				y1 = this.bounds.Bottom + this.control.Height / 2;
				x2 = x1;
				y2 = this.bounds.Bottom;
				break;
			default:
				y2 = (x2 = (y1 = (x1 = 0)));
				break;
			}
			Pen pen = DrawingUtils.CreatePen(this.markerColor, 3f);
			Brush brush = new SolidBrush(this.markerColor);
			graphics.FillEllipse(brush, this.bounds);
			graphics.DrawEllipse(pen, this.bounds);
			graphicsEx.DrawLine(pen, x1, y1, x2, y2);
			brush.Dispose();
			pen.Dispose();
			Brush brush2 = new SolidBrush(this.textColor);
			Font font = new Font("Arial", (float)this.fontSize, FontStyle.Bold);
			StringFormat stringFormat = new StringFormat();
			stringFormat.LineAlignment = StringAlignment.Center;
			stringFormat.Alignment = StringAlignment.Center;
			graphicsEx.DrawString(this.text, font, brush2, this.bounds, stringFormat);
			stringFormat.Dispose();
			brush2.Dispose();
			font.Dispose();
			// The child is painted last so it appears above its parent.
			if (this.child != null)
			{
				this.child.Paint(graphics);
			}
		}

		private const int MaxSize = 150;

		private const int MinSize = 50;

		private const int Speed = 1;

		private Color markerColor;

		private Color textColor;

		private int fontSize;

		private int direction;

		private Rectangle bounds;

		private string text;

		private ITimerControl timer;

		private int ticks;

		private int remaining;

		private Control control;

		private BouncingMarker child;

		private ColorPalette palette;

		private static int nextColor = 0;

		private static int nextName = 0;

		private static int nextDirection = 0;

		private static string[] Names = new string[]
		{
			"The Chart FX for .NET\nTeam",
			"TeamMember1",
			"TeamMember2",
			"TeamMember3",
			"TeamMember4",
			"TeamMember5",
			"TeamMember6",
			"TeamMember7",
			"TeamMember8",
			"TeamMember9",
			"TeamMember10",
			"TeamMember11",
			"TeamMember12"
		};
	}
}
