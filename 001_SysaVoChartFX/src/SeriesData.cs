/*
 * Stores a chart's values as three parallel series-by-point arrays (Y values, X values and initial
 * values) and manages their size, persistence and optional real-time ring buffering. Writes are
 * bracketed by OpenData and CloseData. OpenData works out the new series and point counts, resizes
 * the stores and sets one-shot interaction flags. CloseData reads those flags to advance the ring
 * head, adjust the X axis and notify the chart of what changed, then clears them. Index helpers
 * map logical point numbers to storage offsets and rotate them by the head offset when a buffer
 * size is set. When no data has been set, ApplyPendingRefresh fills the values with random sample
 * data.
 */
using System;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Extensions;

namespace SysaVo.ChartFX
{
	internal sealed partial class SeriesData : IPersistable, IData
	{
		/// <summary>
		/// A value equal to this marker counts as empty: NoHiddenValue reads it as 0, IsHiddenValue
		/// and IsEmptyValue report it, and UpdateAutoScale skips it.
		/// </summary>
		internal const double EmptyValue = 1e+108;

		/// <summary>
		/// OpenData and CloseData AND the access mode with this mask to strip modifier bits and
		/// keep only the channel selector.
		/// </summary>
		internal const DataAccessMode ChannelMask = DataAccessMode.AnyPt;
		internal const DataAccessMode XDataChannel = DataAccessMode.AnyPtX;
		internal const DataAccessMode IniDataChannel = DataAccessMode.AnyPtIni;

		/// <summary>
		/// These bits are shared by OpenData, CloseData, ResizeStore and the index helpers.
		/// OpenData sets the shift and append bits, CloseData reads them from a saved copy and
		/// clears them.
		/// </summary>
		internal InteractionFlags Flags;
		internal int PointCount;
		internal int SeriesCount;
		internal ChartCore Chart = null;
		/// <summary>
		/// In dynamic-point mode storage grows in multiples of this value. For example,
		/// GetRequiredPoints(23) gives max(PointCount, 30).
		/// </summary>
		internal int PointGranularity = 10;
		internal ChartDisplayInfo Plot;
		internal IDataArrayEx Values2;
		internal IDataArrayEx IniValues2;
		internal IDataArrayEx XValues2;
		internal ChartDataObj ValuesObj;
		internal ChartDataObj IniValuesObj;
		internal ChartDataObj XValuesObj;
		internal LabelList SeriesLabels;
		internal LabelList PointLabels;
		internal LabelList ValueLabels;
		internal LabelList AxisLabels;
		/// <summary>
		/// A nonzero value turns on ring-buffer mode, with this many point slots per series.
		/// </summary>
		internal int RealTimeBufferSize2;
		/// <summary>
		/// Storage slot of logical point 0 within each series while ring mode is on.
		/// </summary>
		internal int RealTimeHeadOffset;
		/// <summary>
		/// Per-series stride used by ComputeDataIndex. ResizeStore and the Points setter keep it
		/// equal to PointCount.
		/// </summary>
		internal int StoredPoints;
		internal int StoredSeries;
		internal RealTimeStyle RealTimeMode;
		internal int AddedPoints;
		internal int DataOffset;
		internal int LabelOffset;
		/// <summary>
		/// In dynamic mode this holds the highest written point index plus one, and CloseData trims
		/// the store to it. For appends it holds the point count from before the append, which
		/// GetPointFromIndex adds as an offset.
		/// </summary>
		internal int MaxPoint;
		/// <summary>
		/// QueuePendingRefresh accumulates these three fields and ApplyPendingRefresh consumes and
		/// resets them.
		/// </summary>
		internal int PendingPoints;
		internal int PendingSeries;
		private AnchorFlags PendingAnchor;
		internal RealTimeSettings RealTime;

		internal string DataFilePath = null;

		/// <summary>
		/// Per-block state for random data in galleries that supply a design: the centre value, the
		/// width a value may deviate across, and half that width.
		/// </summary>
		private class RandomBlock
		{
			public double Start;
			public double Range;
			public double HalfRange;
			public IGalleryDesign Design;
			public int SeriesPerBlock;
		}


// Implementation
		internal SeriesData(ChartCore chart)
		{
			Chart = chart;
			Plot = chart.acx;
			// Each channel gets its own array tagged with its channel and wrapped in a
			// ChartDataObj. The wrapper must follow whenever the array is replaced, as the setters
			// and Serialize do.
			Values2 = new DataArray(this, DataAccessMode.AnyPtY, null);
			ValuesObj = new ChartDataObj(Values2);
			XValues2 = new DataArray(this, XDataChannel, null);
			XValuesObj = new ChartDataObj(XValues2);
			IniValues2 = new DataArray(this, IniDataChannel, null);
			IniValuesObj = new ChartDataObj(IniValues2);
		}

