using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	internal partial class DefaultBorderCore
	{
		/// <summary>
		/// Draws a two-pixel 3D edge in shades of color inside r (right and bottom exclusive):
		/// raised lights the top and left sides, sunken the bottom and right. ALL draws all four
		/// sides; ADJUSTED leaves r as the area inside the edge.
		/// </summary>
		internal static void DrawEdge(IGraphicsEx gx, ref Rectangle r, BorderCoreType type, BorderCoreFlag flags, Color color, bool bSunken)
		{
			const int nEdge = 2;
			if ((flags & BorderCoreFlag.ALL) != 0)
			{
				// outer pair first, then the inner pair one pixel in
				Color[] clrLight = { ControlPaint.Light(color), ControlPaint.LightLight(color) };
				Color[] clrDark = { ControlPaint.DarkDark(color), ControlPaint.Dark(color) };
				Rectangle rEdge = r;
				for (int i = 0; i < nEdge; i++)
				{
					using (Pen penTopLeft = new Pen(bSunken ? clrDark[i] : clrLight[i]))
					using (Pen penBottomRight = new Pen(bSunken ? clrLight[i] : clrDark[i]))
					{
						int right = rEdge.Right - 1;
						int bottom = rEdge.Bottom - 1;
						gx.DrawLine(penTopLeft, rEdge.Left, bottom, rEdge.Left, rEdge.Top);
						gx.DrawLine(penTopLeft, rEdge.Left, rEdge.Top, right, rEdge.Top);
						gx.DrawLine(penBottomRight, right, rEdge.Top, right, bottom);
						gx.DrawLine(penBottomRight, right, bottom, rEdge.Left, bottom);
					}
					rEdge.Inflate(-1, -1);
				}
			}
			if ((flags & BorderCoreFlag.ADJUSTED) != 0)
				r.Inflate(-nEdge, -nEdge);
		}
	}
}
