/*
 * An abstract chart axis that tracks a data range, rounds it into a scale, picks a label step and
 * maps values to pixels, with an optional scroll window. The raw range (minValue/maxValue) and the
 * rounded range (scaledMin/scaledMax) start as double.MaxValue and -double.MaxValue, which mark
 * them as empty. Data arrives through ExpandRange, RecalculateScale rounds the range, and
 * CalculateStep derives the major and minor steps. UpdateScroll then sets the visible window,
 * UpdateFactor sets pixels per scale unit, and ValueToPixel and PixelToValue convert with those
 * results. Property setters report changes through DisplayInfo.NotifySetProp, and pendingChanges,
 * set by MarkChanged, names the chart side the axis occupies. Persistence goes through one
 * Serialize method for both loading and saving, and scroll-bar dragging moves firstLabelIndex.
 */
namespace SysaVo.ChartFX
{
 using System;
 using System.Drawing;
 using System.ComponentModel;
 using System.Globalization;
 using System.Windows.Forms;
 using SysaVo.ChartFX.Design;
 using B = SysaVo.ChartFX.Base;

 /// <summary>
 /// Base class for axes
 /// </summary>
 [TypeConverter (typeof (ExpandableObjectConverter))]
 public abstract partial class AxisBase : AxisSectionBase, B.IAxisBase, B.IRequiresDisplayInfo, IDisposable,
  B.IPersistable, B.IUIObjPaint, B.IUIObjectTrack, B.IUIObject
 {
  /// <summary>
  /// Tolerance used by RotateLabelSize so that a sine or cosine near zero is never used as a
  /// divisor.
  /// </summary>
  internal const double Epsilon = 1e-13;
  internal int labelCount;
  internal bool isYAxis;
  /// <summary>
  /// Reported by IAxisBase.AxisPos and used to build the "Axis{n}" id in IUIObject.GetString.
  /// </summary>
  internal int axisPos;
  /// <summary>
  /// minValue and maxValue hold the sentinels until data or the user sets them. scaledMin and
  /// scaledMax are the rounded copy that painting uses. A negative stepBase or minorStep means the
  /// value was computed, so CalculateStep replaces it on the next call; a positive one is kept.
  /// pixPerUnit is the pixel density that AdjustRange and GetScrollTickCount apply.
  /// </summary>
  internal double minValue, maxValue, scaledMin, scaledMax, stepBase, minorStep, pixPerUnit;
  /// <summary>
  /// Scroll state counted in minor steps: tickCount is the number of steps hidden from view, and
  /// firstLabelIndex is how many of them lie before the window. SetScrollOffset keeps
  /// firstLabelIndex within 0..tickCount.
  /// </summary>
  internal int tickCount, firstLabelIndex;
  /// <summary>
  /// logBase 0 means a linear axis; any other value makes ValueToScale and ScaleToValue work in
  /// logarithms. scaleUnit divides values before they are formatted, and labelValue is the multiple
  /// that a rounded step is raised to.
  /// </summary>
  internal double logBase, scaleUnit, labelValue;
  /// <summary>
  /// Label rotation in degrees; 0 means no rotation, so RotateLabelSize and GetRotatedSize are
  /// skipped.
  /// </summary>
  internal short labelAngle;
  internal int firstLabel;
  internal Line axisLine;
  internal AxisPosition position;
  internal int separation;
  // the room along the axis a label takes, as the step was computed for (CalculateStep)
  internal int labelRoom;
  /// <summary>
  /// isPositionSet on a non-Y axis makes IsDependent true. isScrolling makes CalculateStep and
  /// CalculateScrollRange measure the visible window instead of the full range.
  /// </summary>
  internal bool isPositionSet, isScrolling;
  /// <summary>
  /// Side flag (Top, Bottom, Left or Right) computed by MarkChanged. It is OR-ed into notifications
  /// so the layout re-measures that side.
  /// </summary>
  internal B.SetPropFlag pendingChanges;
  /// <summary>
  /// The visible window is in scale units, which are logarithms when logBase is nonzero.
  /// pixelFactor is pixels per scale unit, set by UpdateFactor.
  /// </summary>
  internal double visibleMin, visibleMax, pixelFactor;
  /// <summary>
  /// Bit flags that every query tests with masks; the constructor default equals the default used
  /// by Serialize.
  /// </summary>
  internal AxisStyle style;
  internal Title title;
  internal LabelList labels;
  internal ValueFormat labelsFormat;
  internal ValueFormat dataFormat;
  internal int pane, leftMargin, rightMargin;
  internal Font customFont;
  internal LabelList keyLabels;
  /// <summary>
  /// Null when there are no custom steps; Serialize turns a loaded empty array into null.
  /// </summary>
  internal double[] customSteps;
  internal ScrollBarState scrollBar;
  internal int activeSection;
  /// <summary>
  /// Together with a chart style bit, this enables the pixPerUnit caps in AdjustRange and
  /// GetScrollTickCount.
  /// </summary>
  internal bool allowDataStep;
  /// <summary>
  /// Bounds reported by IUIObjPaint.GetPaintLocation.
  /// </summary>
  internal Rectangle paintBounds;
  /// <summary>
  /// While set, the hit type is AxisScrollBar instead of Axis; EndMouseTrack clears it.
  /// </summary>
  internal bool isTracking;
  /// <summary>
  /// Rebuilt by ScaleFactory at the start of both CalculateStep and RecalculateScale, so it
  /// reflects the current settings.
  /// </summary>
  internal IValueScale scaleStrategy;
  internal AxisSectionCollection sections;

  /// <summary>
  /// Build a text for an axis label
  /// </summary>
  /// <param name="label">Source text</param>
  /// <returns>Destination text</returns>
  protected abstract string GetAxisLabelX(string label);

  /// <summary>
  /// Build a text for a point label
  /// </summary>
  /// <param name="label">Source text</param>
  /// <param name="series">Source data index</param>
  /// <param name="point">Source data index</param>
  /// <returns>Destination text</returns>
  protected abstract string GetPointLabelX(string label, int series, int point);

  /// <summary>
  /// Constructs a default instance of an axis
  /// </summary>
  protected AxisBase()
   : this (true)
  {
  }

  /// <summary>
  /// Both constructors lead here; the protected one passes true, so a default instance is a Y axis.
  /// Only an X axis gets a pixel density of 40 and zero decimals; a Y axis keeps pixPerUnit 0,
  /// which disables the density caps.
  /// </summary>
  internal AxisBase (bool bYData)
  {
   isYAxis = bYData;
   labelsFormat = new ValueFormat (this);
   dataFormat = null;
   if (!isYAxis)
   {
    pixPerUnit = 40.0;
    labelsFormat.Decimals = 0;
   }
   scaleUnit = labelValue = 1;
   // The same constant is the default in Serialize, so an unchanged style compares as default
   // there.
   style = (AxisStyle)0xE03828;
   // With the range reversed at the sentinels, the first value given to ExpandRange is below
   // double.MaxValue and above -double.MaxValue. That value therefore becomes both the minimum and
   // the maximum.
   scaledMin = minValue = double.MaxValue;
   scaledMax = maxValue = -double.MaxValue;
   pixelFactor = 1;
   separation = 4;
   position = AxisPosition.Default;
   activeSection = -1;
   MajorTickMark = TickMark.Outside;
   MinorTickMarkKind = TickMark.Inside;
  }

  /// <summary>
  /// The same code both saves and loads: each act.Serialize call takes the current value plus a
  /// default, and on load it yields the stored value. The FileMask bits decide which sections are
  /// processed. FileVersion gates the entries that only newer files carry.
  /// </summary>
  void B.IPersistable.Serialize (bool fSaving, B.IPersistBase act)
  {
   // The style from before the call is kept so that, on a load without the Scale section, the Hide
   // bit can be restored after Style has been read.
   AxisStyle axsOld = style;
   style = (AxisStyle)act.Serialize ("Style", (Enum)style, (Enum)(AxisStyle)0xE03828);

   FileMask mask = (FileMask)act.FileMask;

   // Serialize Properties
   if ((act.Flags & B.PersFlags.Properties) != 0)
   {
    // With the Properties flag set, single style bits are also persisted as named booleans, each
    // folded back into uiStyle. Files from version 28 on carry three more bits.
    uint uiStyle = (uint)style;

    uiStyle = DrawingUtils.SerializeFlag (act, "AutoScale", uiStyle, (uint)AxisStyle.AutoScale, true, true);
    uiStyle = DrawingUtils.SerializeFlag (act, "Notify", uiStyle, (uint)AxisStyle.Notify, false, true);
    uiStyle = DrawingUtils.SerializeFlag (act, "Visible", uiStyle, (uint)AxisStyle.Hide, true, false);
    uiStyle = DrawingUtils.SerializeFlag (act, "ForceZero", uiStyle, (uint)AxisStyle.ForceZeroInScaling, true, true);
    if (act.FileVersion >= 28)
    {
     uiStyle = DrawingUtils.SerializeFlag (act, "Staggered", uiStyle, (uint)AxisStyle.Staggered, false, true);
     uiStyle = DrawingUtils.SerializeFlag (act, "Interlaced", uiStyle, (uint)AxisStyle.Interlaced, false, true);
     uiStyle = DrawingUtils.SerializeFlag (act, "Inverted", uiStyle, (uint)AxisStyle.Inverted, false, true);
    }

    style = (AxisStyle)uiStyle;
   }

   // Serialize Lines and scales section
   if ((mask & FileMask.Lines_n_Scales) != 0)
   {
    labelsFormat = (ValueFormat)act.Serialize ("LabelsFormat", labelsFormat, "ValueFormat", B.ObjFlags.None);
    dataFormat = (ValueFormat)act.Serialize ("DataFormat", dataFormat, "ValueFormat", B.ObjFlags.None);
    // Loaded formats need their back-pointer to this axis.
    if (!fSaving)
    {
     if (labelsFormat != null) labelsFormat.owningAxis = this;
     if (dataFormat != null) dataFormat.owningAxis = this;
    }
    act.Serialize ("LogBase", ref logBase, 0);
    act.Serialize ("LabelAngle", ref labelAngle, (short)0);
    SerializeSettings (fSaving, act);
    act.Serialize ("FirstLabel", ref firstLabel, 0);
    axisLine = (Line)act.Serialize ("Line", axisLine, "Line", B.ObjFlags.None);
    position = (AxisPosition)act.Serialize ("Position", (Enum)position, (Enum)AxisPosition.Default);
    act.Serialize ("Separation", ref separation, 4);
    if (act.FileVersion >= 15)
    {
     // A local copy is passed by ref, and it is written back to the field only when loading.
     Color clrTmp = alternateColorValue;
     act.Serialize ("AlternateColor", ref clrTmp, Color.Empty);
     if (!fSaving) alternateColorValue = clrTmp;
    }
   }

   // Serialize Labels section
   if ((mask & FileMask.Labels) != 0)
   {
    labels = (LabelList)act.Serialize ("LabelList", labels,
     "LabelList", B.ObjFlags.FalsePresent);
    keyLabels = (LabelList)act.Serialize ("KeyList", keyLabels,
     "LabelList", B.ObjFlags.FalsePresent);
    // After loading, the label lists learn whether this axis is dependent, which depends on
    // isYAxis and isPositionSet as they stand at this point.
    if (!fSaving)
    {
     if (labels != null) labels.dependentAxis = IsDependent ();
     if (keyLabels != null) keyLabels.dependentAxis = IsDependent ();
    }
   }

   // Serialize Axis Header
   if ((mask & FileMask.Header) != 0)
   {
    customFont = (Font)act.SerializeAsFont ("Font", customFont, B.ObjFlags.None);
    // Files before version 20 store the text color in the header section.
    if (act.FileVersion < 20)
    {
     Color cTmp = textColorValue;
     act.Serialize ("TextColor", ref cTmp, Color.Empty);
     textColorValue = cTmp;
    }
   }

   // When a position has been set, the current isYAxis is passed as the default; otherwise true
   // is.
   bool fYDefault = isPositionSet ? isYAxis : true;
   act.Serialize ("YAxis", ref isYAxis, fYDefault);

   // Serialize Scale section
   if ((mask & FileMask.Scale) != 0)
   {
    // When saving an auto-scaled axis, the current Min and Max are passed as their own defaults.
    // In every other case the empty sentinels are the defaults.
    if (fSaving && (style & AxisStyle.AutoScale) != 0)
    {
     act.Serialize ("Min", ref minValue, minValue);
     act.Serialize ("Max", ref maxValue, maxValue);
    }
    else
    {
     act.Serialize ("Min", ref minValue, double.MaxValue);
     act.Serialize ("Max", ref maxValue, -double.MaxValue);
    }
    act.Serialize ("ScrollMin", ref visibleMin, visibleMin);
    act.Serialize ("ScrollMax", ref visibleMax, visibleMax);
    // After loading, the scaled range restarts from the raw range, so a later RecalculateScale
    // rounds it again.
    if (!fSaving)
    {
     scaledMin = minValue;
     scaledMax = maxValue;
     ReCalculateLogAxis();
    }
    // A computed (negative) step is passed as its own default; a user step or zero has 0 as its
    // default. minorStep is handled the same way.
    act.Serialize ("Step", ref stepBase, stepBase >= 0 ? 0 : stepBase);
    act.Serialize ("MinorStep", ref minorStep, minorStep >= 0 ? 0 : minorStep);
    act.Serialize ("ScaleUnit", ref scaleUnit, 1);
    act.Serialize ("LabelValue", ref labelValue, 1);
    // The PixPerUnit default mirrors the constructor: 0 for a Y axis, 40 for an X axis.
    double dFactor = this.YAxis ? 0 : 40;
    act.Serialize ("PixPerUnit", ref pixPerUnit, dFactor);
    if (act.FileVersion >= 7)
    {
     // On a load with properties, an empty array is supplied to be filled. An array that is still
     // empty afterwards becomes null, so "no custom steps" is always null.
     if (!fSaving && customSteps == null && (act.Flags & B.PersFlags.Properties) != 0)
      customSteps = new double[0];
     customSteps = (double[])act.Serialize ("CustomSteps", customSteps, string.Empty, B.ObjFlags.Array);
     if (customSteps != null && customSteps.Length == 0) customSteps = null;
    }
   }
   else
   if (!fSaving)
   {
    // A load that skips the Scale section keeps the Hide bit from before the call, whatever Style
    // carried.
    style &= ~AxisStyle.Hide;
    style |= (axsOld & AxisStyle.Hide);
   }

   // Serialize Scale Title; it is read into the axis's own, whose side and alignment a file
   // leaves out as defaults
   if ((mask & FileMask.Title) != 0)
    title = (Title)act.Serialize ("Title", fSaving ? title : Title,
     "Title", B.ObjFlags.None);

   // Pane and Sections exist only in files from version 20 on.
   if (act.FileVersion >= 20)
   {
    act.Serialize ("Pane", ref pane, 0);
    sections = (AxisSectionCollection)act.Serialize ("Sections", sections,
     "AxisSectionCollection", B.ObjFlags.FalsePresent);
   }
  }

  /// <summary>
  /// ClearLabels also posts a repaint when DisplayInfo is attached. The grid lines are dropped and
  /// the custom font is handed to DisposeFont.
  /// </summary>
  void IDisposable.Dispose()
  {
   ClearLabels();

   GridLine = null;
   MinorGridLine = null;
   DrawingUtils.DisposeFont (ref customFont, false);
  }

  /// <summary>
  /// Attaches the display info, then passes it to every owned child, forces the axis line to the
  /// grid element color, and recomputes pendingChanges without invalidating the layout.
  /// </summary>
  void B.IRequiresDisplayInfo.SetDisplayInfo(B.IDisplayInfo comms)
  {
   AttachDisplayInfo (comms);
   DrawingUtils.SetDisplayInfoRecursive (labels, DisplayInfo);
   DrawingUtils.SetDisplayInfoRecursive (keyLabels, DisplayInfo);
   DrawingUtils.SetDisplayInfoRecursive (title, DisplayInfo);
   DrawingUtils.SetDisplayInfoRecursive (axisLine, DisplayInfo);
   DrawingUtils.SetDisplayInfoRecursive (sections, DisplayInfo);
   if(axisLine != null)
    axisLine.elementColor=B.ElementColor.Grid;
   MarkChanged (false);
  }

  void B.IUIObjPaint.GetPaintLocation (out object Id, out Rectangle rectBound)
  {
   // The paint id is the owning chart's plot object, so the axis paints as part of the plot area
   // within paintBounds.
   Id = DisplayInfo.OwnerChart.PlotObject;
   rectBound = paintBounds;
  }

  ///<summary>The grid line of the axis</summary>
  B.LineInfo B.IAxisBase.GridInfo
  {
   // The line is created on first use, so these getters never pass null to GetLineInfo; the axis
   // line is also built with CreateGridLine.
   get
   {
    if(GridLine == null)
     GridLine = CreateGridLine();
    return GetLineInfo (GridLine);
   }
  }

  ///<summary>The line that represents the Axis (axis border)</summary>
  B.LineInfo B.IAxisBase.LineInfo
  {
   get
   {
    if(axisLine == null)
     axisLine = CreateGridLine();
    return GetLineInfo(axisLine);
   }
  }

  ///<summary>The minor grid line of the axis</summary>
  B.LineInfo B.IAxisBase.MinorGridInfo
  {
   get
   {
    if(MinorGridLine == null)
     MinorGridLine = CreateGridLine();
    return GetLineInfo(MinorGridLine);
   }
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  double B.IAxisBase.StepBase
  {
   get
   {
    return stepBase;
   }
   // A positive value here is kept by CalculateStep; zero or a negative value lets it be
   // recomputed.
   set
   {
    stepBase = value;
   }
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  double B.IAxisBase.MinorStep
  {
   get
   {
    return minorStep;
   }
   set
   {
    minorStep = value;
   }
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  int B.IAxisBase.AxisPos
  {
   get
   {
    return axisPos;
   }
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  int B.IAxisBase.FirstLabel
  {
   get
   {
    return firstLabel;
   }
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  AxisStyle B.IAxisBase.Style
  {
   get
   {
    return style;
   }
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  double B.IAxisBase.Factor
  {
   get
   {
    return pixelFactor;
   }
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  int B.IAxisBase.Pane
	{
		get
		{
			return (pane);
		}
	}

  /// <summary>
  /// May return null when no custom steps are set.
  /// </summary>
  double[] B.IAxisBase.CustomStepsArray
  {
   get
   {
    return customSteps;
   }
  }
  /// <summary>
  /// Interface implementation
  /// </summary>
  int B.IAxisBase.Decimals
  {
   get
   {
    return labelsFormat.Decimals;
   }
   set
   {
    labelsFormat.Decimals = value;
   }
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  AxisFormat B.IAxisBase.Format
  {
   get
   {
    return labelsFormat.Format;
   }
   set
   {
    labelsFormat.Format = value;
   }
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  double B.IAxisBase.ScaleUnit
  {
   get
   {
    return scaleUnit;
   }
   set
   {
    scaleUnit = value;
   }
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  double B.IAxisBase.LabelValue
  {
   get
   {
    return labelValue;
   }
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  B.IValueFormat B.IAxisBase.GetValueFormat(bool all)
  {
   return GetValueFormat(all);
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  B.ILabelList B.IAxisBase.GetILabelList(out int lines)
  {
   return GetLabelList(out lines);
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  string B.IAxisBase.GetAxisLabel(string str)
  {
   return GetAxisLabelX(str);
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  string B.IAxisBase.GetPointLabel(string str, int series, int point)
  {
   return GetPointLabelX(str, series, point);
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  void B.IAxisBase.CalculateStep(B.PaintMarkBase pm, int dwSpace)
  {
   CalculateStep(pm, dwSpace);
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  void B.IAxisBase.FitNewValue(double d)
  {
   // Ignored unless AutoScale is on; see ExpandRange.
   ExpandRange(d);
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  void B.IAxisBase.GetMinMax(out double dMin, out double dMax, bool fMM)
  {
   GetMinMax(out dMin, out dMax, fMM);
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  Font B.IAxisBase.MyFont
  {
   get
   {
    return EffectiveFont;
   }
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  void B.IAxisBase.ShowPointLabel(B.PaintMarkBase pm, double dValue, ref Point point, B.DrawText dt)
  {
   DrawPointLabel(pm, dValue, ref point, dt);
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  double B.IAxisBase.Min
  {
   get
   {
    return minValue;
   }
   // Unlike the public Min setter, this one neither changes AutoScale nor treats the sentinels
   // specially. It sets both the raw and the scaled minimum, then notifies.
   set
   {
    scaledMin = minValue = value;
    NotifyScaleChanged();
   }
  }

  /// <summary>
  /// Interface implementation
  /// </summary>
  double B.IAxisBase.Max
  {
   get
   {
    return maxValue;
   }
   set
   {
    scaledMax = maxValue = value;
    NotifyScaleChanged();
   }
  }

  /// <summary>
  /// Returns the line's info with the line's Color written into it.
  /// </summary>
  internal B.LineInfo GetLineInfo (Line g3d)
  {
   B.LineInfo info = g3d.lineInfo;
   info.Color = g3d.Color;
   return info;
  }

  /// <summary>
  /// True if any of the given bits is set.
  /// </summary>
  internal bool HasStyle (AxisStyle Style)
  {
   return ((style & Style) != 0);
  }

  /// <summary>
  /// Sets or clears the bits; a repaint is requested only when fPaint is true.
  /// </summary>
  internal void SetStyle (AxisStyle Style, bool bEnable, bool fPaint)
  {
   if(bEnable)
    style |= Style;
   else
    style &= ~ Style;
   if(fPaint)
    DisplayInfo.NotifySetProp (B.SetPropFlag.Repaint);
  }

  /// <summary>
  /// Fits a label box rotated by nAngle for the DiagonalX style. On a horizontal axis, the room
  /// along the axis is w·cos+h·sin capped at h/sin, and the height becomes w·sin+h·cos/2. For
  /// example, 60×20 at 45°: 56 is capped to 28, and the height is 49, giving 28×49. A vertical axis
  /// uses the mirrored formulas with the cap at h/cos.
  /// </summary>
  private static void RotateLabelSize(bool fHorizontal, ref Size sizeAux, int nAngle)
  {
   if(nAngle==0) return;
   double d8=DrawingUtils.DegreesToRadians(nAngle);
   double dOSi=Math.Abs(Math.Sin(d8));
   double dOCo=Math.Abs(Math.Cos(d8));
   if(fHorizontal)
   {
    int iHe=(int)(sizeAux.Width*dOCo + sizeAux.Height*dOSi);
    if(dOSi > Epsilon)
    {
     int iLimitY = (int)(sizeAux.Height / dOSi);
     if(iLimitY < iHe) iHe=iLimitY;
    }

    sizeAux.Height=(int)(sizeAux.Width*dOSi + sizeAux.Height*dOCo/2);
    sizeAux.Width=iHe;
   }
   else
   {
    int iWi=(int)(sizeAux.Width*dOSi + sizeAux.Height*dOCo);
    if(dOCo > Epsilon)
    {
     int iLimitX = (int)(sizeAux.Height / dOCo);
     if(iLimitX < iWi) iWi=iLimitX;
    }

    sizeAux.Width=(int)(sizeAux.Width*dOCo + sizeAux.Height*dOSi);
    sizeAux.Height=iWi;
   }
  }

  /// <summary>
  /// Picks the major step, stored negative to mark it as computed. This runs only when no positive
  /// user step exists and the range is not empty. The range is divided by the number of padded
  /// labels that fit along nLengthInPixel. Every path ends by defaulting minorStep to the major
  /// step.
  /// </summary>
  internal void CalculateStep (B.PaintMarkBase pm, int nLengthInPixel)
  {
   scaleStrategy = ScaleFactory.Create (this);
   if (!(stepBase > 0) &&
    scaledMin != double.MaxValue)
   {
    // A log axis steps by one decade: base 10 with scaledMin 250 gives floor(log 250) = 2, so the
    // step is -100.
    if (logBase != 0)

     // If Log axis... the step is 1 decade
     stepBase = -Math.Pow (logBase, Math.Floor (ValueToScale (scaledMin)));
    else
    {
     nLengthInPixel -= leftMargin + rightMargin;
     int iStep;
     double dRange;
     // Data-driven strategies measure the raw data range unless scrolling; otherwise the visible
     // window or the scaled range is measured.
     if (scaleStrategy.DataDriven && !isScrolling)
      dRange = maxValue - minValue;
     else
      dRange = isScrolling ? Math.Abs (visibleMax-visibleMin) : Math.Abs (scaledMax-scaledMin);
     // When the margins leave no room, the whole range becomes a single step.
     if (nLengthInPixel < 0)
     {
      stepBase = -Math.Abs (dRange);
      return ;
     }
     dRange = AdjustRange (dRange, nLengthInPixel);

     if (dRange == 0)
      stepBase = 0;
     else
     {
      bool fYAc;

      Size sizeText;
      int nAngle;
      MeasureLabels (pm.m_gx, false, out sizeText, out nAngle);
      // The width is padded by the font size and the height by half of itself, so neighbouring
      // labels keep a gap.
      sizeText.Width += (int)EffectiveFont.Size;
      sizeText.Height = 3*sizeText.Height/2;
      if (labelAngle != 0)
       if ((style & AxisStyle.DiagonalX) != 0)
        RotateLabelSize (IsHorizontal (), ref sizeText, labelAngle);
       else
        DrawingUtils.GetRotatedSize (ref sizeText, labelAngle);
      fYAc = IsHorizontal ();
      // Records the room per label along the axis that this step was computed for.
      labelRoom = fYAc ? sizeText.Width : sizeText.Height;
      // Doubles the usable length, matching the doubled extent that AddLayoutExtent reserves for
      // staggered labels; 3D horizontal axes are the exception.
      if ((style & AxisStyle.Staggered) != 0)
      {
       if (!pm.m_b3DViewVal || !fYAc)
        nLengthInPixel *= 2;
      }

      // In 3D, the origin and a point nLengthInPixel along the axis are projected, and the label
      // count comes from the projected displacement. Unless the axis is horizontal with YConstant,
      // the vertical displacement is counted too and the larger count wins.
      if (pm.m_b3DViewVal)
      {
       int iDe, iDe2;
       B.Point3D point3D = new B.Point3D ();
       {
        point3D.x = point3D.y = point3D.z = 0;
        Point pieT = pm.m_px3D.Proyect (ref point3D);
        if (fYAc)
         point3D.x=nLengthInPixel;
        else
         point3D.y=nLengthInPixel;
        Point pieT2 = pm.m_px3D.Proyect (ref point3D);
        iDe2 = Math.Abs (pieT2.X - pieT.X) / sizeText.Width;
        if (!fYAc || (style & AxisStyle.YConstant) == 0)
        {
         iDe = Math.Abs (pieT2.Y - pieT.Y) / sizeText.Height;
         iStep = Math.Max (iDe, iDe2);
        }
        else
         iStep = iDe2;
       }
      }
      else
       if (fYAc)
        iStep = (nLengthInPixel/sizeText.Width);
       else
        iStep = (nLengthInPixel/sizeText.Height);
      // At least one label is assumed, so a slot too small for any label gives one step over the
      // whole range. For example, range 100, 400 px and a 40 px label give 10 labels and a step of
      // 10.
      double dStep = Math.Abs (dRange / Math.Max (iStep, 1));

      // The strategy rounds the step to a scale-friendly value only when FullRoundScale is off and
      // the labels are not rotated.
      if (((style & AxisStyle.FullRoundScale) == 0) && nAngle == 0)
       dStep = scaleStrategy.Convert (dStep, dRange);
      if (dStep == 0) stepBase = -1;
      else
      {
       // Rotated labels or a labelValue other than 1 raise the step to a whole multiple of
       // labelValue; for example, 12 with labelValue 5 becomes 15.
       if (nAngle != 0 || labelValue != 1)
        dStep = DrawingUtils.CeilingWithTolerance (dStep/labelValue) * labelValue;
       stepBase = -dStep;
      }
     }
    }
   }
   if (minorStep <= 0)

    // Set the minor grid in default
    minorStep = -Math.Abs (stepBase);
  }

  /// <summary>
  /// Applies SwapDoubles to both the raw and the scaled pair. ExpandRange calls this on inverted
  /// axes before comparing.
  /// </summary>
  internal void NormalizeRanges ()
  {
   DrawingUtils.SwapDoubles (ref minValue, ref maxValue);
   DrawingUtils.SwapDoubles (ref scaledMin, ref scaledMax);
  }

  /// <summary>
  /// Widens the range so it includes d, but only while AutoScale is on and d is not an empty value.
  /// Each change sets MinOrMaxRecalculateAxis so the axis is re-laid out.
  /// </summary>
  internal void ExpandRange (double d)
  {
   if ((style & AxisStyle.AutoScale) == 0 || SeriesData.IsEmptyValue (d))
    return ;

   if ((style & AxisStyle.Inverted) == 0)
   {
    if (d < minValue)
    {
     scaledMin = minValue = d;
     DisplayInfo.m_dwFlags |= B.ScaleFlags.MinOrMaxRecalculateAxis;
    }
    if (d > maxValue)
    {
     scaledMax = maxValue = d;
     DisplayInfo.m_dwFlags |= B.ScaleFlags.MinOrMaxRecalculateAxis;
     return ;
    }
   }
   else
   {
    // On an inverted axis minValue holds the high end and maxValue the low end. Therefore a
    // smaller d lowers maxValue and a larger d raises minValue.
    if (minValue < maxValue || minValue == double.MaxValue)
     NormalizeRanges();

    // Make sure it adjusts
    if (d < maxValue)
    {
     scaledMax = maxValue = d;
     DisplayInfo.m_dwFlags |= B.ScaleFlags.MinOrMaxRecalculateAxis;
    }
    if (d > minValue)
    {
     scaledMin = minValue = d;
     DisplayInfo.m_dwFlags |= B.ScaleFlags.MinOrMaxRecalculateAxis;
    }
   }
  }

  /// <summary>
  /// The data format is used only when fAll asks for it and one exists; otherwise the labels format
  /// is used.
  /// </summary>
  internal ValueFormat GetValueFormat (bool fAll)
  {
   if (!fAll || dataFormat == null)
    return labelsFormat;
   return dataFormat;
  }

  /// <summary>
  /// With bGetScroll false, the visible window is returned raw, in scale units. With it true, the
  /// window is converted back to values and ordered low to high: on a base-10 log axis, a window of
  /// 3..1 gives 1 and 1000.
  /// </summary>
  internal void GetMinMax (out double dMin, out double dMax, bool bGetScroll)
  {
   if (!bGetScroll)
   {
    dMin = visibleMin;
    dMax = visibleMax;
    return ;
   }
   if (visibleMin < visibleMax)
   {
    dMin = ScaleToValue (visibleMin);
    dMax = ScaleToValue (visibleMax);
    return ;
   }
   dMin = ScaleToValue (visibleMax);
   dMax = ScaleToValue (visibleMin);
  }

  /// <summary>
  /// The custom font wins; otherwise the chart's default axis font is used.
  /// </summary>
  internal Font EffectiveFont
  {
   get
   {
    if (customFont != null)
     return customFont;
    return DisplayInfo.OwnerChart.DefaultAxisFont;

   }
  }

  /// <summary>
  /// The text comes from the chart's point-label format when one is set; otherwise it is the data
  /// format of dValue/scaleUnit. GetPointLabelX may rewrite it or return null to skip drawing.
  /// CurrentObject is cleared while drawing and then restored.
  /// </summary>
  internal void DrawPointLabel (B.PaintMarkBase pm, double dValue, ref Point l, B.DrawText dt)
  {
   string scValue;
   if (DisplayInfo.OwnerChart.PointLabelFormat != null)
    scValue = DisplayInfo.GetInfoString (pm, DisplayInfo.OwnerChart.PointLabelFormat, HitType.FixtureSubtext,
     pm.m_nCurSer, pm.m_nCurVal, B.GetInfoStringFlag.None, null);
   else
    scValue = GetValueFormat (true).FormatNumber (dValue/scaleUnit);
   scValue = GetPointLabelX (scValue, pm.m_nCurSer, pm.m_nCurVal);
   if (scValue != null)
   {
    object bakCurObj = pm.m_gx.CurrentObject;
    pm.m_gx.CurrentObject = null;
    dt.DrawString(pm.m_gx, pm.m_fontLabels, scValue, l);
    pm.m_gx.CurrentObject = bakCurObj;
   }
  }

  /// <summary>
  /// Pixel length of a value measured from scale zero, rounded; GetLabelRect uses it to size the
  /// slot of one step.
  /// </summary>
  private int ValueToLength (double dValue)
  {
   return (int)(ValueToScale (dValue) * pixelFactor + 0.5);
  }

  /// <summary>
  /// Pixels per scale unit over the visible window after the margins: 500 px with 10+10 margins
  /// over a 0..48 window gives 480/48 = 10. An empty range or a zero-width window gives 1.
  /// </summary>
  internal void UpdateFactor (int nLength)
  {
   nLength -= leftMargin + rightMargin;
   pixelFactor = scaledMin != double.MaxValue && visibleMax != visibleMin ? nLength / (visibleMax - visibleMin) : 1;
  }

	/// <summary>
	/// The offset from visibleMin times pixelFactor is rounded by +0.5, and the value is clamped so
	/// the int cast stays in range. The margin is then added, and the result is mapped from the
	/// chart origin with the axis direction sign. For example, a value of 12.3 at factor 10 gives
	/// 123, plus margin 10 is 133, and a Y origin of 400 with sign -1 gives pixel 267.
	/// </summary>
	public int ValueToPixel (double dValue)
	{
		double dPix;
		dPix = (ValueToScale(dValue) - visibleMin) * pixelFactor + 0.5;
		if(dPix>1073741823.0)
			dPix = 1073741823.0;
		else
		if(dPix<-1073741824.0)
			dPix = -1073741824.0;
		dPix += leftMargin;
		if(isYAxis)
			return(DisplayInfo.m_xyMin + DisplayInfo.m_iSig * (int)dPix);
		return(DisplayInfo.m_xyXMin + DisplayInfo.m_iXsig * (int)dPix);
	}

	/// <summary>
	/// Inverse of ValueToPixel, without rounding: pixel 267 with origin 400, sign -1, margin 10 and
	/// factor 10 gives (267-400+10)/(-10) = 12.3, which is then passed through ScaleToValue.
	/// </summary>
	public double PixelToValue (int xyPixel)
	{
		double dValue;
		if(isYAxis)
			dValue = (xyPixel - DisplayInfo.m_xyMin - DisplayInfo.m_iSig * leftMargin)/(pixelFactor * DisplayInfo.m_iSig) + visibleMin;
		else
			dValue = (xyPixel - DisplayInfo.m_xyXMin - DisplayInfo.m_iXsig * leftMargin)/(pixelFactor * DisplayInfo.m_iXsig) + visibleMin;
		return ScaleToValue(dValue);
	}

	/// <summary>Discard all axis magnitudes and request a new calculation of them</summary>
	public void ResetScale()
	{
		scaledMax=maxValue=-double.MaxValue;
		scaledMin=minValue=double.MaxValue;
		style|=AxisStyle.AutoScale;
	}

  /// <summary>
  /// Horizontal axes sit at the Bottom, or at the Top when reversed; vertical axes sit at the Left,
  /// or at the Right when reversed. fX also invalidates the chart layout.
  /// </summary>
  internal void MarkChanged (bool fX)
  {
   bool fY = IsHorizontal ();
   bool fFix = IsReversedPosition ();
   pendingChanges = fFix ? (fY ? B.SetPropFlag.Top : B.SetPropFlag.Right) : (fY ? B.SetPropFlag.Bottom : B.SetPropFlag.Left);
   if(fX)
    DisplayInfo.OwnerChart.Layout.Invalidate();
  }

  /// <summary>
  /// Grows rc on the pending side by the measured extent and adds that side to spf for the caller.
  /// </summary>
  internal void AdjustRect (B.IGraphicsEx gx, ref Rectangle rc, ref B.SetPropFlag spf)
  {
   DrawingUtils.InflateByFlag (ref rc, pendingChanges, MeasureExtent (gx, spf));
   spf |= pendingChanges;
  }

  /// <summary>
  /// The other axis's side depends on this axis's inversion (see IsReversedPosition), so it is
  /// re-marked as well. Both sides are then notified together with Scale and Repaint.
  /// </summary>
  private void NotifyScaleChanged ()
  {
   AxisBase other = isYAxis ? DisplayInfo.OwnerChart.AxisXInternal : DisplayInfo.OwnerChart.AxisYInternal;
   other.MarkChanged (true);
   DisplayInfo.NotifySetProp (pendingChanges | other.pendingChanges | B.SetPropFlag.Scale | B.SetPropFlag.Repaint);
  }

  internal void RequestRepaint (bool fRepaint, bool fScroll)
  {
   if (fRepaint && DisplayInfo != null)
   {
    // Nothing is sent before a display info is attached.
    B.SetPropFlag flags = pendingChanges | B.SetPropFlag.Repaint | B.SetPropFlag.Layout;
    if (fScroll)
     flags |= B.SetPropFlag.Scroll;
    DisplayInfo.NotifySetProp (flags);
   }
  }

  /// <summary>
  /// Rounds the raw range outward, then copies it into the scaled range. It does nothing without
  /// AutoScale or with an empty range. The work is done on an ascending pair, and the original
  /// order is restored afterwards.
  /// </summary>
  internal void RecalculateScale ()
  {
   if ((style & AxisStyle.AutoScale) == 0)
    return ;
   if (minValue == double.MaxValue)
    return ;
   bool fSwapped = minValue > maxValue;
   if (fSwapped)
    DrawingUtils.SwapDoubles (ref minValue, ref maxValue);
   // With ForceZero and a non-negative minimum, a log axis keeps its minimum instead of flooring
   // it to a decade.
   bool fKeepMin = (style & AxisStyle.ForceZeroInScaling) != 0 && minValue >= 0;
   scaleStrategy = ScaleFactory.Create (this);
   // A log range snaps to whole decades: base 10 with 37..4200 becomes 10..10000.
   if (logBase != 0)
   {
    if (!fKeepMin)
     minValue = Math.Pow (logBase, DrawingUtils.FloorWithTolerance (ValueToScale (minValue)));
    maxValue = Math.Pow (logBase, DrawingUtils.CeilingWithTolerance (ValueToScale (maxValue)));
   }
   else
    scaleStrategy.Normalize (ref minValue, ref maxValue);
   if (fSwapped)
    DrawingUtils.SwapDoubles (ref minValue, ref maxValue);
   scaledMin = minValue;
   scaledMax = maxValue;
  }

  internal void GetRange (out double dMin, out double dMax)
  {
   GetMinMax (out dMin, out dMax, true);
  }

  /// <summary>
  /// True only when FloatAtZero is set and the value range strictly spans zero.
  /// </summary>
  internal bool CrossesZero ()
  {
   if ((style & AxisStyle.FloatAtZero) == 0)
    return false;
   double dMin, dMax;
   GetMinMax (out dMin, out dMax, true);
   return dMin < 0 && dMax > 0;
  }

  /// <summary>
  /// Space the axis needs across its length. It is 0 for a hidden or empty axis, or when a chart
  /// axes flag bit is set. Otherwise it is the rotated label size plus the title, spacing and
  /// margins from the layout metrics.
  /// </summary>
  internal int MeasureExtent (B.IGraphicsEx gx, B.SetPropFlag spf)
  {
   if (!HasValidRange () || ((int)DisplayInfo.OwnerChart.AxesFlags & 32) != 0)
    return 0;
   Size sizeText;
   int nAngle;
   MeasureRotatedLabels (gx, false, out sizeText, out nAngle);
   int nExtent;
   LayoutMetrics metrics;
   Rectangle[] margins = DisplayInfo.GetMarginRects ();
   GetLayoutMetrics (gx, DisplayInfo.IsChartType (ChartType.Gantt), margins, spf, out metrics);
   nExtent = metrics.IsVisible ? sizeText.Height : sizeText.Width;
   return AddLayoutExtent (nExtent, ref metrics);
  }

  /// <summary>
  /// HideText drops the label part, Staggered doubles it, and 8 pixels are added when
  /// metrics.IsEnabled is false and ReservesLabelSpace holds; DrawScrollBar gives the bar the same
  /// 8 pixels.
  /// </summary>
  private int AddLayoutExtent (int nExtent, ref LayoutMetrics metrics)
  {
   if ((style & AxisStyle.HideText) != 0)
    nExtent = 0;
   if ((style & AxisStyle.Staggered) != 0)
    nExtent *= 2;
   if (!metrics.IsEnabled && ReservesLabelSpace)
    nExtent += 8;
   return nExtent + metrics.Spacing + Math.Abs (metrics.Left) + Math.Abs (metrics.Right) + (metrics.IsVisible ? metrics.Size.Height : metrics.Size.Width);
  }

  /// <summary>
  /// Key labels win when there are any. Otherwise the plain labels are used, except on a dependent
  /// axis of an XY chart that is not Categorized. IgnoreLabels or a missing list falls back to the
  /// shared default instance, so the result is never null.
  /// </summary>
  internal LabelList GetLabelList (out int lines)
  {
   LabelList list;
   if ((style & AxisStyle.IgnoreLabels) != 0)
    list = null;
   else
   {
    list = keyLabels;
    int nCount = list != null ? list.Count : 0;
    bool fDependent = IsDependent ();
    if (nCount == 0)
    {
     if (fDependent && (!DisplayInfo.IsChartType (ChartType.XY) || DisplayInfo.IsChartType (ChartType.Categorized)) || !fDependent)
      list = labels;
    }
   }
   if (list == null)
    list = LabelList.GetDefaultInstance ();
   lines = list.Count;
   return list;
  }

  private LabelList MeasureRotatedLabels (B.IGraphicsEx gx, bool fAll, out Size sizeText, out int nAngle)
  {
   LabelList list = MeasureLabels (gx, fAll, out sizeText, out nAngle);
   if (labelAngle != 0)
    DrawingUtils.GetRotatedSize (ref sizeText, labelAngle);
   return list;
  }

  /// <summary>
  /// A sentinel value is replaced by dFallback; if that is a sentinel too, an empty size is
  /// returned.
  /// </summary>
  internal Size MeasureString (B.IGraphicsEx gx, Font font, double dValue, double dFallback, ValueFormat format)
  {
   if (dValue == double.MaxValue || dValue == -double.MaxValue)
    dValue = dFallback;
   if (dValue != -double.MaxValue && dValue != double.MaxValue)
   {
    string text = format.FormatNumber (dValue / scaleUnit);
    return gx.MeasureString (text, font).ToSize ();
   }
   return new Size (0, 0);
  }

  /// <summary>
  /// For numbers, the size is the larger of the formatted scaled ends, with the raw ends as
  /// fallbacks. Date formats are measured by sampling dates instead.
  /// </summary>
  internal Size MeasureAxisSize (B.IGraphicsEx gx, Font font, bool fAll)
  {
   ValueFormat format = GetValueFormat (fAll);
   if (!labelsFormat.IsDateFormat)
   {
    Size sizeMax = MeasureString (gx, font, scaledMax, maxValue, format);
    Size sizeMin = MeasureString (gx, font, scaledMin, minValue, format);
    return new Size (Math.Max (sizeMin.Width, sizeMax.Width), Math.Max (sizeMin.Height, sizeMax.Height));
   }
   return MeasureDateSize (gx, font, format);
  }

  /// <summary>
  /// The axis runs horizontally when it is the Y axis of a horizontal chart or the X axis of a
  /// normal one. Without display info, false is returned.
  /// </summary>
  internal bool IsHorizontal ()
  {
   if (DisplayInfo == null)
    return false;
   return DisplayInfo.m_bHorizontal && isYAxis || !DisplayInfo.m_bHorizontal && !isYAxis;
  }

  internal bool UsesCustomLabels (MarkerPaint paint)
  {
   return IsDependent () && !DisplayInfo.m_bUseXData;
  }

  /// <summary>
  /// Inverse of ValueToScale: raises logBase to the scale value, using Exp for base e.
  /// </summary>
  internal double ScaleToValue (double dValue)
  {
   if (logBase != 0)
   {
    if (logBase == Math.E)
     return Math.Exp (dValue);
    return Math.Pow (logBase, dValue);
   }
   return dValue;
  }

  /// <summary>
  /// Non-positive values cannot take a logarithm, so they map to -decimalPlaces. With 2 decimals in
  /// base 10, 0 lands where 0.01 would.
  /// </summary>
  internal double ValueToScale (double dValue)
  {
   if (logBase != 0)
   {
    if (dValue <= 0)
     return -labelsFormat.decimalPlaces;
    if (logBase == 10)
     return Math.Log10 (dValue);
    if (logBase == Math.E)
     return Math.Log (dValue);
    return DrawingUtils.LogBase (dValue, logBase);
   }
   return dValue;
  }

  /// <summary>
  /// False when the axis is hidden or either scaled end is still a sentinel.
  /// </summary>
  internal bool HasValidRange ()
  {
   return (style & AxisStyle.Hide) == 0 && scaledMin != double.MaxValue && !(scaledMax == -double.MaxValue);
  }

  /// <summary>
  /// An empty range counts as not inverted; a scaled minimum of -double.MaxValue counts as
  /// inverted.
  /// </summary>
  internal bool IsInverted ()
  {
   if (scaledMin == double.MaxValue)
    return false;
   if (scaledMin == -double.MaxValue)
    return true;
   return scaledMin > scaledMax;
  }

  /// <summary>
  /// Works out how many minor steps lie outside the view. A zero length resets both counts, and a
  /// zero minor step leaves them unchanged.
  /// </summary>
  private void CalculateScrollRange (int nLength)
  {
   if (nLength == 0)
   {
    tickCount = firstLabelIndex = 0;
    return ;
   }
   nLength -= leftMargin + rightMargin;
   double dStep = Math.Abs (minorStep);
   if (dStep == 0)
    return ;
   int nOldCount = tickCount;
   if (isScrolling)
   {
    // While scrolling, the counts come from the distance of the visible limits from the full
    // range, measured in the whole steps outside the view.
    firstLabelIndex = (int)DrawingUtils.FloorWithTolerance (Math.Abs ((visibleMin - ValueToScale (scaledMin)) / ValueToScale (dStep)));
    tickCount = firstLabelIndex + (int)DrawingUtils.FloorWithTolerance (Math.Abs (ValueToScale (scaledMax) - visibleMax) / ValueToScale (dStep));
    pixPerUnit = (nLength - 8) / Math.Abs (visibleMax - visibleMin);
   }
   else
   {
    // Without scrolling, the count comes from the pixel density, and firstLabelIndex is pulled
    // back if the count shrank.
    int nCount = GetScrollTickCount (nLength, dStep);
    tickCount = nCount;
    firstLabelIndex = Math.Min (firstLabelIndex, nCount);
   }
   // The extent depends on tickCount through ReservesLabelSpace, so the layout is notified when
   // the count switches between zero and non-zero.
   if (tickCount != 0 && nOldCount == 0 || tickCount == 0 && nOldCount != 0)
    DisplayInfo.NotifySetProp (pendingChanges);
  }

  /// <summary>
  /// The minor step takes the range's direction. The window starts firstLabelIndex steps in and
  /// ends short by the steps still hidden. For example, 0..100 with step 10, tickCount 5 and index
  /// 2 gives a window of 20..70. With no step, the window is the whole scaled range.
  /// </summary>
  internal void ApplyScrollOffset ()
  {
   double dStep;
   if (scaledMin > scaledMax)
    dStep = -Math.Abs (minorStep);
   else
    dStep = Math.Abs (minorStep);
   if (dStep == 0)
   {
    visibleMin = ValueToScale (scaledMin);
    visibleMax = ValueToScale (scaledMax);
    return ;
   }
   visibleMin = ValueToScale (scaledMin) + firstLabelIndex * ValueToScale (dStep);
   visibleMax = ValueToScale (scaledMax) - (tickCount - firstLabelIndex) * ValueToScale (dStep);
   // A dependent axis also reports the window start to the display info as the scroll position.
   if (IsDependent ())
    DisplayInfo.SetScrollPosition ((int)(visibleMin - scaledMin));
  }

  /// <summary>
  /// The counts must be computed before the window is placed, because ApplyScrollOffset reads
  /// tickCount and firstLabelIndex.
  /// </summary>
  internal void UpdateScroll (int nLength)
  {
   CalculateScrollRange (nLength);
   ApplyScrollOffset ();
  }

  /// <summary>
  /// Turns AutoScale back on, rounds the current data range, and notifies the axis side with Scale
  /// and Repaint.
  /// </summary>
  public void AdjustScale ()
  {
   style |= AxisStyle.AutoScale;
   RecalculateScale ();
   DisplayInfo.NotifySetProp (pendingChanges | B.SetPropFlag.Scale | B.SetPropFlag.Repaint);
  }

  internal bool IsDependent ()
  {
   return !isYAxis && isPositionSet;
  }

  /// <summary>
  /// A Far position puts the axis on the reversed side. This flips while this axis is visible and
  /// the other axis is inverted.
  /// </summary>
  internal bool IsReversedPosition ()
  {
   bool fReversed = position == AxisPosition.Far;
   AxisBase other = isYAxis ? DisplayInfo.OwnerChart.AxisXInternal : DisplayInfo.OwnerChart.AxisYInternal;
   if ((style & AxisStyle.Hide) == 0 && other.IsInverted ())
    fReversed = !fReversed;
   return fReversed;
  }

  /// <summary>
  /// Label box relative to the label point. With fUseStep, the box spans one step along the axis
  /// (doubled when staggered) and the text size across it, rotated unless detecting. The alignment
  /// flags then move the box above the point, center it vertically, or put it left of or centered
  /// on the point.
  /// </summary>
  private Rectangle GetLabelRect (MarkerPaint paint, double dStep, Size sizeText, bool fStaggered, bool fUseStep, bool fHorizontal, B.DT format, B.DT excludeFlag, B.DT alignFlag)
  {
   Size size;
   if (fUseStep)
   {
    int nLength = ValueToLength (Math.Abs (dStep));
    if (fStaggered)
     nLength *= 2;
    size = new Size ();
    if (fHorizontal)
    {
     size.Width = nLength;
     size.Height = sizeText.Height;
    }
    else
    {
     size.Height = nLength;
     size.Width = sizeText.Width;
    }
    if (!paint.m_bDetecting)
     DrawingUtils.GetRotatedSize (ref size, labelAngle);
   }
   else
    size = sizeText;
   Rectangle rect = new Rectangle (0, 0, size.Width, size.Height);
   if ((format & alignFlag) == alignFlag && (format & B.DT.VCenter) == 0 && (format & excludeFlag) == 0)
    rect.Y = -size.Height;
   else if ((format & B.DT.VCenter) != 0)
    rect.Y = -size.Height / 2 + 1;
   if ((format & B.DT.Right) != 0)
    rect.X = -size.Width;
   else if ((format & B.DT.Center) != 0)
    rect.X = -size.Width / 2;
   return rect;
  }

  /// <summary>
  /// Draws an optional grid line, then the axis line. When reversed, the line runs into depth at
  /// the wall; otherwise it runs across at depth 0 or at the far depth, according to the depth
  /// sign.
  /// </summary>
  private void DrawHorizontalAxisLine (MarkerPaint paint, Pen pen, int y, bool fGrid, LayoutMetrics metrics)
  {
   if (fGrid)
    paint.DrawHorizontalGrid (pen, y, true);
   if (IsReversedPosition ())
   {
    paint.m_px3D.DrawLine (paint.m_gx, pen, metrics.Bottom - 1, y, DisplayInfo.m_zWall, metrics.Bottom - 1, y, DisplayInfo.m_zWall + DisplayInfo.m_zSig * metrics.Top);
    return ;
   }
   int z = DisplayInfo.m_zSig > 0 ? 0 : DisplayInfo.m_zMax;
   paint.m_px3D.DrawLine (paint.m_gx, pen, metrics.Bottom, y, z, metrics.Bottom + DisplayInfo.m_x3DSig * (metrics.Top - 1), y, z);
  }

  private void DrawVerticalAxisLine (MarkerPaint paint, Pen pen, int x, bool fGrid, LayoutMetrics metrics)
  {
   // With axis walls, the drawing mirrors the horizontal case. Without them, only an optional grid
   // line is drawn across the chart height.
   if ((DisplayInfo.m_dwFlags & B.ScaleFlags.AxisWalls) != 0)
   {
    if (fGrid)
     paint.DrawVerticalGrid (pen, x, true);
    if (IsReversedPosition ())
    {
     paint.m_px3D.DrawLine (paint.m_gx, pen, x, metrics.Bottom + 1, DisplayInfo.m_zWall, x, metrics.Bottom + 1, DisplayInfo.m_zWall + DisplayInfo.m_zSig * metrics.Top);
     return ;
    }
    int z = DisplayInfo.m_zSig > 0 ? 0 : DisplayInfo.m_zMax;
    paint.m_px3D.DrawLine (paint.m_gx, pen, x, metrics.Bottom, z, x, metrics.Bottom + metrics.Top - 1, z);
    return ;
   }
   if (fGrid)
    paint.m_px3D.DrawLine (paint.m_gx, pen, x, DisplayInfo.m_rcChart.bottom, DisplayInfo.m_zWall, x, DisplayInfo.m_rcChart.top - 1, DisplayInfo.m_zWall);
  }

  /// <summary>
  /// Places the title in the band left by the labels and sizes it from the metrics; a vertical
  /// layout shifts it by the 3D depth offset. While detecting, the area is filled in black instead
  /// of drawing the text.
  /// </summary>
  private void DrawTitle (MarkerPaint paint, Rectangle rect, ref LayoutMetrics metrics)
  {
   if (title == null)
    return ;
   if (metrics.IsVertical)
    rect.Offset (DisplayInfo.m_zDesp, -DisplayInfo.m_zDesp);
   if (metrics.IsVisible)
   {
    int nGap = DisplayInfo.XScrToPrn (title.LineGap) / 2 + metrics.Spacing;
    if (!metrics.IsVertical)
     rect.Y = rect.Bottom - metrics.Size.Height - nGap + 1;
    else
     rect.Y += nGap;
    rect.Height = metrics.Size.Height;
   }
   else
   {
    int nGap = DisplayInfo.XScrToPrn (title.Gap) / 2 + metrics.Spacing;
    if (metrics.IsVertical)
     rect.X = rect.Right - metrics.Size.Width - nGap + 1;
    else
     rect.X += nGap;
    rect.Width = metrics.Size.Width;
   }
   if (paint.m_bDetecting)
   {
    paint.m_gx.FillRectangle (Brushes.Black, rect);
    return ;
   }
   title.Draw (paint, null, ref rect, false);
  }

  /// <summary>
  /// Positioned is cleared while the dock areas are reset and set again at the end. With
  /// FollowAxis, the side the axis actually sits on is used. An exception from IsReversedPosition
  /// is swallowed, which leaves the axis's own position in use. Positions other than Default and
  /// Far leave the dock areas as they were.
  /// </summary>
  internal void UpdateTitleLayout ()
  {
   title.flagsValue &= ~TitleFlag.Positioned;
   AxisPosition pos = position;
   if ((title.flagsValue & TitleFlag.FollowAxis) != 0)
   {
    try
    {
     pos = IsReversedPosition () ? AxisPosition.Far : AxisPosition.Default;
    }
    catch
    {
    }
   }
   switch (pos)
   {
    case AxisPosition.Default:
     title.defaultDockArea = title.dockAreaValue = IsHorizontal () ? DockArea.Bottom : DockArea.Left;
     break;
    case AxisPosition.Far:
     title.defaultDockArea = title.dockAreaValue = IsHorizontal () ? DockArea.Top : DockArea.Right;
     break;
   }
   title.flagsValue |= TitleFlag.Positioned;
  }

  /// <summary>
  /// Drops both label lists and asks for a repaint. A dependent axis with a data editor also
  /// refreshes the editor and flags the labels.
  /// </summary>
  public void ClearLabels ()
  {
   if (labels != null)
   {
    labels.Clear ();
    labels = null;
   }
   if (keyLabels != null)
   {
    keyLabels.Clear ();
    keyLabels = null;
   }
   if (DisplayInfo != null)
   {
    B.SetPropFlag flags = B.SetPropFlag.Repaint;
    if (IsDependent () && DisplayInfo.OwnerChart.DataEditor != null)
    {
     flags |= B.SetPropFlag.Labels;
     ((B.IBarClient)DisplayInfo.OwnerChart.DataEditor).BarEvent (B.BarEvent.Refresh, 1);
    }
    DisplayInfo.NotifySetProp (flags);
   }
  }

  /// <summary>
  /// A sentinel value switches back to AutoScale and clears the minimum; any other value fixes the
  /// minimum and turns AutoScale off. In design mode the data is asked to refresh before the scale
  /// is notified. Max mirrors this.
  /// </summary>
  [NotifyParentProperty (true)]
  [EldevexDescription ("AxisBase.Min")]
  [RefreshProperties (RefreshProperties.All)]
  [TypeConverter ("SysaVo.ChartFX.Designer.MinMaxConverter,ChartFX.Designer, Version=6.2.1342.0")]
  public double Min
  {
   get
   {
    return minValue;
   }
   set
   {
    if (value != double.MaxValue && value != -double.MaxValue)
    {
     scaledMin = minValue = value;
     style &= ~AxisStyle.AutoScale;
    }
    else
    {
     minValue = double.MaxValue;
     style |= AxisStyle.AutoScale;
    }
    if (DisplayInfo.OwnerChart.IsDesignMode)
     DisplayInfo.OwnerChart.Data.RequestRefresh (AnchorFlags.Axis);
    NotifyScaleChanged ();
   }
  }

  [EldevexDescription ("AxisBase.Max")]
  [NotifyParentProperty (true)]
  [RefreshProperties (RefreshProperties.All)]
  [TypeConverter ("SysaVo.ChartFX.Designer.MinMaxConverter,ChartFX.Designer, Version=6.2.1342.0")]
  public double Max
  {
   get
   {
    return maxValue;
   }
   set
   {
    if (value != -double.MaxValue && value != double.MaxValue)
    {
     scaledMax = maxValue = value;
     style &= ~AxisStyle.AutoScale;
    }
    else
    {
     maxValue = -double.MaxValue;
     style |= AxisStyle.AutoScale;
    }
    if (DisplayInfo.OwnerChart.IsDesignMode)
     DisplayInfo.OwnerChart.Data.RequestRefresh (AnchorFlags.Axis);
    NotifyScaleChanged ();
   }
  }

  [NotifyParentProperty (true)]
  [EldevexDescription ("AxisBase.Visible")]
  [DefaultValue (true)]
  public bool Visible
  {
   get
   {
    return (style & AxisStyle.Hide) == 0;
   }
   // The axis side is notified too, since hiding removes its extent.
   set
   {
    if (!value)
     style |= AxisStyle.Hide;
    else
     style &= ~AxisStyle.Hide;
    DisplayInfo.NotifySetProp (pendingChanges | B.SetPropFlag.Repaint);
   }
  }

  [DesignerSerializationVisibility (DesignerSerializationVisibility.Content)]
  [Browsable (true)]
  [EldevexDescription ("AxisBase.LabelsFormat")]
  [NotifyParentProperty (true)]
  public ValueFormat LabelsFormat
  {
   get
   {
    return labelsFormat;
   }
  }

  [NotifyParentProperty (true)]
  [EldevexDescription ("AxisBase.Title")]
  [DesignerSerializationVisibility (DesignerSerializationVisibility.Content)]
  [Browsable (true)]
  [TypeConverter (typeof (ExpandableObjectConverter))]
  public Title Title
  {
   // Created on first read with Near line alignment and docked by UpdateTitleLayout, so the getter
   // never returns null.
   get
   {
    if (title == null)
    {
     title = new Title ();
     DrawingUtils.SetDisplayInfoRecursive (title, DisplayInfo);
     title.defaultLineAlignment = title.lineAlignmentValue = StringAlignment.Near;
     UpdateTitleLayout ();
    }
    return title;
   }
   set
   {
    title = value;
    DisplayInfo.NotifySetProp (B.SetPropFlag.Repaint);
   }
  }

  [EldevexDescription ("Axis.ForceZero")]
  [DefaultValue (true)]
  [NotifyParentProperty (true)]
  public bool ForceZero
  {
   get
   {
    return HasStyle (AxisStyle.ForceZeroInScaling);
   }
   set
   {
    // Only the bit changes; the change takes effect at the next RecalculateScale.
    SetStyle (AxisStyle.ForceZeroInScaling, value, false);
   }
  }

  [EldevexDescription ("Axis.Position")]
  [NotifyParentProperty (true)]
  public AxisPosition Position
  {
   get
   {
    return position;
   }
   // The side flags from before and after the move are both notified, so both sides are laid out
   // again.
   set
   {
    position = value;
    B.SetPropFlag oldChanges = pendingChanges;
    if (title != null)
     UpdateTitleLayout ();
    MarkChanged (true);
    DisplayInfo.NotifySetProp (oldChanges | pendingChanges | B.SetPropFlag.Repaint);
   }
  }

  [DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden)]
  [Browsable (false)]
  public bool YAxis
  {
   get
   {
    return isYAxis;
   }
   // All four sides are notified, since the axis may move to any of them.
   set
   {
    isYAxis = value;
    if (title != null)
     UpdateTitleLayout ();
    MarkChanged (true);
    DisplayInfo.NotifySetProp (B.SetPropFlag.Left | B.SetPropFlag.Top | B.SetPropFlag.Right | B.SetPropFlag.Bottom | B.SetPropFlag.Repaint);
   }
  }

  /// <summary>
  /// Explicit limits are persisted only while AutoScale is off and the value is not a sentinel.
  /// </summary>
  [EditorBrowsable (EditorBrowsableState.Never)]
  public bool ShouldSerializeMin ()
  {
   return (style & AxisStyle.AutoScale) == 0 && !(minValue == double.MaxValue);
  }

  [EditorBrowsable (EditorBrowsableState.Never)]
  public bool ShouldSerializeMax ()
  {
   return (style & AxisStyle.AutoScale) == 0 && !(maxValue == -double.MaxValue);
  }

  /// <summary>
  /// A set position is written when it differs from Default; an unset one is written when it
  /// differs from Far.
  /// </summary>
  [EditorBrowsable (EditorBrowsableState.Never)]
  public bool ShouldSerializePosition ()
  {
   return isPositionSet && position != AxisPosition.Default || !isPositionSet && position != AxisPosition.Far;
  }

  /// <summary>
  /// When enabled, the range is capped to what fits at pixPerUnit pixels per unit: 400 px at 40
  /// allows 10 units, so a range of 50 becomes 10. When printing, the density is first scaled by
  /// the logical resolution over PrintResolution.
  /// </summary>
  private double AdjustRange (double dRange, int nLengthInPixel)
  {
   if (((int)DisplayInfo.OwnerChart.StyleFlags & 8388608) != 0 || allowDataStep)
   {
    if (pixPerUnit != 0)
    {
     double dFactor = pixPerUnit;
     if ((DisplayInfo.m_dwFlags & B.ScaleFlags.Printing) != 0 && DisplayInfo.m_nLogX != 0)
      dFactor = dFactor * DisplayInfo.m_nLogX / ChartDisplayInfo.PrintResolution;
     double dMaxRange = nLengthInPixel / dFactor;
     if (dMaxRange < dRange)
      dRange = dMaxRange;
    }
   }
   return dRange;
  }

  /// <summary>
  /// The number of steps needed to scroll past what fits on screen: a range of 50 with 400 px at 40
  /// shows 10 units, so with step 1 the count is ceil(40) = 40. The result is 0 unless the same
  /// switch as AdjustRange, a nonzero pixPerUnit and a type-property bit are all present; negative
  /// results clamp to 0.
  /// </summary>
  private int GetScrollTickCount (int nLength, double dStep)
  {
   int nCount = 0;
   if (((int)DisplayInfo.OwnerChart.StyleFlags & 8388608) != 0 || allowDataStep)
   {
    if (pixPerUnit != 0 && ((int)DisplayInfo.m_dwTypeProp & 4096) != 0)
    {
     double dRange = Math.Abs (ValueToScale (scaledMax) - ValueToScale (scaledMin));
     if (dStep != 0)
     {
      double dFactor = (DisplayInfo.m_dwFlags & B.ScaleFlags.Printing) != 0 && DisplayInfo.m_nLogX != 0 ? pixPerUnit * DisplayInfo.m_nLogX / ChartDisplayInfo.PrintResolution : pixPerUnit;
      nCount = (int)DrawingUtils.CeilingWithTolerance ((dRange - nLength / dFactor) / dStep);
      nCount = Math.Max (nCount, 0);
     }
    }
   }
   return nCount;
  }

  /// <summary>
  /// Space for the scroll bar is reserved only outside printing, with a chart style bit set and
  /// something to scroll.
  /// </summary>
  internal bool ReservesLabelSpace
  {
   get
   {
    return (DisplayInfo.m_dwFlags & B.ScaleFlags.Printing) == 0 && ((int)DisplayInfo.OwnerChart.StyleFlags & 8) != 0 && tickCount != 0;
   }
  }

  /// <summary>
  /// Builds an 8-pixel bar just outside the axis line, moved by the 3D depth offset when reversed,
  /// after trimming the margins along the axis. The bar is sized by the visible fraction of the
  /// range and positioned by firstLabelIndex out of tickCount. The state object is created here,
  /// which BeginMouseTrack relies on.
  /// </summary>
  private void DrawScrollBar (MarkerPaint paint, Rectangle rect, ref LayoutMetrics metrics)
  {
   if (DisplayInfo.m_bHorizontal)
   {
    rect.X += leftMargin;
    rect.Width -= leftMargin + rightMargin;
   }
   else
   {
    rect.Y += rightMargin;
    rect.Height -= leftMargin + rightMargin;
   }
   int nPos = metrics.Bottom;
   if (metrics.IsEnabled)
    nPos += metrics.IsVisible ? metrics.Top : -metrics.Top;
   bool fReversed = IsReversedPosition ();
   if (fReversed)
   {
    rect.Offset (DisplayInfo.m_zDesp, -DisplayInfo.m_zDesp);
    if (metrics.IsVisible)
     nPos -= DisplayInfo.m_zDesp;
    else
     nPos += DisplayInfo.m_zDesp;
   }
   Rectangle rcBar;
   if (metrics.IsVisible)
   {
    if (!fReversed)
     rcBar = new Rectangle (rect.X, nPos - 8 - 1, rect.Width, 8);
    else
     rcBar = new Rectangle (rect.X, nPos + 1, rect.Width, 8);
   }
   else if (!fReversed)
    rcBar = new Rectangle (nPos + 1, rect.Y, 8, rect.Height);
   else
    rcBar = new Rectangle (nPos - 8 - 1, rect.Y, 8, rect.Height);
   if (scrollBar == null)
    scrollBar = new ScrollBarState ();
   Color lineColor = axisLine == null ? DisplayInfo.GetElementColor (B.ElementColor.Grid, Color.Empty) : axisLine.Color;
   ScrollBarState.ScrollBarFlags flags = 0;
   if (IsHorizontal ())
    flags |= ScrollBarState.ScrollBarFlags.Horizontal;
   if (!paint.m_bDetecting)
    flags |= ScrollBarState.ScrollBarFlags.Paint;
   scrollBar.Attach (paint.m_gx, flags, DisplayInfo.OwnerChart.InsideColor, lineColor, ref rcBar, (visibleMax - visibleMin) / (scaledMax - scaledMin), firstLabelIndex, tickCount);
  }

  /// <summary>
  /// A stripe is only created for Interlaced axes during real painting, not while detecting.
  /// </summary>
  private Stripe CreateStripe (MarkerPaint paint)
  {
   if ((style & AxisStyle.Interlaced) != 0 && !paint.m_bDetecting)
   {
    Stripe stripe = new Stripe ();
    stripe.AssignedAxis = this;
    return stripe;
   }
   return null;
  }

  /// <summary>
  /// Measures a sample date and, if its en-US text contains 'M', the six days after it, remembering
  /// the widest. If the text contains 'D', every month on that day is measured too. The result is
  /// the largest width and height seen.
  /// </summary>
  private Size MeasureDateSize (B.IGraphicsEx gx, Font font, ValueFormat format)
  {
   DateTime date = new DateTime (1970, 12, 21);
   DateTime widestDay = date;
   bool fDaysChecked = false;
   Size size;
   Size sizeMax = MeasureString (gx, font, DrawingUtils.ToOADateValue (date), 0, format);
   CultureInfo culture = new CultureInfo ("en-US");
   string sample = format.FormatDateTime (date, culture);
   if (sample.IndexOf ('M') != -1)
   {
    fDaysChecked = true;
    for (int i = 0; i < 6; i++)
    {
     date = date.AddDays (1);
     size = MeasureString (gx, font, DrawingUtils.ToOADateValue (date), 0, format);
     if (size.Width > sizeMax.Width)
      widestDay = date;
     sizeMax = new Size (Math.Max (size.Width, sizeMax.Width), Math.Max (size.Height, sizeMax.Height));
    }
   }
   if (sample.IndexOf ('D') != -1)
   {
    DateTime widestMonth = widestDay;
    for (int month = 1; month <= 12; month++)
    {
     date = new DateTime (widestDay.Year, month, widestDay.Day);
     size = MeasureString (gx, font, DrawingUtils.ToOADateValue (date), 0, format);
     if (size.Width > sizeMax.Width)
      widestMonth = date;
     sizeMax = new Size (Math.Max (size.Width, sizeMax.Width), Math.Max (size.Height, sizeMax.Height));
    }
    if (fDaysChecked)
    {
     // When both checks ran, one more date is measured: in the widest month, starting from day 12,
     // it moves to the weekday of the widest day.
     date = new DateTime (1970, widestMonth.Month, 12);
     for (int i = 0; i < 7 && date.DayOfWeek != widestDay.DayOfWeek; i++)
      date = date.AddDays (1);
     size = MeasureString (gx, font, DrawingUtils.ToOADateValue (date), 0, format);
     sizeMax = new Size (Math.Max (size.Width, sizeMax.Width), Math.Max (size.Height, sizeMax.Height));
    }
   }
   return sizeMax;
  }

  private void ReCalculateLogAxis ()
  {
  }

  string B.IUIObject.GetString (B.UIString id)
  {
   switch (id)
   {
    // The title text wins; otherwise the resource name for the X or Y axis is returned.
    case B.UIString.Text:
     if (title != null)
      return title.textValue;
     return DisplayInfo.OwnerChart.GetResourceString (isYAxis ? "YAxis" : "XAxis");
    case B.UIString.Id:
     return string.Format (DisplayInfo.OwnerChart.Culture, "Axis{0}", axisPos);
    default:
     return null;
   }
  }

  object B.IUIObject.GetValue (B.UIValue id)
  {
   switch (id)
   {
    // The axis's own link settings are returned if set; otherwise the title's link object, when a
    // title exists.
    case B.UIValue.Link:
     if (LinkSettings != null || title == null)
      return LinkSettings;
     return title.linkObject;
    case B.UIValue.TextColor:
     return TextColor;
    default:
     return null;
   }
  }

  HitType B.IUIObject.HitType
  {
   get
   {
    if (!isTracking)
     return HitType.Axis;
    return HitType.AxisScrollBar;
   }
  }

  bool B.IUIObject.MouseTrack (int x, int y)
  {
   return isTracking;
  }

  /// <summary>
  /// The bar position is applied as soon as dragging starts. The drag direction follows the axis
  /// orientation.
  /// </summary>
  B.UITrackDirection B.IUIObjectTrack.BeginMouseTrack (int x, int y)
  {
   scrollBar.BeginTrack (x, y);
   SetScrollOffset (scrollBar.Position);
   if (!IsHorizontal ())
    return B.UITrackDirection.Vertical;
   return B.UITrackDirection.Horizontal;
  }

  void B.IUIObjectTrack.MouseTracking (int x, int y)
  {
   // The offset is updated only when the bar reports that it moved.
   if (scrollBar.MoveTo (x, y))
    SetScrollOffset (scrollBar.Position);
  }

  void B.IUIObjectTrack.EndMouseTrack (int x, int y)
  {
   scrollBar.ClearDirty ();
   isTracking = false;
  }

  /// <summary>
  /// Hook called after every change of the scroll offset; the base version does nothing.
  /// </summary>
  protected virtual void SendScrollEvent ()
  {
  }

  /// <summary>
  /// Clamps nPos to 0..tickCount. When the offset changes, it moves the window, raises the scroll
  /// hook and repaints; an unchanged position does nothing.
  /// </summary>
  internal void SetScrollOffset (int nPos)
  {
   if (nPos < 0)
    nPos = 0;
   if (nPos > tickCount)
    nPos = tickCount;
   if (nPos != firstLabelIndex)
   {
    firstLabelIndex = nPos;
    ApplyScrollOffset ();
    SendScrollEvent ();
    DisplayInfo.NotifySetProp (B.SetPropFlag.Repaint);
   }
  }
 }
}