		// implementation of IPersistable
		void IPersistable.Serialize(bool saving, IPersistBase config)
		{
			// The same sequence of keyed calls serves saving and loading, so keys and defaults
			// must stay aligned in both directions.
			Flags = (InteractionFlags) config.Serialize("Flags", Flags, (InteractionFlags) 0);
			config.Serialize("Point", ref PointCount, 0);
			config.Serialize("Series", ref SeriesCount, 0);
			// From file version 11 the arrays are serialized as objects. After loading, each one
			// is re-bound to this owner and its channel and gets a fresh wrapper.
			if (config.FileVersion >= 11)
			{
				Values2 = (IDataArrayEx) config.Serialize("Data", Values2, null, 0);
				XValues2 = (IDataArrayEx) config.Serialize("XData", XValues2, null, 0);
				IniValues2 = (IDataArrayEx) config.Serialize("IniData", IniValues2, null, 0);
				if (!saving)
				{
					Values2.DataObj = this;
					Values2.Channel = DataAccessMode.AnyPtY;
					ValuesObj = new ChartDataObj(Values2);
					XValues2.DataObj = this;
					XValues2.Channel = XDataChannel;
					XValuesObj = new ChartDataObj(XValues2);
					IniValues2.DataObj = this;
					IniValues2.Channel = IniDataChannel;
					IniValuesObj = new ChartDataObj(IniValues2);
				}
			}
			else
			{
				// Older files hold plain double arrays, so each is wrapped in a new DataArray for
				// its channel.
				double [] rgDataSaved = (double []) config.Serialize("Data", null, null, ObjFlags.NonObject);
				Values2 = new DataArray(this, DataAccessMode.AnyPtY, rgDataSaved);
				ValuesObj = new ChartDataObj(Values2);
				double [] rgDataSavedX = (double []) config.Serialize("XData", null, null, ObjFlags.NonObject);
				XValues2 = new DataArray(this, XDataChannel, rgDataSavedX);
				XValuesObj = new ChartDataObj(XValues2);
				double [] rgDataSavedIni = (double []) config.Serialize("IniData", null, null, ObjFlags.NonObject);
				IniValues2 = new DataArray(this, IniDataChannel, rgDataSavedIni);
				IniValuesObj = new ChartDataObj(IniValues2);
			}
			config.Serialize("MaxValues", ref RealTimeBufferSize2, 0);
			config.Serialize("HeadValues", ref RealTimeHeadOffset, 0);
			config.Serialize("NumPoint", ref StoredPoints, 0);
			config.Serialize("NumSeries", ref StoredSeries, 0);
			RealTimeMode = (RealTimeStyle) config.Serialize("RealTime", RealTimeMode, RealTimeStyle.Point);
			config.Serialize("AddedPoints", ref AddedPoints, 0);
			config.Serialize("DataOffset", ref DataOffset, 0);
			config.Serialize("LabelOffset", ref LabelOffset, 0);
			config.Serialize("MaxPoint", ref MaxPoint, 0);
		}

		// Clone
		public SeriesData Clone()
		{
			// The clone shares the chart but starts with fresh empty arrays and copies no values.
			// Only its flags mark the data as set and unnormalized.
			SeriesData data = new SeriesData(Chart);
			data.Flags = InteractionFlags.DataSet | InteractionFlags.Unnormalized;
			return data;
		}

// Accessors
		public IDataArrayEx Values
		{
			get
			{
				return Values2;
			}
			set
			{
				Values2 = value;
				ValuesObj.dataArray = value;
				// Only the Y setter marks the data set and unnormalized. This keeps OpenData from
				// resetting the autoscale; the X and initial-value setters leave the flags alone.
				Flags |= InteractionFlags.DataSet | InteractionFlags.Unnormalized;
			}
		}

		public IDataArrayEx XValues
		{
			get
			{
				return XValues2;
			}
			set
			{
				XValues2 = value;
				XValuesObj.dataArray = value;
			}
		}

		public IDataArrayEx IniValues
		{
			get
			{
				return IniValues2;
			}
			set
			{
				IniValues2 = value;
				IniValuesObj.dataArray = value;
			}
		}

		/// <summary>
		/// Get/Set the number of series in a chart's data source
		/// </summary>
		public int Series
		{
			get
			{
				return SeriesCount;
			}
			set
			{
				SeriesCount = value;
			}
		}

		/// <summary>
		/// Get/Set the number of points in each series in a chart's data source
		/// </summary>
		public int Points
		{
			get
			{
				return PointCount;
			}
			set
			{
				// This also updates the stride StoredPoints but does not resize the arrays.
				StoredPoints = PointCount = value;
			}
		}

