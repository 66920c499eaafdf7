/*
 * Chooses and runs the tick-label calculators for an axis. ScaleFactory picks a custom-step,
 * date/time or numeric IValueScale. Each one rounds a raw step to a tidy value (Convert), returns
 * the offset of the first tick (ComputeStep), returns each following increment (ResolveRange) and
 * formats the tick text. For a dependent axis the chart's XValues2 array is passed in as reference
 * data, and ScaleCalculatorBase walks it with a cursor, so increments become counts of data
 * points. ComputeStep resets the cursor and step size that later ResolveRange calls advance.
 */
namespace SysaVo.ChartFX
{
	using System;
	using SysaVo.ChartFX.Base;

	internal class ScaleFactory
	{
		/// <summary>
		/// Custom steps take priority. A date-format axis gets the date/time scale only when it has
		/// no label list (count 0); otherwise its labels are numeric.
		/// </summary>
		public static IValueScale Create(AxisBase axis)
		{
			if (axis.customSteps != null)
				return new CustomStepScale(axis);
			else
			{
				// A null reference leaves the calculator without a data cursor, so DataDriven is
				// false.
				IDataArrayEx reference = axis.IsDependent() ? axis.DisplayInfo.OwnerChart.seriesData.XValues2 : null;

				if (axis.LabelsFormat.Format >= AxisFormat.Date)
				{
					int count;
					axis.GetLabelList(out count);
					if (count == 0)
						return new DateTimeScale(axis, axis.DisplayInfo, reference);
				}

				return new NumericScale(axis, axis.DisplayInfo, reference);
			}
		}
	}

	internal abstract class ScaleCalculatorBase
	{
		protected double stepSize;
		protected IAxisBase scaleAxis;

		/// <summary>
		/// Cursor state: m_nDataPos is the current point index, m_dDataLastValue is the value
		/// reached and the target of the current step, and m_dDataMaxValue is what
		/// AdjustToDataValue reports.
		/// </summary>
		private IDataArrayEx m_dataRef;
		private double m_dDataLastValue;
		private int m_nDataPos;
		private double m_dDataMaxValue;
		private ScaleInfoBase m_scaleInfo;
		private bool m_bHasSource;
		protected bool useCustomFormat;

		public ScaleCalculatorBase(IAxisBase axis, ScaleInfoBase scaleInfo, IDataArrayEx dataReference)
		{
			m_dataRef = dataReference;
			scaleAxis = axis;
			m_scaleInfo = scaleInfo;
			ResetDataCursor();
		}

		/// <summary>
		/// Moves the cursor past the points covered by a step of size value and returns how many
		/// positions were passed, or one less when bMove is set. Without reference data, value
		/// itself is returned. lastValue receives the data value where the step began. Example:
		/// data 0,1,2,5,6, cursor at 0, last value 0, value 2. The target becomes 2; 0, 1 and 2 do
		/// not exceed it, but 5 does, so the cursor moves to 3 and 3 is returned.
		/// </summary>
		protected double AdvanceStep(bool bMove, double value, ref double lastValue)
		{
			if (!m_bHasSource)
				return value;

			int nDataCount = m_dataRef.DataObj.Points;

			if (m_nDataPos >= nDataCount)
			{
				m_dDataMaxValue = lastValue = m_dDataLastValue;
				return value;
			}

			double dMaxValue = m_dDataLastValue;
			int valuesRange = 0;
			lastValue = m_dDataLastValue;

			m_dDataLastValue += value;

			bool bFound = true;

			// Empty values are skipped but still counted, so gaps advance the cursor too.
			do 
			{
				double dData = ((IDataArray)m_dataRef)[0, m_nDataPos + valuesRange];
				if (!SeriesData.IsEmptyValue(dData))
				{
					dMaxValue = dData;
					if (dMaxValue > m_dDataLastValue)
					{
						// Only the point under the cursor may exceed the target without ending the
						// scan. The target then moves up by the nearest whole number of steps:
						// target 2, point 7, step 2 gives 2 + 2*floor(2.5+0.5) = 8.
						if (valuesRange != 0)
						{
							bFound = false;
							break;
						}

						m_dDataLastValue += stepSize * DrawingUtils.FloorWithTolerance((dMaxValue - m_dDataLastValue) / stepSize + 0.5);
					}
				}
				valuesRange++;
			}
			while (m_nDataPos + valuesRange < nDataCount); 

			// Reached only when the scan ran to the end of the data. A last value more than a
			// millionth of a step off the target adds one to the returned range; otherwise the
			// cursor moves one point without counting it.
			if (bFound)
			{
				if (Math.Abs(dMaxValue - m_dDataLastValue) > stepSize / 1000000)
					valuesRange++;
				else
					m_nDataPos++;

				m_dDataLastValue = dMaxValue;
			}

			m_nDataPos += valuesRange;
			m_dDataMaxValue = m_dDataLastValue;

			return bMove ? valuesRange - 1 : valuesRange;
		}

