using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Design;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// An axis of the chart: the X axis, the primary and the secondary Y axis.
	/// </summary>
	public partial class Axis : AxisBase
	{
		public Axis()
		{
		}

		/// <summary>
		/// A main axis (bMain) sits on the near side and, as X axis, is the chart's category axis;
		/// any other axis defaults to the far side, like the secondary Y axis on the right.
		/// </summary>
		internal Axis(bool bYAxis, bool bMain, int nAxisPos) : base(bYAxis)
		{
			isPositionSet = bMain;
			position = bMain ? AxisPosition.Default : AxisPosition.Far;
			axisPos = nAxisPos;
		}

		internal void ResetStacking()
		{
			style &= ~AxisStyle.ReverseStack;
		}

		/// <summary>
		/// The chart's GetAxisLabel event sees the label only when the axis has Notify set; the
		/// text a handler assigns replaces it.
		/// </summary>
		protected override string GetAxisLabelX(string label)
		{
			if ((style & AxisStyle.Notify) == 0 || DisplayInfo == null || DisplayInfo.OwnerChart == null)
				return label;
			AxisLabelEventArgs e = new AxisLabelEventArgs(this, label);
			DisplayInfo.OwnerChart.OnGetAxisLabel(e);
			return e.labelText;
		}

		/// <summary>
		/// A handler that sets Handled has drawn the label itself, so null is returned and the
		/// caller draws nothing.
		/// </summary>
		protected override string GetPointLabelX(string label, int series, int point)
		{
			if ((style & AxisStyle.Notify) == 0 || DisplayInfo == null || DisplayInfo.OwnerChart == null)
				return label;
			PointLabelEventArgs e = new PointLabelEventArgs(label, series, point, this);
			DisplayInfo.OwnerChart.OnGetPointLabel(e);
			if (e.HandledFlag)
				return null;
			return e.labelText;
		}

		protected override void SendScrollEvent()
		{
			if (DisplayInfo != null && DisplayInfo.OwnerChart != null)
				DisplayInfo.OwnerChart.OnUserScroll(new AxisEventArgs(this));
		}

		private void Changed(SetPropFlag flags)
		{
			if (DisplayInfo != null)
				DisplayInfo.NotifySetProp(flags);
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public YAxis AxisPos
		{
			get { return (YAxis)axisPos; }
		}

		[NotifyParentProperty(true)]
		[EldevexDescription("Axis.AutoScale")]
		[DefaultValue(true)]
		public bool AutoScale
		{
			get { return (style & AxisStyle.AutoScale) != 0; }
			set
			{
				if (value)
				{
					if (DisplayInfo != null)
						AdjustScale();
					else
						style |= AxisStyle.AutoScale;
				}
				else
					SetStyle(AxisStyle.AutoScale, false, DisplayInfo != null);
			}
		}

		[NotifyParentProperty(true)]
		[EldevexDescription("Axis.Notify")]
		[DefaultValue(false)]
		public bool Notify
		{
			get { return (style & AxisStyle.Notify) != 0; }
			set { SetStyle(AxisStyle.Notify, value, DisplayInfo != null); }
		}

		/// <summary>The number of minor steps the view can scroll over; 0 when all is in view.</summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int ScrollSize
		{
			get { return tickCount; }
		}

		/// <summary>The values at both ends of the visible part of the axis, the lower first.</summary>
		public void GetScrollView(out double dMin, out double dMax)
		{
			GetMinMax(out dMin, out dMax, true);
		}

		/// <summary>
		/// Shows only dMin..dMax, given in the axis's direction (the higher first on an inverted
		/// axis); the next layout snaps the view to whole minor steps, on a category axis out to
		/// the edges of the slots the limits reach (2 to 3 shows P2 and P3, as 1.5 to 3.5 does).
		/// An empty range zooms back out to the whole range: equal or reversed limits, as
		/// ZoomToTrackRect gives for a click in zoom mode. Before the first layout the zoom waits
		/// for it; a category axis runs as its style says, as the layout will lay out its range.
		/// </summary>
		public void Zoom(double dMin, double dMax)
		{
			bool fCategory = IsDependent() && !DisplayInfo.m_bUseXData;
			bool fInverted = fCategory ? (style & (AxisStyle.WaveProc | AxisStyle.InvertAxis)) != 0 : IsInverted();
			if (dMin == dMax || (dMin > dMax) != fInverted)
			{
				isScrolling = false;
				firstLabelIndex = tickCount = 0;
				visibleMin = ValueToScale(scaledMin);
				visibleMax = ValueToScale(scaledMax);
			}
			else
			{
				isScrolling = true;
				// a category axis's end goes out to its slot's edge, as the scale pass snaps the view
				// out to whole steps
				double s = fInverted ? -1 : 1;
				visibleMin = ValueToScale(dMin);
				visibleMax = fCategory ? s * (DrawingUtils.CeilingWithTolerance(s * dMax - 0.5) + 0.5) : ValueToScale(dMax);
			}
			RequestRepaint(true, true);
		}

		/// <summary>
		/// The X and Y axes show the chart's X axis and Y axis menus, their commands checked as
		/// the axis stands (UpdateAxisCommands pairs the main Y axis with the AxisXScroll commands).
		/// </summary>
		protected internal override int GetCmdMenu()
		{
			Chart chart = DisplayInfo.OwnerChart;
			if (this != chart.ada && this != chart.adb)
				return base.GetCmdMenu();
			chart.ael.UpdateAxisCommands(chart.Commands, this == chart.ada);
			return (int) (this == chart.ada ? CommandID.AxisY : CommandID.AxisX);
		}

		[NotifyParentProperty(true)]
		[EldevexDescription("Axis.Interlaced")]
		[DefaultValue(false)]
		public bool Interlaced
		{
			get { return (style & AxisStyle.Interlaced) != 0; }
			set { SetStyle(AxisStyle.Interlaced, value, DisplayInfo != null); }
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public AxisStyle Style
		{
			get { return style; }
			set
			{
				style = value;
				Changed(pendingChanges | SetPropFlag.Scale | SetPropFlag.Repaint);
			}
		}

		/// <summary>An inverted axis keeps its minimum above its maximum, so values run the other way.</summary>
		[NotifyParentProperty(true)]
		[EldevexDescription("Axis.Inverted")]
		[DefaultValue(false)]
		public bool Inverted
		{
			get { return (style & AxisStyle.Inverted) != 0; }
			set
			{
				if (value == Inverted)
					return;
				SetStyle(AxisStyle.Inverted, value, false);
				if (minValue != double.MaxValue && maxValue != -double.MaxValue && (minValue < maxValue) == value)
					NormalizeRanges();
				// the view, zoomed or not, turns with the range, and with it the pixels and a category
				// axis's range and scroll position, which a hit test reads before the next layout
				if ((visibleMin < visibleMax) == value)
				{
					DrawingUtils.SwapDoubles(ref visibleMin, ref visibleMax);
					pixelFactor = -pixelFactor;
				}
				if (DisplayInfo != null)
				{
					if (IsDependent() && isScrolling && !DisplayInfo.m_bUseXData)
					{
						DisplayInfo.ComputeAxisRange();
						DisplayInfo.SetScrollPosition((int) (visibleMin - scaledMin));
					}
					MarkChanged(true);
					Changed(pendingChanges | SetPropFlag.Scale | SetPropFlag.Repaint);
				}
			}
		}

		internal void ShowPointLabel(MarkerPaint pm, double dValue, ref Point point, DrawText dt)
		{
			DrawPointLabel(pm, dValue, ref point, dt);
		}

		[NotifyParentProperty(true)]
		[EldevexDescription("Axis.Pane")]
		[DefaultValue(0)]
		public int Pane
		{
			get { return pane; }
			set
			{
				pane = value;
				Changed(SetPropFlag.Layout | SetPropFlag.Repaint);
			}
		}

		/// <summary>
		/// Pixels per unit, rounded away from zero so that the sign, which tells the direction,
		/// survives for scales of less than a pixel per unit.
		/// </summary>
		internal int Factor
		{
			get
			{
				if (pixelFactor > 0)
					return Math.Max(1, (int)pixelFactor);
				if (pixelFactor < 0)
					return Math.Min(-1, (int)pixelFactor);
				return 0;
			}
		}

		internal Font MyFont
		{
			get { return EffectiveFont; }
		}

		/// <summary>The labels' font; null returns to the chart's default axis font.</summary>
		[NotifyParentProperty(true)]
		[EldevexDescription("Axis.Font")]
		public Font Font
		{
			get { return EffectiveFont; }
			set
			{
				customFont = value;
				Changed(pendingChanges | SetPropFlag.Repaint);
			}
		}

		public bool ShouldSerializeFont()
		{
			return customFont != null;
		}

		[NotifyParentProperty(true)]
		[EldevexDescription("Axis.Staggered")]
		[DefaultValue(false)]
		public bool Staggered
		{
			get { return (style & AxisStyle.Staggered) != 0; }
			set
			{
				SetStyle(AxisStyle.Staggered, value, false);
				Changed(pendingChanges | SetPropFlag.Repaint);
			}
		}

		/// <summary>
		/// The distance between two labels. 0 lets the axis compute it; reading gives the step in
		/// use, computed or set.
		/// </summary>
		[NotifyParentProperty(true)]
		[EldevexDescription("Axis.Step")]
		[DefaultValue(0.0)]
		public double Step
		{
			get { return Math.Abs(stepBase); }
			set
			{
				stepBase = value;
				if (value <= 0 && minorStep < 0)
					minorStep = 0;
				Changed(pendingChanges | SetPropFlag.ScaleInterval | SetPropFlag.Repaint);
			}
		}

		public bool ShouldSerializeStep()
		{
			return stepBase > 0;
		}

		[NotifyParentProperty(true)]
		[EldevexDescription("Axis.LabelAngle")]
		[DefaultValue((short)0)]
		public short LabelAngle
		{
			get { return labelAngle; }
			set
			{
				labelAngle = value;
				Changed(pendingChanges | SetPropFlag.Repaint);
			}
		}

		public string GetAxisLabel(string label)
		{
			return GetAxisLabelX(label);
		}

		/// <summary>The major step as stored: negative when the axis computed it.</summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public double StepBase
		{
			get { return stepBase; }
			set
			{
				stepBase = value;
				Changed(pendingChanges | SetPropFlag.ScaleInterval | SetPropFlag.Repaint);
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public LineInfo GridInfo
		{
			get { return ((IAxisBase)this).GridInfo; }
		}

		[NotifyParentProperty(true)]
		[EldevexDescription("Axis.FirstLabel")]
		[DefaultValue(0)]
		public int FirstLabel
		{
			get { return firstLabel; }
			set
			{
				firstLabel = value;
				Changed(SetPropFlag.Repaint);
			}
		}

		internal ILabelList GetILabelList(out int lines)
		{
			return GetLabelList(out lines);
		}

		/// <summary>How many units one label stands for; labels fall on its multiples.</summary>
		[NotifyParentProperty(true)]
		[EldevexDescription("Axis.LabelValue")]
		[DefaultValue(1.0)]
		public double LabelValue
		{
			get { return labelValue; }
			set
			{
				labelValue = value;
				Changed(pendingChanges | SetPropFlag.ScaleInterval | SetPropFlag.Repaint);
			}
		}

		public string GetPointLabel(string label, int series, int point)
		{
			return GetPointLabelX(label, series, point);
		}

		/// <summary>The distance between minor ticks; 0 follows the major step.</summary>
		[NotifyParentProperty(true)]
		[EldevexDescription("Axis.MinorStep")]
		[DefaultValue(0.0)]
		public double MinorStep
		{
			get { return Math.Abs(minorStep); }
			set
			{
				minorStep = value;
				Changed(SetPropFlag.ScaleInterval | SetPropFlag.Repaint);
			}
		}

		public bool ShouldSerializeMinorStep()
		{
			return minorStep > 0;
		}

		/// <summary>The base of a logarithmic scale, 0 for a linear one.</summary>
		[NotifyParentProperty(true)]
		[EldevexDescription("Axis.LogBase")]
		[DefaultValue(0.0)]
		public double LogBase
		{
			get { return logBase; }
			set
			{
				logBase = value;
				RecalculateScale();
				Changed(pendingChanges | SetPropFlag.Scale | SetPropFlag.Repaint);
			}
		}

		/// <summary>Data values are divided by it before their labels are formatted.</summary>
		[NotifyParentProperty(true)]
		[EldevexDescription("Axis.ScaleUnit")]
		[DefaultValue(1.0)]
		public double ScaleUnit
		{
			get { return scaleUnit; }
			set
			{
				scaleUnit = value;
				Changed(pendingChanges | SetPropFlag.Repaint);
			}
		}

		/// <summary>Labels shown instead of values, one per category or per LabelValue.</summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public LabelList Label
		{
			get
			{
				if (labels == null)
				{
					labels = new LabelList(DisplayInfo);
					labels.dependentAxis = IsDependent();
				}
				return labels;
			}
		}

		/// <summary>Special ranges of the axis with their own colours, fonts and gridlines.</summary>
		[NotifyParentProperty(true)]
		[EldevexDescription("Axis.Sections")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AxisSectionCollection Sections
		{
			get
			{
				if (sections == null)
				{
					sections = new AxisSectionCollection(this);
					DrawingUtils.SetDisplayInfoRecursive(sections, DisplayInfo);
				}
				return sections;
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public double[] CustomSteps
		{
			get { return customSteps; }
			set
			{
				customSteps = value != null && value.Length != 0 ? value : null;
				Changed(pendingChanges | SetPropFlag.ScaleInterval | SetPropFlag.Repaint);
			}
		}
	}
}