		/// <summary>
		/// Prepares one channel for writing n1 series by n2 points. Special DataAccessMode values
		/// in n1 and n2 carry meaning: Unknown for n2 starts dynamic point counting, and Unchanged
		/// keeps the current count unless appending. Modifier bits in wChannel select append,
		/// subset and values-only behaviour.
		/// </summary>
		public void OpenData(DataAccessMode wChannel, int n1, int n2)
		{
			int nSeries = 0, nPoint = 0;
			int nOldPoint = 0;

			if ((wChannel & DataAccessMode.SubImage) != 0)
				Flags |= InteractionFlags.Subset;

			bool bAdd = (wChannel & DataAccessMode.AppendPoint) != 0;
			DataAccessMode wChannelSaved = wChannel;
			wChannel &= ChannelMask;

			// pre-process
			switch ((DataAccessMode) n1)
			{
				// Unknown is rejected for the series count, but for the point count it is accepted
				// as the dynamic mode below.
				case DataAccessMode.Unknown:
					throw new ArgumentOutOfRangeException("n1", "Series number cannot be undetermined");
				case DataAccessMode.Unchanged:
					if (!bAdd)
						nSeries = SeriesCount;
					break;
			}
			switch ((DataAccessMode) n2)
			{
				case DataAccessMode.Unknown:
					MaxPoint = 0;
					nPoint = Math.Max(PointGranularity, PointCount);
					Flags |= InteractionFlags.DynPoints;
					break;
				case DataAccessMode.Unchanged:
					if (!bAdd)
						nPoint = PointCount;
					break;
			}

			if (nSeries == 0)
				nSeries = n1;
			if (nPoint == 0)
				nPoint = n2;

			// An append only clears the array when the requested size differs from the current
			// one.
			bAdd = bAdd && ((nSeries != SeriesCount) || (nPoint != PointCount));

			// which data source are we dealing with?
			IDataArrayEx pArray;
			switch (wChannel)
			{
				case DataAccessMode.AnyPtY: pArray = Values2; break;
				case IniDataChannel: pArray = IniValues2; break;
				case XDataChannel: pArray = XValues2; break;
				// For an unrecognised channel the method returns without resizing or notifying,
				// though Subset, MaxPoint and DynPoints may already have been set.
				default:
					return;
			}

			if (bAdd)
				pArray.ClearData();

			// Check for AutoScale
			if ((Flags & (InteractionFlags.Unnormalized | InteractionFlags.Cleared)) == 0)
				if (Chart.ada.AutoScale)
					Chart.ada.ResetScale();

			// check for real time mode
			if (RealTimeBufferSize2 != 0)
			{
				// An empty array in ring mode starts afresh with n1 series and a zero head and
				// offsets; otherwise the series count is kept. nOldPoint becomes the point count
				// after this write. For example, with buffer 100, 95 points and a tail append of
				// 10, it is 105, which exceeds 100, so RealAppend is set and the ring starts
				// wrapping.
				if (!pArray.HasData)
				{
					nSeries = n1;
					Flags &= ~InteractionFlags.RealAppend;
					RealTimeHeadOffset = 0;
					DataOffset = LabelOffset = 0;
				}
				else
					nSeries = SeriesCount;
				MaxPoint = PointCount;
				nOldPoint = nPoint;
				if ((wChannelSaved & (DataAccessMode.AppendHead | DataAccessMode.AppendTail)) != 0)
				{
					AddedPoints = nPoint;
					nOldPoint += PointCount;
					// A tail append sets ShiftNext and a head append sets ShiftCrnt. CloseData
					// moves the head offset forward or back according to these bits.
					Flags |= (wChannelSaved & DataAccessMode.AppendHead) == 0 ? InteractionFlags.ShiftNext : InteractionFlags.ShiftCrnt;
				}

				// New value?
				if (nOldPoint > RealTimeBufferSize2)
					Flags |= InteractionFlags.RealAppend;
				// In ring mode the store is always sized to the full buffer.
				nPoint = RealTimeBufferSize2;
			}
			else if ((wChannelSaved & (DataAccessMode.AppendHead | DataAccessMode.AppendTail)) != 0)
			{
				// Outside ring mode an append grows the point count by n2 and records the old
				// count in MaxPoint, so that GetPointFromIndex can place new indices after it.
				AddedPoints = nPoint;
				nSeries = SeriesCount;
				MaxPoint = PointCount;
				Flags |= InteractionFlags.ShiftNext;
				nPoint = PointCount + n2;
			}

			if ((wChannelSaved & DataAccessMode.ValuesOnly) == 0)
			{
				bool bShift = (Flags & InteractionFlags.Subset) != 0;
				// In ring mode an array that already holds data is never resized, because it
				// already spans the buffer.
				if ((!pArray.HasData) || (RealTimeBufferSize2 == 0))
					if ((nSeries != SeriesCount) || (nPoint != PointCount))
						ResizeStore(nSeries, nPoint);
				if (!pArray.HasData)
					pArray.ReOrder(nSeries, nPoint, bShift);
				Flags |= InteractionFlags.DataSet | InteractionFlags.Unnormalized;
			}

			// do the actual expansion if in real time wrap mode (i.e., in the process of filling up the buffer)
			if (RealTimeBufferSize2 != 0)
			{
				// While the buffer is still filling, PointCount tracks the points held, capped at
				// the buffer size. For example, with buffer 100, 40 held and 10 appended it
				// becomes 50, and at 95 plus 10 it stops at 100.
				nOldPoint = Math.Min(nOldPoint, RealTimeBufferSize2);
				if (nOldPoint != PointCount)
				{
					PointCount = nOldPoint;
					Flags |= InteractionFlags.PointChanged;
				}
			}
			Chart.F4(Flags);
		}