		protected void ResetDataCursor()
		{
			m_nDataPos = 0;
			// Reference data is used only when it is present and non-empty and the scale info does
			// not request X data. Because && short-circuits, scaleInfo is never read when
			// dataReference is null, as with CustomStepScale, which passes both as null.
			m_bHasSource = m_dataRef != null && m_dataRef.HasData && !m_scaleInfo.m_bUseXData;
		}

		/// <summary>
		/// Puts the cursor at the truncated index dMin - dStepBase, skips forward past empty
		/// values, and returns the first real value as the new minimum. If every remaining value is
		/// empty, the cursor is dropped, stepSize becomes 1 and the axis Min is returned.
		/// </summary>
		protected double SeekFirstValid(double dMin, double dStepBase)
		{
			if (m_bHasSource)
			{
				m_nDataPos = (int)(dMin - dStepBase);
				m_dDataLastValue = ((IDataArray)m_dataRef)[0, m_nDataPos];
				
				int count = m_dataRef.DataObj.Points;
				while (SeriesData.IsEmptyValue(m_dDataLastValue))
				{
					m_nDataPos++;
					if (m_nDataPos >= count)
					{
						m_bHasSource = false;
						stepSize = 1;
						return scaleAxis.Min;
					}
					m_dDataLastValue = ((IDataArray)m_dataRef)[0, m_nDataPos];
				}
				return m_dDataLastValue;
			}
			return dMin;
		}

		/// <summary>
		/// When data driven, the next tick is the data value the last advance reached, not the
		/// arithmetic step.
		/// </summary>
		protected double AdjustToDataValue(double dStep)
		{
			if (m_bHasSource)
				return m_dDataMaxValue;
			return dStep;
		}

		public bool DataDriven
		{
			get { return m_bHasSource; }
		}
	}

	/// <summary>
	/// IValueScale implementation to generate numeric labels for a value axis.
	/// </summary>
	internal class NumericScale : ScaleCalculatorBase, IValueScale
	{
		private double m_zOffset;

		public NumericScale(IAxisBase axis, ScaleInfoBase scaleInfo, IDataArrayEx dataReference) : base(axis, scaleInfo, dataReference)
		{
		}
		
		#region IValueScale Members

