using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public sealed partial class TitleCollection
	{
		/// <summary>
		/// Hit test over the chart's margin areas. inside picks the titles placed in the plot area
		/// (DockArea.None); otherwise those docked in the margins are tested.
		/// </summary>
		internal IUIObject LC(MarkerPaint paint, bool inside)
		{
			if (Count == 0)
				return null;

			Rectangle[] recDockArea = ((ChartDisplayInfo) paint.m_scaleInfo).GetMarginRects();
			Rectangle recIfEmpty = new Rectangle(0, 0, 0, 0);
			foreach (TitleDockable title in List)
			{
				if ((title.dockAreaValue == DockArea.None) != inside)
					continue;
				title.Draw(paint, recDockArea, ref recIfEmpty, false);
				if (paint.DetectCheck())
					return title;
			}
			return null;
		}

		/// <summary>
		/// Layout pass: each docked title reserves its breadth on its side of the margins.
		/// </summary>
		internal void LB(SetPropFlag flags, ref Rectangle r, IGraphicsEx gx)
		{
			ReserveArea(flags, ref r, gx);
		}
	}
}
