/*
 * Holds one line style: width, colour, dash style and both caps. It reads or writes the style
 * through IPersistBase and turns it into a Pen.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// The style of a line: width, colour, dash style and caps.
	/// </summary>
	public struct LineInfo : IPersistable
	{
		internal int Width;
		internal Color Color;
		internal DashStyle DashStyle;
		internal LineCap StartCap;
		internal LineCap EndCap;

		void IPersistable.Serialize(bool saving, IPersistBase pers)
		{
			Serialize(saving, pers);
		}

		internal void Serialize(bool saving, IPersistBase pers)
		{
			// Each call passes the default for that property: width 1, no colour, solid dashes and
			// flat caps.
			pers.Serialize("Width", ref Width, 1);
			pers.Serialize("Color", ref Color, Color.Empty);
			// The Enum overload returns the value instead of writing through a ref, so the result
			// is cast back and stored.
			DashStyle = (DashStyle)pers.Serialize("Style", DashStyle, DashStyle.Solid);
			StartCap = (LineCap)pers.Serialize("StartCap", StartCap, LineCap.Flat);
			EndCap = (LineCap)pers.Serialize("EndCap", EndCap, LineCap.Flat);
		}

		internal Pen CreatePen(Color color)
		{
			// Passing Color.Empty falls back to the stored colour. The caller owns the new Pen and
			// must dispose it.
			Pen pen = new Pen(color.IsEmpty ? Color : color, Width);
			pen.DashStyle = DashStyle;
			pen.StartCap = StartCap;
			pen.EndCap = EndCap;
			return pen;
		}
	}
}