		/// <summary>
		/// Widens the range to round numbers. Both ends are rounded outward to a power of ten,
		/// starting at the decade of the span and getting finer until the rounded span is within
		/// 110% of the original. Example 3..87: span 84, unit 10 gives 0..90, and 90 &lt;= 92.4, so
		/// the result is 0..90. A zero span is left as it is.
		/// </summary>
		public virtual void Normalize(ref double dMin, ref double dMax)
		{
			bool bNonNegative = (scaleAxis.Style & AxisStyle.NonNegativeStart) != 0 && dMin >= 0;
			if (bNonNegative)
				dMin = 0;

			double dDiff = Math.Abs(dMax - dMin);
			if (dDiff != 0)
			{
				int iExponent = (int)DrawingUtils.FloorWithTolerance(Math.Log10(dDiff));

				double dMinNum = dMin;
				double dMaxNum = dMax;

				do 
				{
					double dUnit = Math.Pow(10, iExponent);
					dMaxNum = DrawingUtils.CeilingWithTolerance(dMax / dUnit) * dUnit;
					if (!bNonNegative)
						dMinNum = DrawingUtils.FloorWithTolerance(dMin / dUnit) * dUnit;
					iExponent--;
				}
				while (Math.Abs(dMaxNum - dMinNum ) > 1.1 * dDiff);

				dMin = dMinNum;
				dMax = dMaxNum;
			}
		}

		/// <summary>
		/// Rounds the step up to the span's decade, or one decade finer if that overshoots by more
		/// than 10% of the span, then rounds up to the allowed decimals. Example: step 12, span 100
		/// gives 100, an overshoot of 88, so the result is 20. Step 0.37, span 3, 1 decimal: the
		/// finer unit 0.1 is not above 10^-1, so 0.37 is kept, then rounded to 0.4.
		/// </summary>
		public virtual double Convert(double dStep, double dDiff)
		{
			AxisFormat format = scaleAxis.Format;

			int decimalsAdj = GetAdjDecimals(format, scaleAxis.Decimals);

			int iExponent = (int)DrawingUtils.FloorWithTolerance(Math.Log10(dDiff));
			double dUnit = Math.Pow(10, iExponent);
			double dDecimalUnit = Math.Pow(10, decimalsAdj);

			double dStepTemp = DrawingUtils.CeilingWithTolerance(dStep / dUnit) * dUnit;
			if (dStepTemp - dStep > 0.1 * dDiff)
			{
				dUnit = Math.Pow(10, iExponent - 1);
				if (dUnit > Math.Pow(10, -decimalsAdj))
					dStep = DrawingUtils.CeilingWithTolerance(dStep / dUnit) * dUnit;
			}
			else
				dStep = dStepTemp;
			dStep = DrawingUtils.CeilingWithTolerance(dStep * dDecimalUnit)  / dDecimalUnit;

			return dStep;
		}

		/// <summary>
		/// stepSize is set before SeekFirstValid so that its fallback to 1 survives. Without
		/// KeepConstantStep the offset is 0.
		/// </summary>
		public virtual double ComputeStep(bool isMajor, double dMin, double dMax, double zIndexRate, ref bool bLabelGrid)
		{
			ResetDataCursor();
			stepSize = isMajor ? scaleAxis.StepBase : scaleAxis.MinorStep;
			stepSize = Math.Abs(stepSize);
			double dStep;

			m_zOffset = zIndexRate;

			dMin = SeekFirstValid(dMin, dMax);
			useCustomFormat = bLabelGrid;
			if ((scaleAxis.Style & AxisStyle.KeepConstantStep) != 0)
			{
				// The first tick is the next multiple of the step: dMin 3 and step 5 give 5, an
				// offset of 2, or a point count when data driven.
				if (zIndexRate == 0)
				{
					dStep = (double)Math.Ceiling(dMin / stepSize) * stepSize;
					return AdvanceStep(true, dStep - dMin, ref dStep);
				}
				stepSize *= Math.Pow(zIndexRate, dMin - dMax);
			}
			return 0;
		}

