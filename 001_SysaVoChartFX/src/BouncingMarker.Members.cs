using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal partial class BouncingMarker
	{
		/// <summary>
		/// A marker enters the control from the side opposite its direction, centred across it,
		/// and moves one pixel per tick. Colour, name, direction and size take turns from one
		/// marker to the next.
		/// </summary>
		internal BouncingMarker(System.Windows.Forms.Control control, ColorPalette palette, int remaining)
		{
			this.control = control;
			this.palette = palette;
			this.remaining = remaining;

			markerColor = palette.SeriesColor(nextColor++ % 16);
			// Dark text on light markers, light text on dark ones.
			textColor = markerColor.GetBrightness() > 0.5f ? Color.Black : Color.White;
			text = Names[nextName++ % Names.Length];
			direction = nextDirection++ % 4;

			int size = MinSize + (nextName * 37) % (MaxSize - MinSize + 1);
			fontSize = Math.Max(size / 10, 6);

			Rectangle client = control.ClientRectangle;
			switch (direction)
			{
			case 0:
				bounds = new Rectangle(client.Left - size, client.Top + (client.Height - size) / 2, size, size);
				break;
			case 1:
				bounds = new Rectangle(client.Left + (client.Width - size) / 2, client.Top - size, size, size);
				break;
			case 2:
				bounds = new Rectangle(client.Right, client.Top + (client.Height - size) / 2, size, size);
				break;
			default:
				bounds = new Rectangle(client.Left + (client.Width - size) / 2, client.Bottom, size, size);
				break;
			}
			// The marker starts touching the edge, so it is inside the client area on the first
			// tick and the outside test does not stop it at once.
			bounds.Offset(direction == 0 ? 1 : direction == 2 ? -1 : 0, direction == 1 ? 1 : direction == 3 ? -1 : 0);

			timer = new DelayTimer(new EventHandler(OnTimerTick), 10 / Speed);
			timer.StartTimer();
		}

		/// <summary>
		/// Stops this marker only; a follow-on marker keeps moving.
		/// </summary>
		internal void Stop()
		{
			timer.StopTimer(-1, false);
		}
	}
}