		/// <summary>
		/// Finishes a write begun by OpenData. It ends dynamic sizing, advances the ring head,
		/// adjusts the X axis and sends the chart a change notification built from the flags
		/// OpenData left.
		/// </summary>
		public void CloseData(DataAccessMode wChannel)
		{
			InteractionFlags dwSaved;
			ScaleFlags nSaveFlags;
			bool bXData, bRefresh, bYData;

			// Subset ends here even for values-only writes, which then return before any
			// notification.
			Flags &= ~InteractionFlags.Subset;
			if ((wChannel & DataAccessMode.ValuesOnly) != 0)
				return;

			bRefresh = (wChannel & DataAccessMode.NoRefresh) == 0;
			bXData = (wChannel & DataAccessMode.UseXData) != 0;

			DataAccessMode wChannelSaved = wChannel;
			wChannel &= ChannelMask;
			nSaveFlags = Plot.m_dwFlags;
			dwSaved = Flags;
			// The one-shot flags are cleared at once, and dwSaved keeps them for the rest of this
			// call.
			Flags &= ~(InteractionFlags.DynPoints | InteractionFlags.DataChanged | InteractionFlags.PointChanged | InteractionFlags.ShiftNext | InteractionFlags.ShiftCrnt);
			Plot.m_dwFlags &= ~ScaleFlags.GlobalStackChange;

// Handle internal changes such as tracking data changes...
			bool bTrack = (RealTimeBufferSize2 != 0) && ((dwSaved & InteractionFlags.RealAppend) != 0);
			// bTrack means the ring is full and wrapping. In that case the point count does not
			// change, so no Y-data notification is raised.
			bYData = ((dwSaved & (InteractionFlags.DataChanged | InteractionFlags.PointChanged)) != 0) && !bTrack;
			Axis pAxisX = Chart.adb;
			bool bValues;
			switch (wChannel)
			{
				case DataAccessMode.AnyPtY:
					// Dynamic-point mode ends by trimming the store to MaxPoint, the highest index
					// written plus one.
					if ((dwSaved & InteractionFlags.DynPoints) != 0)
						ResizeStore(SeriesCount, MaxPoint);
					Chart.F4(dwSaved);
					bValues = true;
					break;
				case IniDataChannel:
				case XDataChannel:
					if ((dwSaved & InteractionFlags.DynPoints) != 0)
						ResizeStore(SeriesCount, MaxPoint);
					bValues = false;
					break;
				default:
					return;
			}

			if (bValues)
			{
				// Perform adjustments
				int nHeadSaved = RealTimeHeadOffset;
				bool bTail = (dwSaved & InteractionFlags.ShiftCrnt) != 0;
				bool bHead = (dwSaved & InteractionFlags.ShiftNext) != 0;
				if (bTrack)
				{
					if (bHead)
					{
						// Tail append: with buffer 100, head 95 and 10 added, the head becomes
						// (95+10)%100 = 5.
						RealTimeHeadOffset = (RealTimeHeadOffset + AddedPoints) % RealTimeBufferSize2;
					}
					else if (bTail)
					{
						// Head append moves the head back. Adding the buffer size first keeps the
						// value non-negative: with head 5 and 10 added, (5+100-10)%100 = 95.
						RealTimeHeadOffset = (RealTimeHeadOffset + RealTimeBufferSize2 - AddedPoints) % RealTimeBufferSize2;
					}
				}
				// Read after the update, so with bTail the mark is the head as it now stands.
				int nHeadOffset = bTail ? RealTimeHeadOffset : nHeadSaved;

				// Axis processing
				if ((wChannelSaved & DataAccessMode.AdjustAxis) != 0)
				{
					// The X axis is only adjusted when it has ticks or the ring is wrapping, and
					// the normal refresh is then suppressed.
					if ((pAxisX.tickCount != 0) || bTrack)
					{
						bRefresh = false;
						if (!bTrack)
						{
							// The tick count is the number of points beyond the marks, divided by
							// the minor step. The division is done in floating point, so a
							// fractional minor step is kept.
							pAxisX.tickCount = (int) ((PointCount - Plot.m_nNumMark) / Math.Abs(pAxisX.minorStep));
							pAxisX.ApplyScrollOffset();
						}
						if ((RealTimeMode & RealTimeStyle.Scroll) != 0)
						{
							int numTracked = 0;
							// For bar galleries the tracked count adds the marker size to the loop
							// line width, or 1 if that line has not been created.
							if ((Plot.m_dwTypeProp & GalleryProp.Bar) != 0)
								numTracked = Chart.ade.m_nMarkerSize + (Chart.acf == null ? 1 : Chart.acf.Width);
							Chart.EJ(nHeadOffset, Plot.m_dwTypeProp, true, bXData, numTracked);
						}
						else if (bTrack)
						{
							if (bHead)
							{
								// DataOffset grows by one per call, whatever AddedPoints is, and
								// LabelOffset follows it only when X data is in use.
								DataOffset++;
								Chart.EK(AddedPoints, bXData, false);
							}
							else if (bTail)
							{
								DataOffset++;
								Chart.EK(-AddedPoints, bXData, false);
							}
							if (bXData)
								LabelOffset = DataOffset;
						}
						else if ((wChannelSaved & (DataAccessMode.AdjustAxis | DataAccessMode.ScrollLast)) == (DataAccessMode.AdjustAxis | DataAccessMode.ScrollLast))
						{
							// With ScrollLast the axis scrolls to its end and the refresh is
							// turned back on.
							pAxisX.firstLabelIndex = pAxisX.ScrollSize;
							pAxisX.ApplyScrollOffset();
							bRefresh = true;
						}
					}
				}
			}

			// Notify for changes
			if ((nSaveFlags & ScaleFlags.GlobalStackChange) != 0)
			{
				// A pending global stack change forces a rescale and a full Y-data notification,
				// even when the data itself is unchanged.
				Chart.adc.K2(true);
				bRefresh = bYData = true;
			}
			SetPropFlag nNotify = SetPropFlag.PropertyPointer;
			if (bRefresh)
				nNotify |= SetPropFlag.TailOff;
			if (Chart.ade.m_nStacked != 0 || Chart.F0(null, MultiFlag.Stacked))
				nNotify |= SetPropFlag.ShadowDisplacement;
			if (bYData)
			{
				nNotify |= SetPropFlag.AxisMax | SetPropFlag.ChartInitialized | SetPropFlag.AxisMin | SetPropFlag.Axis;
				if ((dwSaved & InteractionFlags.DataChanged) != 0)
				{
					nNotify |= SetPropFlag.ScreenCross | SetPropFlag.AxisFormat;
					Chart.acj |= ChartPaintFlags.AlignScreen;
				}
				if ((dwSaved & InteractionFlags.PointChanged) != 0)
				{
					nNotify |= SetPropFlag.AxisFormat | SetPropFlag.ScaleInterval;
				}
			}
			ScaleChanged(wChannel);
			Chart.OnSetProp(nNotify);
		}