		/// <summary>
		/// With a nonzero rate, the step is multiplied by the rate once value + step exceeds
		/// step*rate + step/rate. Example: rate 2, step 1 gives a threshold of 2.5, so value 2
		/// grows the step to 2. The product stays in stepSize, so later ticks keep growing.
		/// </summary>
		public virtual double ResolveRange(double value, double dMax, out bool valueIsMajor, out bool lineIsMajor, ref double lastValue)
		{
			lineIsMajor = true;
			value = AdjustToDataValue(value);
			if (m_zOffset	!= 0)
			{
				if (value + stepSize > stepSize * m_zOffset + stepSize / m_zOffset)
				{
					stepSize *= m_zOffset;
					lineIsMajor = true;
				}
				else
				{
					lineIsMajor = (value == stepSize) || ((scaleAxis.Style & AxisStyle.KeepGridStep) != 0);
				}
			}
			else
				lineIsMajor = true;
			valueIsMajor = DataDriven;
			return AdvanceStep(false, stepSize, ref lastValue);
		}

		public virtual string FormatValue(double value, IValueFormat formatting)
		{
			return formatting.FormatNumber(value);
		}

		/// <summary>
		/// Percentage adds two decimals. Scientific subtracts the exponent of the larger bound: a
		/// bound of 5000 gives ceil(3.7)-1 = 3, so 2 decimals become -1.
		/// </summary>
		private int GetAdjDecimals(AxisFormat format, int decimals)
		{
			if (format == AxisFormat.Percentage)
				decimals += 2;
			else if (format == AxisFormat.Scientific)
			{
				double dCeil = Math.Max(Math.Abs(scaleAxis.Min), Math.Abs(scaleAxis.Max));
				int iExponent = (int)(Math.Ceiling(Math.Log10(dCeil)) - 1);
				decimals -= iExponent;
			}

			return decimals;
		}
		#endregion
	}

	/// <summary>
	/// IValueScale implementation to generate intelligent date/time labels
	/// </summary>
	internal class DateTimeScale : ScaleCalculatorBase, IValueScale
	{
		private bool m_bQuarter;
		private bool m_bDay;
		private bool m_bWeek;
		private bool m_bMonth;
		private bool m_bYear;
		private bool m_bAutoAdvance;
		private int m_iCustomLabelsRow;
		private string m_strCustomMainLabels;
		private string m_strSubLabels;

		public DateTimeScale(IAxisBase axis, ScaleInfoBase scaleInfo, IDataArrayEx dataReference) : base(axis, scaleInfo, dataReference)
		{
		}

		#region IValueScale Members

		public void Normalize(ref double dMin, ref double dMax)
		{
		}

		/// <summary>
		/// Snaps a step measured in days to a calendar unit: years, half years, quarters, months,
		/// 15 days, weeks or whole days. For Time and DateTime formats, steps of half a day or less
		/// snap to fractions of a day down to 1/86400, one second. Examples: 40 becomes 60, 3
		/// becomes 7, and 0.3 on a Time axis becomes 0.5.
		/// </summary>
		public double Convert(double dStep, double dDiff)
		{
			AxisFormat format = scaleAxis.Format;

			if (dStep > 180)
				dStep = Math.Ceiling(dStep / 365) * 365;
			else if (dStep > 90)
				dStep = Math.Ceiling(dStep / 180) * 180;
			else if (dStep > 60)
				dStep = Math.Ceiling(dStep / 90) * 90;
			else if (dStep > 14)
				dStep = Math.Ceiling(dStep / 30) * 30;
			else if (dStep > 7)
				dStep = 15;
			else if (dStep > 1)
				dStep = Math.Ceiling(dStep / 7) * 7;
			else if (dStep > 0.5 || (format != AxisFormat.Time && format != AxisFormat.DateTime))
				dStep = Math.Ceiling(dStep);
			else if (dStep > 0.25)
				dStep = 0.5;
			else if (dStep > 0.125)
				dStep = 0.25;
			else if (dStep > 1.0 / 12)
				dStep = 0.125;
			else if (dStep > 1.0 / 24)
				dStep = 1.0 / 12;
			else if (dStep > 1.0 / 48)
				dStep = Math.Ceiling(dStep * 24) / 24;
			else if (dStep > 1.0 / 96)
				dStep = Math.Ceiling(dStep * 24 * 2) / 48;
			else if (dStep > 1.0 / 144)
				dStep = Math.Ceiling(dStep * 24 * 4) / 96;
			else if (dStep > 1.0 / 288)
				dStep = Math.Ceiling(dStep * 24 * 6) / 144;
			else if (dStep > 1.0 / 1440)
				dStep = Math.Ceiling(dStep * 24 * 12) / 288;
			else if (dStep > 1.0 / 2880)
				dStep = Math.Ceiling(dStep * 24 * 60) / 1440;
			else if (dStep > 1.0 / 5760)
				dStep = Math.Ceiling(dStep * 24 * 60 * 2) / 2880;
			else if (dStep > 1.0 / 8640)
				dStep = Math.Ceiling(dStep * 24 * 60 * 4) / 5760;
			else if (dStep > 1.0 / 17280)
				dStep = Math.Ceiling(dStep * 24 * 60 * 6) / 8640;
			else if (dStep > 1.0 / 86400)
				dStep = Math.Ceiling(dStep * 24 * 60 * 12) / 17280;
			else if (dStep > 1.0 / 172800)
				dStep = Math.Ceiling(dStep * 24 * 60 * 60) / 86400;

			return dStep;
		}

