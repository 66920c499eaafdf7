using System;
using System.Collections.Generic;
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
		/// <summary>
		/// Lays the axis over nLength pixels of the plot: the step (unless set by hand), the
		/// scroll range and view, and the pixels per unit.
		/// </summary>
		internal void UpdateLayout(PaintMarkBase pm, int nLength)
		{
			// a hidden axis is not drawn, but still places the points over the plot
			if (scaledMin == double.MaxValue || scaledMax == -double.MaxValue)
			{
				tickCount = firstLabelIndex = 0;
				return;
			}
			CalculateStep(pm, nLength);
			UpdateScroll(nLength);
			UpdateFactor(nLength);
		}

		/// <summary>
		/// The major (or minor) step positions in view, ascending, in scale units (decades on a
		/// log axis). The scale strategy places the first one and walks on, so dates step by
		/// calendar months and quarters and data-driven axes by their data.
		/// </summary>
		internal IEnumerable<double> GetStepValues(bool fMajor)
		{
			double lo = Math.Min(visibleMin, visibleMax);
			double hi = Math.Max(visibleMin, visibleMax);
			double step = Math.Abs(fMajor ? stepBase : minorStep);
			if (step == 0 || !(hi > lo) || scaledMin == double.MaxValue)
				yield break;
			double tolerance = (hi - lo) * 1e-9;
			if (logBase != 0)
			{
				for (double d = Math.Floor(lo); d <= hi + tolerance; d++)
				{
					if (fMajor)
					{
						if (d >= lo - tolerance)
							yield return d;
						continue;
					}
					for (int k = 1; k < logBase; k++)
					{
						double v = d + DrawingUtils.LogBase(k, logBase);
						if (v >= lo - tolerance && v <= hi + tolerance)
							yield return v;
					}
				}
				yield break;
			}
			if (scaleStrategy == null)
				scaleStrategy = ScaleFactory.Create(this);
			// the scale's base is its minimum; a category axis walks from the middle of its first
			// slot, where its point stands (a data-driven walk counts points from there)
			if (IsDependent() && !DisplayInfo.m_bUseXData)
				lo += 0.5;
			bool bLabelGrid = false;
			double value = lo + scaleStrategy.ComputeStep(fMajor, lo, Math.Min(scaledMin, scaledMax), 0, ref bLabelGrid);
			double lastValue = value;
			double dLast = Math.Max(scaledMin, scaledMax) - 0.5;
			// The guard stops a walk that a strategy would not end (a step far below a pixel).
			for (int n = 0; value <= hi + tolerance && n < 2000; n++)
			{
				yield return value;
				bool valueIsMajor, lineIsMajor;
				double advance = scaleStrategy.ResolveRange(value, hi, out valueIsMajor, out lineIsMajor, ref lastValue);
				if (!(advance > 0))
					yield break;
				value += advance;
				// a data-driven step whose period runs over the data's end counts one past it:
				// the period's last point is the data's last, where its label has the room
				if (scaleStrategy.DataDriven && value > dLast && value - advance < dLast && (dLast - value + advance) * Math.Abs(pixelFactor) >= labelRoom)
					value = dLast;
			}
		}

		/// <summary>
		/// The text of the label at a value: a text label where the axis has them (categories
		/// from the middle of the first slot, other axes from the minimum, one per LabelValue),
		/// else the value formatted, both passed through the GetAxisLabel event.
		/// </summary>
		internal string GetLabelText(LabelList list, int lines, double dValue)
		{
			string text;
			if (lines != 0)
			{
				double dBase = Math.Min(scaledMin, scaledMax);
				if (IsDependent() && !DisplayInfo.m_bUseXData)
					dBase += 0.5;
				int index = (int)Math.Round((dValue - dBase) / labelValue) + firstLabel;
				text = list[index];
			}
			else
			{
				if (scaleStrategy == null)
					scaleStrategy = ScaleFactory.Create(this);
				// a category walked over its X data stands on a point: the label is the point's X value
				if (scaleStrategy.DataDriven)
					dValue = ((IDataArray) DisplayInfo.OwnerChart.seriesData.XValues2)[0, (int) Math.Round(dValue - Math.Min(scaledMin, scaledMax) - 0.5)];
				text = scaleStrategy.FormatValue(dValue / scaleUnit, labelsFormat);
			}
			return GetAxisLabelX(text);
		}

		/// <summary>
		/// The band beside the plot the axis takes, nOffset pixels out from the plot edge (axes
		/// on the same side stack outwards).
		/// </summary>
		internal Rectangle GetBand(int nExtent, int nOffset)
		{
			RECT rc = DisplayInfo.m_rcChart;
			bool fFar = IsReversedPosition();
			if (IsHorizontal())
				return new Rectangle(rc.left, fFar ? rc.top - nOffset - nExtent : rc.bottom + nOffset, rc.Width, nExtent);
			return new Rectangle(fFar ? rc.right + nOffset : rc.left - nOffset - nExtent, rc.top, nExtent, rc.Height);
		}

		/// <summary>
		/// The grid pass, before the series: section backgrounds, interlaced stripes between
		/// every other major step, then minor and major gridlines.
		/// </summary>
		internal void PaintGrid(MarkerPaint paint)
		{
			if (!HasValidRange() || (style & AxisStyle.NoAxis) != 0)
				return;
			bool fHorizontal = IsHorizontal();
			Axis axis = (Axis)this;
			bool fSections = sections != null && sections.Count != 0 && !paint.m_bDetecting;
			Font font = EffectiveFont;
			DrawText text = new DrawText(TextColor, StringAlignment.Center, StringAlignment.Center);
			Pen pen = null;
			TickMark tick = MinorTickMarkKind;
			Color tickColor = Color.Empty;

			if (fSections || minorGridlinesValue)
			{
				if (fSections)
					sections.ResetState(this, false);
				// a section's settings hold from the step that enters it to the one that leaves it
				bool fGrid = minorGridlinesValue;
				foreach (double v in GetStepValues(false))
				{
					if (fSections)
						sections.FindSectionForValue(paint, false, ScaleToValue(v), ref font, ref text, ref fGrid, ref pen, ref tick, ref tickColor);
					if (fGrid)
						paint.PaintGridLine(false, ScaleToValue(v), axis, fHorizontal, MinorGridLine, ElementColor.Grid, true, -1, -1);
				}
				if (fSections)
					sections.ReleaseResources();
			}

			Stripe stripe = CreateStripe(paint);
			if (stripe != null)
			{
				stripe.Color = AlternateColor;
				bool fOdd = false;
				double dPrev = double.NaN;
				foreach (double v in GetStepValues(true))
				{
					if (fOdd && !double.IsNaN(dPrev))
						stripe.DrawRange(paint, ScaleToValue(dPrev), ScaleToValue(v), false);
					fOdd = !fOdd;
					dPrev = v;
				}
			}

			if (gridlinesValue || fSections)
			{
				if (fSections)
					sections.ResetState(this, false);
				bool fGrid = gridlinesValue;
				foreach (double v in GetStepValues(true))
				{
					if (fSections)
						sections.FindSectionForValue(paint, true, ScaleToValue(v), ref font, ref text, ref fGrid, ref pen, ref tick, ref tickColor);
					if (fGrid)
						paint.PaintGridLine(false, ScaleToValue(v), axis, fHorizontal, GridLine, ElementColor.Grid, true, -1, -1);
				}
				if (fSections)
					sections.ReleaseResources();
			}
		}

		/// <summary>
		/// The axis pass: tick marks and labels along the plot edge, then the title and the
		/// scroll bar in the band beside it, nOffset pixels out. Returns the band's breadth.
		/// </summary>
		internal int PaintAxis(MarkerPaint paint, int nOffset)
		{
			if (!HasValidRange() || (style & AxisStyle.NoAxis) != 0)
				return 0;
			IGraphicsEx gx = paint.m_gx;
			int nExtent = MeasureExtent(gx, SetPropFlag.Draw);
			Rectangle band = GetBand(nExtent, nOffset);
			paintBounds = band;
			LayoutMetrics metrics;
			GetLayoutMetrics(gx, false, null, SetPropFlag.Draw, out metrics);
			bool fHorizontal = metrics.IsVisible;
			bool fFar = metrics.IsVertical;
			int nLine = fHorizontal ? (fFar ? band.Bottom : band.Top) : (fFar ? band.Left : band.Right);
			int nDir = fHorizontal ? (fFar ? -1 : 1) : (fFar ? 1 : -1);
			int nTick = DisplayInfo.XScrToPrn(TickLength);

			object oldObject = gx.CurrentObject;
			gx.CurrentObject = this;
			Pen pen = paint.CreateAxisPen(axisLine, ElementColor.AxesHor);
			if (!paint.m_bDetecting)
			{
				if (fHorizontal)
					DrawFrontLine(paint, pen, band.Left, nLine, band.Right, nLine);
				else
					DrawFrontLine(paint, pen, nLine, band.Top, nLine, band.Bottom);
			}

			// Minor ticks first, half as long, only where no major tick falls.
			if (MinorTickMarkKind != TickMark.None && MinorTickMarkKind != TickMark.NotSet && minorStep != stepBase)
				foreach (double v in GetStepValues(false))
					DrawTick(paint, pen, MinorTickMarkKind, ValueToPixel(ScaleToValue(v)), nLine, nDir, nTick / 2, fHorizontal);

			int lines;
			LabelList list = GetLabelList(out lines);
			Font font = EffectiveFont;
			bool fSections = sections != null && sections.Count != 0 && !paint.m_bDetecting;
			DrawText textStyle = new DrawText(TextColor, fHorizontal ? StringAlignment.Center : (fFar ? StringAlignment.Near : StringAlignment.Far), fHorizontal ? (fFar ? StringAlignment.Far : StringAlignment.Near) : StringAlignment.Center);
			// This walk comes after the series: walked as a major pass over a minor one, it leaves
			// the sections' backgrounds to the grid pass under them. A section's text and ticks
			// hold from the step that enters it to the one that leaves it.
			double dMinor = minorStep;
			if (fSections)
			{
				sections.ResetState(this, false);
				minorStep = Math.Abs(stepBase);
			}
			int nGap = metrics.Left + metrics.Spacing;
			int nRow = 0;
			Font fontLabel = font;
			DrawText textLabel = textStyle;
			Pen penTick = pen;
			TickMark tick = MajorTickMark;
			Color tickColor = Color.Empty;
			bool fGrid = false;
			foreach (double v in GetStepValues(true))
			{
				double dValue = ScaleToValue(v);
				int xy = ValueToPixel(dValue);
				if (fSections)
					sections.FindSectionForValue(paint, true, dValue, ref fontLabel, ref textLabel, ref fGrid, ref penTick, ref tick, ref tickColor);
				DrawTick(paint, penTick, tick, xy, nLine, nDir, nTick, fHorizontal);
				if ((style & AxisStyle.HideText) != 0)
					continue;
				string text = GetLabelText(list, lines, dValue);
				if (text == null || text.Length == 0)
					continue;
				Size size = gx.MeasureString(text, fontLabel).ToSize();
				size.Width++;
				int nOut = nGap;
				if ((style & AxisStyle.Staggered) != 0 && (nRow++ & 1) != 0)
					nOut += fHorizontal ? size.Height : size.Width;
				Rectangle rect;
				Point at = fHorizontal ? Front(paint, xy, nLine) : Front(paint, nLine, xy);
				if (fHorizontal)
					rect = new Rectangle(at.X - size.Width / 2, fFar ? at.Y - nOut - size.Height : at.Y + nOut, size.Width, size.Height);
				else
					rect = new Rectangle(fFar ? at.X + nOut + metrics.Right : at.X - nOut - size.Width, at.Y - size.Height / 2, size.Width, size.Height);
				if (paint.m_bDetecting)
					gx.FillRectangle(Brushes.Black, rect);
				else
					textLabel.DrawString(gx, fontLabel, text, ref rect);
			}
			if (fSections)
				sections.ReleaseResources();
			minorStep = dMinor;
			textStyle.Dispose();
			pen.Dispose();

			DrawTitle(paint, band, ref metrics);
			if (tickCount != 0 && ReservesLabelSpace)
			{
				Rectangle rcBar = band;
				DrawScrollBar(paint, rcBar, ref metrics);
			}
			gx.CurrentObject = oldObject;
			return nExtent;
		}

		private void DrawTick(MarkerPaint paint, Pen pen, TickMark tick, int xy, int nLine, int nDir, int nLength, bool fHorizontal)
		{
			int nOut, nIn;
			switch (tick)
			{
				case TickMark.Outside:
				case TickMark.Line:
					nOut = nLength;
					nIn = 0;
					break;
				case TickMark.Inside:
					nOut = 0;
					nIn = nLength;
					break;
				case TickMark.Cross:
					nOut = nIn = nLength;
					break;
				default:
					return;
			}
			int a = nLine - nDir * nIn;
			int b = nLine + nDir * nOut;
			if (fHorizontal)
				DrawFrontLine(paint, pen, xy, a, xy, b);
			else
				DrawFrontLine(paint, pen, a, xy, b, xy);
		}

		/// <summary>
		/// A point of the plot's front side as the chart's 3D view shows it: turned with a rotated
		/// view as the series and the grid are; flat and oblique charts keep it where it is.
		/// </summary>
		private Point Front(MarkerPaint paint, int x, int y)
		{
			Point3D p = new Point3D();
			p.x = x;
			p.y = y;
			p.z = DisplayInfo.m_zSig > 0 ? 0 : DisplayInfo.m_zMax;
			return paint.m_px3D.Proyect(ref p);
		}

		private void DrawFrontLine(MarkerPaint paint, Pen pen, int x1, int y1, int x2, int y2)
		{
			Point a = Front(paint, x1, y1), b = Front(paint, x2, y2);
			paint.m_gx.DrawLine(pen, a.X, a.Y, b.X, b.Y);
		}
	}
}