		/// <summary>
		/// Sets Cleared for every mask, which stops OpenData's autoscale reset. Clearing values
		/// also zeroes the counts and the real-time buffer size, so ring mode ends without any
		/// notification.
		/// </summary>
		public void ClearData(ClearDataFlag dwMask)
		{
			Flags |= InteractionFlags.Cleared;
			if ((dwMask & ClearDataFlag.Values) != 0)
			{
				Values2.ClearData();
				SeriesCount = PointCount = StoredPoints = RealTimeBufferSize2 = 0;
				RealTimeHeadOffset = DataOffset = LabelOffset = 0;
				Flags &= ~(InteractionFlags.DataSet | InteractionFlags.Unnormalized | InteractionFlags.RealAppend);
			}
			if ((dwMask & ClearDataFlag.XValues) != 0)
				XValues2.ClearData();
			if ((dwMask & ClearDataFlag.IniValues) != 0)
				IniValues2.ClearData();
		}

		public int GetDataIndex(int nSeries, int nValue)
		{
			return ComputeDataIndex(nSeries, nValue, (RealTimeMode & RealTimeStyle.Scroll) != 0);
		}

		public int GetDataIndexFromOffset(int nSeries, int nValue)
		{
			return ComputeDataIndex(nSeries, nValue, false);
		}

		/// <summary>
		/// Values are laid out series by series with stride StoredPoints. In ring mode the point is
		/// rotated by the head offset. For example, with stride 100, buffer 100, head 95, series 2
		/// and point 10, the result is 200 + 105%100 = 205. GetDataIndex skips the rotation for
		/// scrolling styles, while the FromOffset variants always rotate.
		/// </summary>
		private int ComputeDataIndex(int nSeries, int nValue, bool bScroll)
		{
			if (RealTimeBufferSize2 != 0 && !bScroll)
				return StoredPoints * nSeries + (nValue + RealTimeHeadOffset) % RealTimeBufferSize2;
			return StoredPoints * nSeries + nValue;
		}

		public int GetValueIndex(int nValue)
		{
			return ComputeValueIndex(nValue, (RealTimeMode & RealTimeStyle.Scroll) != 0);
		}

		public int GetValueIndexFromOffset(int nValue)
		{
			return ComputeValueIndex(nValue, false);
		}

		private int ComputeValueIndex(int nValue, bool bScroll)
		{
			// This is the same rotation as ComputeDataIndex, without the series stride. For
			// example, with head 95 and buffer 100, point 10 maps to 5.
			if (RealTimeBufferSize2 != 0 && !bScroll)
				return (nValue + RealTimeHeadOffset) % RealTimeBufferSize2;
			return nValue;
		}

		/// <summary>
		/// Maps the index of a point just written to its displayed position, using the shift flags
		/// OpenData set.
		/// </summary>
		public int GetPointFromIndex(int nPointNow)
		{
			if (RealTimeBufferSize2 != 0)
			{
				bool bFull = (Flags & InteractionFlags.RealAppend) != 0;
				if ((Flags & InteractionFlags.ShiftNext) != 0)
				{
					// For a tail append the old count is added until the ring is full; after that
					// the index is used unchanged.
					nPointNow = bFull ? nPointNow : nPointNow + MaxPoint;
				}
				else if ((Flags & InteractionFlags.ShiftCrnt) != 0)
				{
					// A head append mirrors the index: with buffer 100, index 0 gives 99. While
					// still filling, negative results wrap round.
					nPointNow = RealTimeBufferSize2 - nPointNow - 1;
					if (!bFull && nPointNow < 0)
						nPointNow += RealTimeBufferSize2;
				}
				return nPointNow;
			}
			if ((Flags & InteractionFlags.ShiftNext) != 0)
				nPointNow += MaxPoint;
			return nPointNow;
		}

		/// <summary>
		/// Sums absolute values over all series, hidden ones included, and counts empty values as
		/// 0.
		/// </summary>
		public double SumSeriesAtValue(int nValue)
		{
			double dSum = 0;
			for (int nSeries = 0; nSeries < SeriesCount; nSeries++)
			{
				double dValue = NoHiddenValue(GetDataIndex(nSeries, nValue));
				dSum += Math.Abs(dValue);
			}
			return dSum;
		}

		/// <summary>
		/// Passing -1 covers every series. The result is the largest per-series sum of absolute
		/// values, or 0 when there are no series.
		/// </summary>
		public double MaxSeriesSum(int nSeries)
		{
			int nFirst, nLast;
			if (nSeries == -1)
			{
				nFirst = 0;
				nLast = SeriesCount - 1;
			}
			else
				nFirst = nLast = nSeries;

			double dMax = 0;
			for (int curSeries = nFirst; curSeries <= nLast; curSeries++)
			{
				double dSum = 0;
				for (int curPoint = 0; curPoint < PointCount; curPoint++)
				{
					double dValue = NoHiddenValue(GetDataIndex(curSeries, curPoint));
					dSum += Math.Abs(dValue);
				}
				dMax = Math.Max(dMax, dSum);
			}
			return dMax;
		}

		public double NoHiddenValue(int nIndex)
		{
			if (Values2[nIndex] != EmptyValue)
				return Values2[nIndex];
			return 0;
		}