		public double ComputeStep(bool isMajor, double dMin, double dMax, double zIndexRate, ref bool bLabelGrid)
		{
			bool isVeryShortTime = false;
			ResetDataCursor();
			stepSize = Math.Abs(isMajor ? scaleAxis.StepBase : scaleAxis.MinorStep);
			dMin = SeekFirstValid(dMin, dMax);

			m_bQuarter = m_bDay = m_bWeek = m_bMonth = m_bYear = m_bAutoAdvance = false;
			m_iCustomLabelsRow = -1;
			if (stepSize >= 365)
			{
				m_bYear = true;
				isVeryShortTime = (stepSize < 365 * 2);
			}
			else
			{
				// Only whole multiples of 30 count as months; 45 gives iMonths 1, and 30 does not
				// equal 45.
				int iMonths = (int)stepSize / 30;
				if (iMonths * 30 == stepSize)
				{
					m_bMonth = true;
					if (iMonths == 3)
					{
						m_bQuarter = true;
						isVeryShortTime = true;
					}
					else
						isVeryShortTime = (iMonths == 1);
				}
				else if (stepSize == 15)
					m_bDay = true;
				else if (stepSize == 7)
					m_bWeek = true;
			}

			m_strCustomMainLabels = m_strSubLabels = null;
			// Labels stay null here, so FormatValue falls back to plain number formatting.
			if ((scaleAxis.Style & AxisStyle.KeepConstantStep) == 0)
				return 0;
			if ((scaleAxis.Style & AxisStyle.AutomaticTextOrientation) != 0)
			{
				if (isVeryShortTime)
					bLabelGrid = true;
			}

			useCustomFormat = bLabelGrid;
			m_bAutoAdvance = true;

			if (bLabelGrid)
			{
				m_strCustomMainLabels = scaleAxis.GetValueFormat(false).CustomFormat;
				m_strSubLabels = null;
				if (m_strCustomMainLabels != null && m_strCustomMainLabels.Length > 0)
				{
					// The custom format is split on ';': part 0 for other steps, 1 for months, 2
					// for the text added once per year, 3 for quarters, 4 for years. Missing parts
					// fall back to the defaults below.
					string[] lines = m_strCustomMainLabels.Split(';');
					if (m_bMonth)
					{
						if (m_bQuarter)
						{
							m_strCustomMainLabels = (lines.Length >= 4) ? lines[3] : null;
						}
						else
						{
							m_strCustomMainLabels = (lines.Length >= 2) ? lines[1] : null;
						}
						m_strSubLabels = (lines.Length >= 3) ? lines[2] : null;
					}
					else if (m_bYear)
						m_strCustomMainLabels = (lines.Length >= 5) ? lines[4] : null;
					else
						m_strCustomMainLabels = lines[0];
				}

				if (m_strSubLabels == null)
					m_strSubLabels = " `yy";

				if (m_strCustomMainLabels == null || m_strCustomMainLabels.Length == 0)
				{
					if (m_bMonth)
					{
						if (m_bQuarter)
							m_strCustomMainLabels = "Q{q}";
						else
							m_strCustomMainLabels = (scaleAxis.Format == AxisFormat.LongDate) ? "MMMM" : "MMM";
					}
					else if (m_bYear)
						m_strCustomMainLabels = "yyyy";
					else
						m_strCustomMainLabels = null;
				}
			}

			DateTime dt = DrawingUtils.FromOADateValue(dMin);
			
			// The first tick is moved to a calendar boundary. For a quarter, May gives ((5+2)/3)*3
			// = 6, so the tick is June 30.
			if (m_bMonth)
			{
				if (m_bQuarter)
				{
					int iMonth = ((dt.Month + 2) / 3) * 3;
					dt = new DateTime(dt.Year, iMonth, DateTime.DaysInMonth(dt.Year, iMonth));
				}
				else
				{
					int ctDays = DateTime.DaysInMonth(dt.Year, dt.Month);
					if (dt.Day != ctDays)
						dt = new DateTime(dt.Year, dt.Month, ctDays);
				}
			}
			else if (m_bDay)
			{
				if (dt.Day > 15)
					dt = new DateTime(dt.Year, dt.Month, DateTime.DaysInMonth(dt.Year, dt.Month));
				else
					dt = new DateTime(dt.Year, dt.Month, 15);
			}
			else if (m_bWeek)
			{
				// A Sunday moves a full week, because its DayOfWeek is 0.
				dt = dt.AddDays(7 - (int)dt.DayOfWeek); // Next Sunday
			}
			else if (m_bYear)
				dt = new DateTime(dt.Year, 12, DateTime.DaysInMonth(dt.Year, 12));
			else
				dt = DrawingUtils.FromOADateValue(Math.Ceiling(dMin / stepSize) * stepSize);

			double dTempStep = DrawingUtils.ToOADateValue(dt);

			return AdvanceStep(true, dTempStep - dMin, ref dTempStep);
		}

