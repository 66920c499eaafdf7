using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public abstract partial class AxisBase
	{
		// Length in screen pixels of a major tick mark; minor ones are half as long.
		internal const int TickLength = 4;

		/// <summary>
		/// The room the axis needs beside the plot, apart from its labels: IsVisible for an axis
		/// that runs horizontally, IsVertical for one on the far side, Left the tick marks that
		/// stick out, Right the 3D shift of a far axis, Spacing the gap between ticks, labels and
		/// title, Size the title (breadth across the axis as Height on horizontal axes, as Width
		/// on vertical ones), Bottom the pixel line the axis sits on and Top the ticks' reach.
		/// IsEnabled is false while a scroll bar is shown, whose strip AddLayoutExtent then adds.
		/// </summary>
		internal void GetLayoutMetrics(IGraphicsEx gx, bool bGantt, Rectangle[] margins, SetPropFlag spf, out LayoutMetrics metrics)
		{
			metrics = new LayoutMetrics();
			metrics.IsVisible = IsHorizontal();
			metrics.IsVertical = IsReversedPosition();
			metrics.IsEnabled = tickCount == 0;
			metrics.IsSelected = isTracking;
			metrics.Gap = separation;
			metrics.Spacing = DisplayInfo.XScrToPrn(separation);
			metrics.Offset = leftMargin;

			int nTick = 0;
			if (MajorTickMark == TickMark.Outside || MajorTickMark == TickMark.Cross)
				nTick = DisplayInfo.XScrToPrn(TickLength);
			else if (MinorTickMarkKind == TickMark.Outside || MinorTickMarkKind == TickMark.Cross)
				nTick = DisplayInfo.XScrToPrn(TickLength / 2);
			metrics.Left = nTick;
			metrics.Top = nTick;
			metrics.Right = metrics.IsVertical ? DisplayInfo.m_zDesp : 0;

			RECT rc = DisplayInfo.m_rcChart;
			if (metrics.IsVisible)
				metrics.Bottom = metrics.IsVertical ? rc.top : rc.bottom;
			else
				metrics.Bottom = metrics.IsVertical ? rc.right : rc.left;

			if (title != null && title.textValue != null && title.textValue.Length != 0)
			{
				Size size = title.MeasureSize(gx, false);
				// A vertical axis's title is turned by 90 degrees, so its text height lies across
				// the axis.
				if (!metrics.IsVisible)
					size = new Size(size.Height, size.Width);
				metrics.Size = size;
			}
		}

		/// <summary>
		/// Measures the widest and tallest label, unrotated. nLabels gives the number of text
		/// labels in use, 0 when the labels are formatted values; text labels stand on whole
		/// multiples of LabelValue, which CalculateStep keeps to.
		/// </summary>
		internal LabelList MeasureLabels(IGraphicsEx gx, bool fAll, out Size sizeText, out int nLabels)
		{
			Font font = EffectiveFont;
			int lines;
			LabelList list = GetLabelList(out lines);
			if (lines != 0)
			{
				bool fresh;
				sizeText = list.GetTextExtent(gx, font, true, out fresh);
				nLabels = lines;
				return list;
			}
			nLabels = 0;
			sizeText = MeasureAxisSize(gx, font, fAll);
			return null;
		}
	}
}