		/// <summary>
		/// The X value is only checked when the chart uses X data and the X array holds data.
		/// </summary>
		public bool IsHiddenValue(int nIndex)
		{
			return Values2[nIndex] == EmptyValue || (Plot.m_bUseXData && XValues2.HasData && XValues2[nIndex] == EmptyValue);
		}

		/// <summary>
		/// Grows the store so that (nSeries, nPoints) fits and never shrinks it. It does nothing in
		/// ring mode. For example, with 3 series of 10 points, writing (5, 12) resizes to 6 by 13,
		/// or to 6 by 20 in dynamic mode with granularity 10.
		/// </summary>
		public void AdjustSize(int nSeries, int nPoints)
		{
			if (RealTimeBufferSize2 == 0)
			{
				if (nSeries >= SeriesCount || nPoints >= PointCount)
				{
					int nNewSeries = Math.Max(nSeries + 1, SeriesCount);
					int nNewPoints = GetRequiredPoints(nPoints);
					ResizeStore(nNewSeries, nNewPoints);
				}
				if ((Flags & InteractionFlags.DynPoints) != 0)
					MaxPoint = Math.Max(MaxPoint, nPoints + 1);
			}
		}

		public void FitNewValue(int nSeries, int nPoint, DataAccessMode nChannel, double dValue)
		{
			Axis axis;
			// X values widen the X axis; every other channel widens the axis of that series.
			if (nChannel == XDataChannel)
				axis = Chart.adb;
			else
				axis = Chart.F3(null, nSeries);
			axis.ExpandRange(dValue);
			if (Chart.adn != null)
				Chart.adn.L4(nSeries, nPoint);
		}

		public int RealTimeBufferSize
		{
			get
			{
				return RealTimeBufferSize2;
			}
			set
			{
				// Clearing zeroes RealTimeBufferSize2, so the new size must be assigned after the
				// clear.
				ClearData(ClearDataFlag.Values | ClearDataFlag.XValues | ClearDataFlag.IniValues);
				RealTimeBufferSize2 = value;
				Chart.OnSetProp(SetPropFlag.RunTimeFlags | SetPropFlag.AxisFormat | SetPropFlag.Data | SetPropFlag.ScaleInterval | SetPropFlag.ScreenCross | SetPropFlag.PropertyPointer | SetPropFlag.TailOff);
			}
		}

		public void ApplyPendingRefresh(AnchorFlags anchor)
		{
			// Runs when data has been neither set nor cleared, or when a refresh is queued. The
			// caller's anchor flags are merged with the queued ones, and the queue is reset
			// afterwards.
			if (((Flags & (InteractionFlags.DataSet | InteractionFlags.Cleared)) == 0) || ((Flags & InteractionFlags.PendingRefresh) != 0))
			{
				Flags &= ~InteractionFlags.PendingRefresh;
				GenerateData(PendingPoints, PendingSeries, anchor | PendingAnchor);
				if ((anchor & AnchorFlags.ResetScale) != 0)
					Flags &= ~InteractionFlags.Unnormalized;
				Chart.acx.ComputeAxisRange();
				PendingPoints = PendingSeries = 0;
				PendingAnchor = (AnchorFlags) 0;
			}
		}

		public void RequestRefresh(AnchorFlags anchor)
		{
			QueuePendingRefresh(0, 0, anchor);
		}

		private bool ScaleChanged(DataAccessMode channel)
		{
			bool bScaleChanged = false;
			// Only acts when this object is the one the chart holds in abo.
			if (this != Chart.abo)
				return false;
			GlobalAttributes pGallery = Chart.ade;
			// Let the extension handle it if they need data
			if (Chart.adr != null)
				Chart.adr.InvokeExtensionMethod(TickKind.Data, IDataXMethod.DataChanged, new object[] { channel });

			if (pGallery.m_pGalleryTypeEx != null)
			{
				bScaleChanged = pGallery.m_pGalleryTypeEx.ConvertData(pGallery.m_nGalleryIndex, channel);
			}
			return bScaleChanged;
		}

		internal static bool IsEmptyValue(double d)
		{
			return d == EmptyValue;
		}

		// adjustments for maximum data management
		internal int GetRequiredPoints(int nBlock)
		{
			// Dynamic mode rounds up to the next multiple of PointGranularity above nBlock;
			// otherwise it returns nBlock + 1. Neither result drops below PointCount.
			if ((Flags & InteractionFlags.DynPoints) != 0)
				return Math.Max(PointCount, (nBlock / PointGranularity + 1) * PointGranularity);
			return Math.Max(nBlock + 1, PointCount);

		}