		public double ResolveRange(double value, double dMax, out bool valueIsMajor, out bool lineIsMajor, ref double lastValue)
		{
			lineIsMajor = true;
			valueIsMajor = DataDriven;
			
			if (value >= dMax)
			{
				if (DataDriven)
					lastValue = AdjustToDataValue(value);

				return 1;
			}
			value = AdjustToDataValue(value);
			DateTime dt = DrawingUtils.FromOADateValue(value);

			if (m_bMonth)
			{
				dt = dt.AddMonths((int)(stepSize / 30));
				
				// AddMonths clamps the day, so Feb 28 plus a month is Mar 28; snapping to the last
				// day keeps ticks on month ends.
				if (m_bAutoAdvance)
				{
					int days = DateTime.DaysInMonth(dt.Year, dt.Month);
					if (dt.Day < days)
					{
						// Move to the last day of the month
						dt = dt.AddDays(days - dt.Day);
					}
				}
			}
			else if (m_bYear)
				dt = dt.AddYears((int)(stepSize / 365));
			else if (m_bDay)
			{
				int days = DateTime.DaysInMonth(dt.Year, dt.Month);
				// Dates from the 15th move to the month end, a month end moves to the 15th of the
				// next month, and earlier dates move to the 15th.
				if (dt.Day >= 15)
				{
					if (dt.Day == days)
					{
						dt = new DateTime(dt.Year, dt.Month, 15);
						dt = dt.AddMonths(1);
					}
					else
						dt = new DateTime(dt.Year, dt.Month, days);
				}
				else
					dt = new DateTime(dt.Year, dt.Month, 15);
			}
			else
				return AdvanceStep(false, stepSize, ref lastValue);
			return AdvanceStep(false, DrawingUtils.ToOADateValue(dt) - value, ref lastValue);
		}

