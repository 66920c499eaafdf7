using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// The axes of a chart. The Y axes come first, so that a YAxis value (a series' axis) is
	/// their index: 0 the primary, 1 the secondary Y axis; the X axis follows (AxisItem.AxisX).
	/// </summary>
	internal partial class AxisCollection : IEnumerable
	{
		private ArrayList m_axes = new ArrayList();
		private int m_nSuspend;
		private bool m_bPending;

		internal AxisCollection()
		{
		}

		/// <summary>The standard set: primary Y, secondary Y and X axis.</summary>
		internal static AxisCollection CreateStandard()
		{
			AxisCollection axes = new AxisCollection();
			axes.Add(new Axis(true, true, (int)YAxis.Primary));
			Axis y2 = new Axis(true, false, (int)YAxis.Secondary);
			// the secondary Y axis shows only when a caller makes it visible (the program sets
			// AxisY2.Visible = True where it puts a series on it)
			y2.style |= AxisStyle.Hide;
			axes.Add(y2);
			Axis x = new Axis(false, true, (int)AxisItem.AxisX);
			// Categories are numbered from 1; ChartDisplayInfo.ComputeAxisRange centres the slots
			// on them.
			x.scaledMin = x.minValue = 1;
			axes.Add(x);
			return axes;
		}

		internal int Add(Axis axis)
		{
			return m_axes.Add(axis);
		}

		internal int Count
		{
			get { return m_axes.Count; }
		}

		internal void SetDisplayInfo(IDisplayInfo displayInfo)
		{
			foreach (Axis axis in m_axes)
				((IRequiresDisplayInfo)axis).SetDisplayInfo(displayInfo);
		}

		/// <summary>The axis a series or point names by its YAxis value; null for none.</summary>
		internal Axis KB(short n)
		{
			return Item(n);
		}

		/// <summary>
		/// After a pass over the data (fNotify) or a change of the stacking: the auto-scaled
		/// ranges are rounded again and the chart re-lays out the axes.
		/// </summary>
		internal void K2(bool fNotify)
		{
			if (m_nSuspend != 0)
			{
				m_bPending = true;
				return;
			}
			K7();
			if (!fNotify)
				return;
			SetPropFlag flags = SetPropFlag.Scale | SetPropFlag.Repaint;
			ChartDisplayInfo displayInfo = null;
			foreach (Axis axis in m_axes)
			{
				flags |= axis.pendingChanges;
				if (axis.DisplayInfo != null)
					displayInfo = axis.DisplayInfo;
			}
			if (displayInfo != null && displayInfo.OwnerChart != null)
				displayInfo.NotifySetProp(flags);
		}

		/// <summary>
		/// Before the data is scanned: every auto-scaled axis forgets its range, so the values
		/// seen next set it anew; ForceZero puts zero into it from the start.
		/// </summary>
		internal void K1()
		{
			foreach (Axis axis in m_axes)
			{
				if ((axis.style & AxisStyle.AutoScale) == 0 || IsCategoryAxis(axis))
					continue;
				axis.scaledMin = axis.minValue = double.MaxValue;
				axis.scaledMax = axis.maxValue = -double.MaxValue;
				// Only value axes: an X axis with X data (years, dates) must not stretch to zero.
				if (axis.isYAxis && (axis.style & AxisStyle.ForceZeroInScaling) != 0 && axis.logBase == 0)
					axis.scaledMin = axis.minValue = axis.scaledMax = axis.maxValue = 0;
			}
		}

		/// <summary>
		/// The gallery changed: orientation and sides may have changed, so each axis works out
		/// again which edge it changes, and the margins are measured anew.
		/// </summary>
		internal void K6()
		{
			foreach (Axis axis in m_axes)
			{
				if (axis.DisplayInfo == null || axis.DisplayInfo.OwnerChart == null)
					continue;
				axis.MarkChanged(false);
				if (axis.title != null)
					axis.UpdateTitleLayout();
			}
			foreach (Axis axis in m_axes)
				if (axis.DisplayInfo != null && axis.DisplayInfo.OwnerChart != null)
				{
					axis.DisplayInfo.NotifySetProp(SetPropFlag.SetMarginsMask | SetPropFlag.Layout | SetPropFlag.Repaint);
					break;
				}
		}

		/// <summary>Rounds the ranges of the auto-scaled axes, as the layout needs them.</summary>
		internal void K7()
		{
			foreach (Axis axis in m_axes)
				if (!IsCategoryAxis(axis))
					axis.RecalculateScale();
		}

		/// <summary>
		/// The chart's X axis without X values counts categories: its range comes from the point
		/// count (ChartDisplayInfo.ComputeAxisRange), not from scanning values.
		/// </summary>
		private static bool IsCategoryAxis(Axis axis)
		{
			if (!axis.IsDependent())
				return false;
			ChartCore chart = axis.DisplayInfo != null ? axis.DisplayInfo.OwnerChart : null;
			return chart == null || chart.abp == null || chart.abp.XValues2 == null || !chart.abp.XValues2.HasData;
		}

		/// <summary>
		/// The layout pass: rc (left, top, right, bottom as X, Y, Width, Height) grows by the room
		/// each visible axis needs on its side.
		/// </summary>
		internal void K8(SetPropFlag spf, ref Rectangle rc, IGraphicsEx gx)
		{
			foreach (Axis axis in m_axes)
			{
				if (axis.DisplayInfo == null || (axis.style & AxisStyle.Hide) != 0)
					continue;
				axis.MarkChanged(false);
				axis.AdjustRect(gx, ref rc, ref spf);
			}
		}

		/// <summary>
		/// The hit test: the axis whose band beside the plot holds the point, with the value there
		/// as tag. A point on an axis's scroll bar starts the axis tracking it.
		/// </summary>
		internal IUIObject KA(MarkerPaint paint, Rectangle[] clips, int x, int y, ref object objTag)
		{
			int[] offsets = new int[4];
			foreach (Axis axis in m_axes)
			{
				if (axis.DisplayInfo == null || !axis.HasValidRange())
					continue;
				int nExtent = axis.MeasureExtent(paint.m_gx, SetPropFlag.Draw);
				bool fHorizontal = axis.IsHorizontal();
				int side = Side(axis);
				Rectangle band = axis.GetBand(nExtent, offsets[side]);
				offsets[side] += nExtent;
				axis.paintBounds = band;
				axis.isTracking = axis.scrollBar != null && axis.tickCount != 0 && axis.scrollBar.ThumbBounds.Contains(x, y);
				if (axis.isTracking || band.Contains(x, y))
				{
					objTag = axis.PixelToValue(fHorizontal ? x : y);
					return axis;
				}
			}
			return null;
		}

		private static int Side(Axis axis)
		{
			return (axis.IsHorizontal() ? 1 : 0) + (axis.IsReversedPosition() ? 2 : 0);
		}

		/// <summary>
		/// The scale pass, once the plot rectangle (m_rcChart) is known and before anything is
		/// painted: pixel origins, then each axis's step, scroll view and pixels per unit over
		/// its length.
		/// </summary>
		internal void UpdateScale(PaintMarkBase pm)
		{
			foreach (Axis axis in m_axes)
				if (axis.DisplayInfo != null)
				{
					ChartDisplayInfo di = axis.DisplayInfo;
					if (di.OwnerChart != null && di.OwnerChart.abp != null && di.OwnerChart.adb != null && di.OwnerChart.ade != null)
						di.ComputeAxisRange();
					di.SetAxisOrigins();
					break;
				}
			foreach (Axis axis in m_axes)
			{
				if (axis.DisplayInfo == null)
					continue;
				ChartDisplayInfo di = axis.DisplayInfo;
				// A value axis in a pane spans only the pane: the pane's insets from both ends of
				// the plot become the axis's margins, as MarkerPaint offsets the pane's series.
				PaneCollection panes = di.ayg != null ? di.ayg : di.Panes;
				if (axis.isYAxis && panes != null && panes.Count > 1)
				{
					Pane pane = panes[axis.pane % panes.Count];
					axis.leftMargin = pane.LeftInset;
					axis.rightMargin = pane.RightInset;
				}
				else if (axis.isYAxis)
					axis.leftMargin = axis.rightMargin = 0;
				RECT rc = di.m_rcChart;
				axis.UpdateLayout(pm, axis.IsHorizontal() ? rc.Width : rc.Height);
			}
		}

		/// <summary>Grids of all visible axes; painted before the series.</summary>
		internal void PaintGrid(MarkerPaint paint)
		{
			foreach (Axis axis in m_axes)
				if (axis.DisplayInfo != null)
					axis.PaintGrid(paint);
		}

		/// <summary>Ticks, labels, titles and scroll bars of all visible axes beside the plot.</summary>
		internal void PaintAxes(MarkerPaint paint)
		{
			int[] offsets = new int[4];
			foreach (Axis axis in m_axes)
			{
				if (axis.DisplayInfo == null || !axis.HasValidRange())
					continue;
				int side = Side(axis);
				offsets[side] += axis.PaintAxis(paint, offsets[side]);
			}
		}

		[System.Runtime.CompilerServices.IndexerName("Axes")]
		internal Axis this[int n]
		{
			get { return (Axis)m_axes[n]; }
			set { m_axes[n] = value; }
		}

		public System.Collections.IEnumerator GetEnumerator()
		{
			return m_axes.GetEnumerator();
		}

		/// <summary>While suspended (data binding), scale updates wait for ResumeUpdate.</summary>
		internal void SuspendUpdate()
		{
			m_nSuspend++;
		}

		internal void ResumeUpdate()
		{
			if (m_nSuspend > 0)
				m_nSuspend--;
		}

		/// <summary>Rounds the ranges again and, if one was held back while suspended, tells the chart.</summary>
		internal void Recalculate()
		{
			if (m_nSuspend != 0)
				return;
			bool fPending = m_bPending;
			m_bPending = false;
			K2(fPending);
		}

		/// <summary>The axis at n, or null where the chart has none.</summary>
		internal Axis Item(int n)
		{
			if (n < 0 || n >= m_axes.Count)
				return null;
			return (Axis)m_axes[n];
		}

		internal AxisBase Category(int n)
		{
			return Item(n);
		}
	}
}