		/// <summary>
		/// Picks one of three cases. Point3D galleries get 0 up to the largest series sum. Full
		/// stacking gets fixed limits. Otherwise every visible point widens its axis.
		/// </summary>
		internal void UpdateAutoScale()
		{
			Plot.m_dwFlags &= ~ScaleFlags.FirstXCross;
			if (!Values2.HasData)
				return;

			if ((Plot.m_dwTypeProp & GalleryProp.Point3D) != 0)
			{
				Axis pAxis3D = Chart.ada;
				if (!pAxis3D.AutoScale)
					return;

				pAxis3D.scaledMin = pAxis3D.minValue = 0;
				pAxis3D.scaledMax = pAxis3D.maxValue = MaxSeriesSum(-1);
				return;
			}

			if (Chart.ade.m_nStacked == Stacked.Full)
			{
				Axis pAxisY = Chart.ada;
				if (!pAxisY.AutoScale)
					return;

				// Full stacking uses 0 to 1 for percent labels and 0 to 100 otherwise, mirrored
				// below zero when the axis minimum is negative.
				double dFullMax = pAxisY.LabelsFormat.Format == AxisFormat.Percent ? 1 : 100;
				double dFullMin = pAxisY.minValue < 0 ? -dFullMax : 0;
				pAxisY.scaledMin = pAxisY.minValue = dFullMin;
				pAxisY.scaledMax = pAxisY.maxValue = dFullMax;
				return;
			}

			Chart.adc.K1();
			Axis pAxis = Chart.adb;
			for (int curPoint = 0; curPoint < PointCount; curPoint++)
			{
				double dMin, dMax = dMin = 0;
				for (int curSeries = 0; curSeries < SeriesCount; curSeries++)
				{
					if (!Chart.F2(curSeries, MultiFlag.NoHidden).Visible)
						continue;
					int nOffset = GetDataIndex(curSeries, curPoint);
					Axis axis = Chart.F3(null, curSeries);

					double dValue = Values2[nOffset];

					if (axis.AutoScale && (!IsEmptyValue(dValue)))
					{
						if (Chart.F2(curSeries, MultiFlag.Stacked).Stacked)
						{
							// Stacked series keep separate positive and negative running totals
							// per point, and each total widens the axis. For example, 3, -2, 4
							// widen it at 3, -2 and 7.
							if (dValue >= 0)
							{
								dMax += dValue;
								axis.ExpandRange(dMax);
							}
							else
							{
								dMin += dValue;
								axis.ExpandRange(dMin);
							}
						}
						else
						{
							if (dValue >= 0)
								dMax = dValue;
							else
								dMin = dValue;
							axis.ExpandRange(dValue);
							if (IniValues2.HasData)
								axis.ExpandRange(IniValues2[nOffset]);
						}
					}
					// X values widen the X axis for every visible series, whether or not the Y
					// value is empty or its axis autoscales.
					if (XValues2.HasData)
						pAxis.ExpandRange(XValues2[nOffset]);
				}
			}
			Plot.m_dwFlags &= ~ScaleFlags.FirstXCross;
			Chart.adc.K2(true);
		}

		internal void ResizeStore(int nSeries, int nPoint)
		{
			// Subset mode asks ReOrder to shift existing data.
			bool fShift = (Flags & InteractionFlags.Subset) != 0;

			if (nSeries != SeriesCount)
				Flags |= InteractionFlags.DataChanged;
			if (nPoint != PointCount)
				Flags |= InteractionFlags.PointChanged;

			// Only arrays that hold data are reordered; empty ones are shaped later by OpenData.
			if (Values2.HasData)
				Values2.ReOrder(nSeries, nPoint, fShift);
			if (XValues2.HasData)
				XValues2.ReOrder(nSeries, nPoint, fShift);
					
			if (IniValues2.HasData)
				IniValues2.ReOrder(nSeries, nPoint, fShift);
			
			StoredSeries = SeriesCount = nSeries;
			StoredPoints = PointCount = nPoint;
		}


		internal void QueuePendingRefresh(int subHand1, int subHand2, AnchorFlags flags)
		{
			// Set notification flags
			Flags |= InteractionFlags.PendingRefresh;
			Chart.OnSetProp(SetPropFlag.RunTimeFlags | SetPropFlag.AxisFormat | SetPropFlag.Data | SetPropFlag.ScaleInterval | SetPropFlag.ScreenCross | SetPropFlag.PropertyPointer | SetPropFlag.TailOff);

			// Only positive sizes replace the queued ones, and anchor flags accumulate across
			// calls.
			if (subHand1 > 0)
				PendingPoints = subHand1;
			if (subHand2 > 0)
				PendingSeries = subHand2;
			PendingAnchor |= flags;
		}