		/// <summary>
		/// {q} becomes the quarter, so June gives (6-1)/3+1 = 2. For months, the sub-label text is
		/// appended whenever the year differs from the last one formatted; ComputeStep resets that
		/// year to -1.
		/// </summary>
		public string FormatValue(double value, IValueFormat formatting)
		{
			if (m_strCustomMainLabels == null)
				return formatting.FormatNumber(value);

			DateTime dateTime = DrawingUtils.FromOADateValue(value);

			int year = dateTime.Year;
			
			string date;
			if (m_bQuarter)
			{
				int ctQuarter = (dateTime.Month - 1) / 3 + 1;
				date = m_strCustomMainLabels.Replace("{q}", ctQuarter.ToString());
			}
			else
				date = m_strCustomMainLabels;

			if (m_bMonth && m_iCustomLabelsRow != year)
			{
				m_iCustomLabelsRow = year;
				return dateTime.ToString(date + m_strSubLabels, formatting.Culture);
			}
			else
				return dateTime.ToString(date, formatting.Culture);
		}

		#endregion
	}

	/// <summary>
	/// IValueScale implementation to generate labels according to the custom steps of an axis
	/// </summary>
	internal class CustomStepScale : NumericScale
	{
		private double[] m_customLabelValues;
		private double[] m_customRegularLabelValues;
		private int m_ID;
		private bool m_isMajorAskFor;

		/// <summary>
		/// No reference data, so these steps are never data driven. m_customRegularLabelValues
		/// stays null, so minor steps fall back to NumericScale.
		/// </summary>
		public CustomStepScale(IAxisBase axis) : base(axis, null, null)
		{
			m_customLabelValues = axis.CustomStepsArray;
			m_customRegularLabelValues = null;
		}

		#region IValueScale Members

		/// <summary>
		/// Adds the custom steps in a cycle, starting from dMax, until dMin is reached, and returns
		/// the distance to that tick. Example: steps {2,3}, dMin 4, dMax 0 go 0, 2, 5, so 1 is
		/// returned and m_ID is left at 0.
		/// </summary>
		public override double ComputeStep(bool isMajor, double dMin, double dMax, double zIndexRate, ref bool bLabelGrid)
		{
			double[] aLabels = isMajor ? m_customLabelValues : m_customRegularLabelValues;

			m_isMajorAskFor = isMajor;
			if (aLabels != null)
			{
				double dTemp = dMax;
				m_ID = 0;
				while (dTemp < dMin)
				{
					dTemp += aLabels[m_ID];
					m_ID = (m_ID + 1) % aLabels.Length;
				}
				return dTemp - dMin;
			}
			return base.ComputeStep(isMajor, dMin, dMax, zIndexRate, ref bLabelGrid);
		}

		/// <summary>
		/// Returns the next custom step and moves on through the cycle; a value of 0 restarts the
		/// cycle at the first step.
		/// </summary>
		public override double ResolveRange(double value, double dMax, out bool valueIsMajor, out bool lineIsMajor, ref double lastValue)
		{
			lineIsMajor = true;

			double[] customLabels = m_isMajorAskFor ? m_customLabelValues : m_customRegularLabelValues;

			valueIsMajor = true;
			if (customLabels != null)
			{
				if (value == 0)
					m_ID = 0;
				double dTemp = stepSize < 0 ? -customLabels[m_ID]: customLabels[m_ID];
				m_ID = (m_ID + 1) % m_customLabelValues.Length;
				return dTemp;
			}
			return base.ResolveRange(value, dMax, out valueIsMajor, out lineIsMajor, ref lastValue);
		}

		#endregion
	}
}