		private void GenerateData(int subHand1, int subHand2, AnchorFlags Mask)
		{
			// When a data file is set, it is loaded through a TextProvider and the previous data
			// source is then restored. The listed file-access errors fall through to random
			// generation.
			if ((DataFilePath != null) && (DataFilePath.Length > 0))
			{
				object dataSave;
				try
				{
					dataSave = Chart.DataSource;
					Chart.DataSource = new TextProvider(DataFilePath);
					Chart.DataSource = dataSave;
					return;
				}
				catch (System.IO.DirectoryNotFoundException)
				{
				}
				catch (System.IO.FileNotFoundException)
				{
				}
				catch (UnauthorizedAccessException)
				{
				}
				catch (System.Security.SecurityException)
				{
				}
			}

			// default assignment...just in case
			if (subHand1 <= 0)
				subHand1 = SeriesCount <= 0 ? 2 : SeriesCount;
			// Defaults to 2 series and 5 points when the current counts are empty.
			if (subHand2 <= 0)
				subHand2 = PointCount <= 0 ? 5 : PointCount;

			// random number seeding
			Random rand;
			// NoMinMax uses a fixed seed, so the generated data repeats from run to run.
			if ((Chart.abt & ChartTypeEx.NoMinMax) != 0)
				rand = new Random(0);
			else
				rand = new Random();

			// intiailize stuff
			double dMinSaved, dMaxSaved;
			double dMin = dMinSaved = Chart.ada.Min;
			double dMax = dMaxSaved = Chart.ada.Max;
			bool bScaleChanged;

			// With no usable axis limits, or with NoBlockGen, values fall in 0 to 100 and the axis
			// scale is left alone afterwards.
			if (((Chart.ada.style & AxisStyle.NoBlockGen) != 0) || dMin == double.MaxValue || dMin == -1.79769313486231e+308 || dMax == double.MaxValue || dMax == -1.79769313486231e+308)
			{
				dMax = 100;
				dMin = 0;
				bScaleChanged = false;
			}
			else
				bScaleChanged = true;
			if (dMax < dMin)
			{
				double dSwap = dMax;
				dMax = dMin;
				dMin = dSwap;
			}
			// The range is inset by a tenth at each end, and each walk step lies in plus or minus
			// a tenth of the range. For example, 0 to 100 walks within 10 to 90 in steps of up to
			// 10.
			double dRange = dMax - dMin;
			dMax -= dRange / 10;
			dMin += dRange / 10;
			double dWidth = dRange / 5;
			double dOffset = dWidth / 2;

			// Check for galleries that can supply series-matched ranges
			GlobalAttributes pGallery = Chart.ade;
			IGalleryDesign pGalle = (IGalleryDesign) pGallery.m_pGalleryType.GetAttr(pGallery.m_nGalleryIndex, GalleryAttribute.DataTypeDesign, 0, null);
			RandomBlock[] cache = null;
			double[] block = null;
			int nTypes = 0;
			if (pGalle == null)
			{
				// Without a design, KeepData leaves data that is already set untouched.
				if (((Mask & AnchorFlags.KeepData) != 0) && ((Flags & InteractionFlags.DataSet) != 0))
					return;
			}
			else
			{
				int nPerBlock;
				int nDesire = pGalle.DesiredSeries;
				if (nDesire != -1)
					nPerBlock = subHand1 = nDesire;
				else
				{
					nPerBlock = pGallery.m_pGalleryType.GetNumSeries(pGallery.m_nGalleryIndex);
					// A series count that is not a multiple of the block size drops to one block.
					// For example, 2 per block and 5 series gives 2.
					if ((subHand1 % nPerBlock) != 0)
						subHand1 = nPerBlock;
				}
				nDesire = pGalle.DesiredPoints;
				if (nDesire != -1)
					subHand2 = nDesire;

				// The design supplies the deviation width used by every block.
				dWidth = pGalle.SetRange(dMin, dMax);
				nTypes = subHand1 / nPerBlock;
				cache = new RandomBlock[nTypes];
				int numT;
				for (numT = 0; numT < nTypes; numT++)
				{
					cache[numT] = new RandomBlock();
					cache[numT].Design = pGalle;
					cache[numT].SeriesPerBlock = nPerBlock;
					cache[numT].Range = dWidth;
				}
				block = new double[nPerBlock];
			}
			// The flags are saved so that Unnormalized can be restored after generation.
			InteractionFlags dwTmp = Flags;
			if (bScaleChanged)
				Flags |= InteractionFlags.Unnormalized;
			OpenData(DataAccessMode.AnyPtY, subHand1, subHand2);
			IDataArrayEx array = Values2;

			// fill the array
			int index;
			if (cache == null)
			{
				for (index = 0; index < subHand1; index++)
				{
					double dValue = rand.NextDouble() * dRange + dMin;
					int count;
					for (count = 0; count < subHand2; count++)
					{
						// This is a random walk per series: a step that leaves the inset range is
						// pushed back by one step width.
						dValue += rand.NextDouble() * dWidth - dOffset;
						if (dValue < dMin)
							dValue += dWidth;
						else if (dValue > dMax)
							dValue -= dWidth;
						((IDataArray) array)[index, count] = dValue;
					}
				}
			}
			else
			{
				for (index = 0; index < nTypes; index++)
				{
					cache[index].Start = rand.NextDouble() * dRange + dMin;
					cache[index].HalfRange = cache[index].Range / 2;
				}
				for (int point = 0; point < subHand2; point++)
				{
					int series = 0;
					for (int nType = 0; nType < nTypes; nType++)
					{
						// Each block draws one value around its start and seeds block[0] with it.
						// The design may then fill the rest, and the block's values go to
						// consecutive series.
						double dValue = cache[nType].Start + rand.NextDouble() * cache[nType].Range - cache[nType].HalfRange;
						if (dValue < dMin)
							dValue += cache[nType].Range;
						else if (dValue > dMax)
							dValue -= cache[nType].Range;
						block[0] = dValue;
						if (cache[nType].Design != null)
							cache[nType].Design.GetRandomData(block, rand);
						int nSetNext = cache[nType].SeriesPerBlock;
						for (int toSet = 0; toSet < nSetNext; toSet++)
						{
							((IDataArray) array)[series, point] = block[toSet];
							series++;
						}
					}
				}
			}
			// cleanup the data
			DataAccessMode wChannel = DataAccessMode.AnyPtY;
			// The chart is only refreshed when RoundedBlock is requested.
			if ((Mask & AnchorFlags.RoundedBlock) == 0)
				wChannel |= DataAccessMode.NoRefresh;
			CloseData(wChannel);

			// do this only if we generated some random stuff
			if (bScaleChanged)
			{
				// Restores the earlier Unnormalized state and, unless MinMax is set, the axis
				// limits that generation changed.
				if ((dwTmp & InteractionFlags.Unnormalized) == 0)
					Flags &= ~InteractionFlags.Unnormalized;
				if ((Mask & AnchorFlags.MinMax) == 0)
				{
					Chart.ada.Min = dMinSaved;
					Chart.ada.Max = dMaxSaved;
				}
			}
		}
	}
}
