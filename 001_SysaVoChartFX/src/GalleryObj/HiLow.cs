/*
 * Implements three chart gallery types: hi-low/candle/hi-low-open, line/step-line, and Pareto.
 * Each implements IGalleryType and is called once per point through Paint. Each keeps the previous
 * point's pixel position in fields, so that point's segment or bar can be drawn when the next one
 * arrives. HiLow works on groups of three or four consecutive series per value.
 * GetAttr(OhlcSeriesNum) sets the group bounds and the skip flag that Paint then reads, so it must
 * run before Paint for each point. Pareto reuses Line's static segment and marker helpers to draw
 * its cumulative line over its bars.
 */
using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.GalleryObj
{
	/// <summary>
	/// 这个类用来实现HiLow图形类型
	/// </summary>
	public sealed class HiLow: IGalleryType, IPersistable
	{
		// Variables used in the painting of each point
		bool	m_bFirstVal;
		/// <summary>
		/// Series bounds of the current group: m_nSer is the series that started it, and
		/// m_nFirstSer is the lower of the two ends, whichever direction the series are walked.
		/// </summary>
		int		m_nSer,
				m_nFirstSer,
				m_nLastSer;
		/// <summary>
		/// True when the group's third series value is at least its second, as computed in GetAttr;
		/// chooses the colour series and which side the candle connectors go on.
		/// </summary>
		bool	m_bUp;

		/// <summary>
		/// Pixel of the previous series in the group, so each series paints the bar between its own
		/// value and the one before.
		/// </summary>
		int		m_nOldY;
		/// <summary>
		/// Stores whether the previous value was clipped to the axis range, despite its name.
		/// </summary>
		bool	m_bOldStart;

		/// <summary>
		/// Set in GetAttr when the group cannot be drawn; Paint then returns at once.
		/// </summary>
		bool	m_bSkip;
		/// <summary>
		/// When set, the HiLow gallery uses four series per group instead of three (see
		/// GetRequiredSeries).
		/// </summary>
		bool	m_bHiLow4Series;

		// Implements IGalleryType
		public	HiLow() 
		{
			// Forces GetAttr to start a new series group on its next call.
			m_bFirstVal = true;
		}		
		
		void IPersistable.Serialize(bool bSave, IPersistBase store) 
		{
			// Only the four-series flag is persisted, with false as its default.
			store.Serialize("HiLowClose4Series", ref m_bHiLow4Series, false);
		}
	
		/// <summary>
		/// 重置
		/// </summary>
		void IGalleryType.Reset() 
		{
			m_bFirstVal = true;
		}
			
		/// <summary>
		/// 获取数遍
		/// </summary>
		/// <param name="nSeries">数量</param>
		int IGalleryType.GetNumSeries(int nSeries) 
		{
			// Ignores the count passed in and treats it as a gallery number: HiLow without the
			// four-series flag needs 3 series, every other case needs 4.
			return GetRequiredSeries(nSeries);
		}

		/// <summary>
		/// 获取属性
		/// </summary>
		/// <param name="nRow">行</param>
		/// <returns>获取的属性</returns>
		GalleryProp IGalleryType.GetProperties(int nRow) 
		{
			return (GalleryProp)39072;
		}

		/// <summary>
		/// 获取属性
		/// </summary>
		/// <param name="nSer">系列</param>
		/// <param name="ga">获取的属性</param>
		/// <param name="nVal">值</param>
		/// <param name="pm">PaintMarkBase</param>
		/// <returns>获取的属性</returns>
		object IGalleryType.GetAttr(int nSer, GalleryAttribute ga, int nVal, PaintMarkBase pm) 
		{
			switch (ga) 
			{
				case GalleryAttribute.OhlcSeriesNum:
				{
					int nSerCount;
					// Series can be walked in descending order; the group then ends nMultiSer-1
					// series below the start instead of above.
					bool bBackwards = pm.m_nFirstSer > pm.m_nLastSer;
					int nMultiSer = GetRequiredSeries((int)pm.m_attributesThis.m_nGallery);
					// Group state is only set on the group's first series; Paint sets m_bFirstVal
					// again after the group's last series.
					if (m_bFirstVal) 
					{
						m_nSer = pm.m_nCurSer;
						// Example: forward walk from series 4 with nMultiSer 4 gives m_nLastSer 7
						// and m_nFirstSer 4; backward from 7 gives 4 and 4.
						m_nLastSer = bBackwards ? m_nSer - (nMultiSer-1) : m_nSer + (nMultiSer-1);
						m_bFirstVal = false;					
						m_nFirstSer = Math.Min(m_nSer, m_nLastSer);
						m_bUp = true;
						m_bSkip = false;
					}

					if (nSer != (int)Series.RandomLabels) 
					{
						IData iData = pm.m_data;
						IDataArrayEx var = iData.Values;

						// A group is skipped if it would run past the last series. Unless data is
						// SimpleData, it is also skipped when it does not start on a multiple of
						// the group size. For example, with 6 series and size 4, a start of 2
						// fails both tests and a start of 4 fails the first.
						if (pm.IsMulti(MultiFlag.SimpleData))
							m_bSkip = m_nFirstSer + nMultiSer > pm.m_nSerie;
						else
							m_bSkip = m_nFirstSer + nMultiSer > pm.m_nSerie || m_nFirstSer % nMultiSer != 0;

						if (!m_bSkip) 
						{
							int nLow = iData.GetDataIndex(1+m_nFirstSer, pm.m_nCurVal);
							int nHigh = iData.GetDataIndex(2+m_nFirstSer, pm.m_nCurVal);
							m_bUp = var[nHigh] >= var[nLow];
						}

						// Only the group's middle series takes its colour from the direction:
						// first+1 when rising, first+2 when falling. Every other series uses the
						// group's first series, and the result is clamped to the last valid
						// series.
						if ((!bBackwards && pm.m_nCurSer == m_nFirstSer+2) ||
							bBackwards && pm.m_nCurSer == m_nFirstSer+1) 
						{
							nSerCount = (m_bUp ? m_nFirstSer+1 : 2+m_nFirstSer);
						}
						else
							nSerCount = m_nFirstSer;
					}
					else 
						nSerCount = m_nFirstSer;

					return Math.Min(nSerCount, pm.m_nSerie-1);
				}
				case GalleryAttribute.RandomDesigner: 
					return new GalleryDesign(nSer, m_bHiLow4Series);
				case GalleryAttribute.LegendItem:
					return ChartWinForms.GetLegend(Gallery.Bar, nVal);
			}
			return null;
		}

		void IGalleryType.Paint(int nSer, PaintMarkBase pm, out int nSideBySide, out int nDual) 
		{
			int nSideOffset;

			int nZWidth = pm.m_zWidth;
			int nSideBy2 = 0;

			int i, iOpen, iHigh, iLow, iClose;

			int nHiLow	= GetRequiredSeries((int)pm.m_attributesThis.m_nGallery);

			int iX;

			bool bBackwards = pm.m_nFirstSer > pm.m_nLastSer;

			// A skipped group draws nothing, ends the group and reports a single cluster.
			if (m_bSkip) 
			{
				m_bFirstVal = true;
				pm.m_nThisCluster = 1;
				nSideBySide = 1;
				nDual = 0;
				return;
			}

			IData iData = pm.m_data;
			IDataArrayEx var = iData.Values;

			// For hidden points the position and data index come straight from pm, and no bar is
			// drawn.
			if (pm.m_nHidden != 0) 
			{
				nSideOffset		= pm.m_xyIndex;
				iClose = pm.m_nIndex;
			} 
			else 
			{
				int nSerPos = pm.m_nCurSer - m_nFirstSer;

				// Series order is reversed when the inversion flag (flipped while detecting)
				// agrees with the 3D face angle. Above 180 degrees with 3D on, inverted order
				// reverses; otherwise non-inverted order reverses. The position in the group is
				// then mirrored, e.g. position 0 of 4 becomes 3.
				bool bInvertColors = pm.m_bDetecting ? !bBackwards : bBackwards;
				int nFaceViewingAngle = (pm.m_scaleInfo.m_bHorizontal ? pm.m_px3D.AngleY : pm.m_px3D.AngleX);
				bool bShow3D = pm.m_px3D.Show3DView;
				if ((( bInvertColors && bShow3D == true && nFaceViewingAngle > 180) ||
					(!bInvertColors && (!bShow3D || nFaceViewingAngle <= 180)))) 
				{
					nSerPos = nHiLow - 1 - nSerPos;
					bBackwards = !bBackwards;
				}
				iLow = iData.GetDataIndex(m_nFirstSer, pm.m_nCurVal);
				iOpen = iData.GetDataIndex(1+m_nFirstSer, pm.m_nCurVal);
				iHigh = iData.GetDataIndex(2+m_nFirstSer, pm.m_nCurVal);
				// In the three-series HiLow layout the third series is both high and close, so
				// iHigh takes the second series' index and position 2 is treated as position 3.
				if (pm.m_attributesThis.m_nGallery == Gallery.HiLow && !m_bHiLow4Series)
				{
					iClose = iHigh; iHigh = iOpen;
					if (nSerPos == 2) nSerPos = 3;
				} 
				else 
				{
					iClose = iData.GetDataIndex(3+m_nFirstSer, pm.m_nCurVal);
					// In the four-series HiLow layout iOpen is pointed at the third series' index.
					if(m_bHiLow4Series)
						iOpen = iHigh;
				}

				bool bIsStart;

				// Decides which positions are bar starts and which are the bars between two
				// levels; this sets the bar width and whether connectors are drawn.
				if (pm.m_attributesThis.m_nGallery == Gallery.HiLow)
					bIsStart = bBackwards ? (nSerPos != 1) : (nSerPos != 3);
				else 
				{
					bIsStart = !bBackwards && (nSerPos % 2 != 0) || 
						bBackwards && ((nSerPos & 1) == 0);
				}

				int nBarWidth = pm.m_xyWidth / pm.m_nSideBySide;
				if (pm.IsType(ChartType.Horizontal)) 
				{
					// Horizontal charts centre the bar in the point's slot; vertical charts also
					// move it over by m_nSide bar widths inside a side-by-side cluster.
					nSideOffset = pm.m_xyIndex + pm.m_scaleInfo.m_iXsig * ((pm.m_scaleInfo.m_xyDist + 1) / 2);
				} 
				else
				{
					nSideOffset = pm.m_xyIndex + pm.m_scaleInfo.m_iXsig * ((pm.m_scaleInfo.m_xyDist-pm.m_xyWidth+nBarWidth+1) / 2 + nBarWidth * pm.m_nSide);
				}
				// Thin bars use a third of the slot width and depth, and are pushed back by one
				// third of the depth so they sit mid-slot.
				if (bIsStart || pm.m_attributesThis.m_nGallery != Gallery.HiLowOpen) 
				{
					nBarWidth /= 3;
					nZWidth		/= 3;
					nSideBy2	+= nZWidth;
				}

				// In the four-series HiLow layout, position 2 sets no value and draws nothing.
				if (pm.m_attributesThis.m_nGallery != Gallery.HiLow || !m_bHiLow4Series || nSerPos != 2) 
				{
					switch (nSerPos) 
					{
						case (int)Ohlc.Open:
							if (bBackwards)
								pm.m_nIndex = iHigh;
							// Each position takes a value from the max or min of two data points
							// rather than one point, so the stacked pieces join up whichever value
							// is larger.
							pm.m_dValue = Math.Max(var[iClose], var[iLow]);
							break;
						case (int)Ohlc.HiLowTwo:
							if (bBackwards) 
							{
								if (var[iOpen] > var[iHigh])
									pm.m_nIndex = iOpen;
								else
									pm.m_nIndex = iLow;
							} 
							else 
								pm.m_nIndex = iHigh;
							pm.m_dValue = Math.Max(var[iOpen], var[iHigh]);
							break;
						case (int)Ohlc.HiLow:
							if (bBackwards) 
								pm.m_nIndex = iOpen;
							else
							{
								if (var[iOpen] < var[iHigh])
									pm.m_nIndex = iLow;
								else 
									pm.m_nIndex = iOpen;
							}
							pm.m_dValue = Math.Min(var[iHigh], var[iOpen]);
							break;
						case (int)Ohlc.Close:
							if (!bBackwards) 
								pm.m_nIndex = iHigh;
							pm.m_dValue = Math.Min(var[iClose], var[iLow]);
							break;
						default:
							nSideBySide = 1;
							nDual = 0;
							return;
					}

					bool bClipped;
					// Values outside the axis range are clamped before conversion to pixels; a
					// clipped value suppresses the closing connector below and is remembered in
					// m_bOldStart.
					if (pm.m_dValue > pm.m_dMax) 
					{
						pm.m_dValue = pm.m_dMax;
						bClipped = true;
					} else if (pm.m_dValue < pm.m_dMin) 
					{
						pm.m_dValue = pm.m_dMin;
						bClipped = true;
					} else
						bClipped = false;
			
					iX = pm.m_axis.ValueToPixel(pm.m_dValue);

					if (pm.m_bPaint) 
					{ 
						// The group's first series has no previous pixel yet, so it only records
						// m_nOldY.
						if (pm.m_nCurSer != m_nSer)
						{ 
							iOpen = nSideOffset - pm.m_scaleInfo.m_iXsig * nBarWidth / 2;
							int zWidth = Math.Max(nBarWidth, (int)pm.m_attributesThis.m_nMarkerSize);
							// Candles get an extra connector on the side given by m_bUp, but only
							// when neither this nor the previous value was clipped or a start.
							if (!m_bOldStart && !bIsStart &&
								pm.m_attributesThis.m_nGallery == Gallery.Candle) 
							{
								iHigh = (bBackwards ? m_nOldY : iX);
								iLow = (bBackwards ? m_nOldY : iX);
								Bar.PaintBar(pm, (m_bUp ? iOpen-zWidth : iOpen+nBarWidth),
									iLow, zWidth, iHigh, pm.m_p3DMarker.z+nSideBy2, nZWidth, Face.ClusterSep,
									Double.MaxValue);
							}
							// A start at the same pixel as the previous value would be a
							// zero-height bar and is skipped, except on polar charts.
							if (!bIsStart || m_nOldY != iX || pm.IsType(ChartType.Polar)) 
							{
								Bar.PaintBar(pm, iOpen, iX, nBarWidth, m_nOldY, pm.m_p3DMarker.z+nSideBy2, nZWidth, Face.Front, Double.MaxValue);
							}
							if (!bClipped && !bIsStart && pm.m_attributesThis.m_nGallery != Gallery.HiLowOpen) {
								// When borders are off, the connector is stretched by one pixel
								// toward the previous value to close the gap.
								iHigh = (bBackwards ? (pm.m_bBorders ? iX : iX+1) : m_nOldY);
								iLow = (bBackwards ? iX : (pm.m_bBorders ? m_nOldY : m_nOldY-1));
								Bar.PaintBar(pm, (m_bUp ? iOpen + nBarWidth : iOpen-zWidth),
									iLow, zWidth, iHigh, pm.m_p3DMarker.z+nSideBy2, nZWidth, Face.ClusterSep,
									Double.MaxValue);
							}
						}
					}

					m_nOldY = iX;
					m_bOldStart = bClipped;
				}
			}

			// Three-series HiLow reports the high/close index for the point.
			if (pm.m_attributesThis.m_nGallery == Gallery.HiLow && !m_bHiLow4Series)
				pm.m_nIndex = iClose;

			i = pm.m_nCurSer;
			// On horizontal charts the last series of a group goes back to the group's first
			// series for the next value, unless this was the last value. It returns without
			// setting the point position and reports dual mode.
			if (pm.IsType(ChartType.Horizontal)) 
			{
				if (i == m_nLastSer) 
				{
					if (pm.m_nCurVal == pm.m_nLastVal) 
					{
						m_bFirstVal = true;
					} 
					else 
					{
						pm.m_nCurSer	= m_nSer;
						pm.m_nThisCluster = pm.GetReqSeries(i);
					}
					nSideBySide = 0;
					nDual = 1;
					return;
				}
			} 
			else if (i == m_nLastSer) 
			{
				m_bFirstVal = true;
			}

			// Position for labels and markers: the bar's offset, moved back by the same z shift
			// used to thin the bar.
			pm.m_xyIndex = nSideOffset;
			pm.GetPointPos();
			pm.m_p3DMarker.z = pm.m_p3DMarker.z + nSideBy2;
			nSideBySide = 1;
			nDual = 0;
		}

		int GetRequiredSeries(int nGallery) 
		{
			if (nGallery != (int)Gallery.HiLow || m_bHiLow4Series)
				return 4;
			else
				return 3;
		}
		[System.ComponentModel.DefaultValue(false), System.ComponentModel.Browsable(false)]
		public bool HiLowClose4Series {
			get { return m_bHiLow4Series; }
			set { m_bHiLow4Series = value; }
		}
	}

	sealed class GalleryDesign: IGalleryDesign 
	{
		double	m_dMin, m_dMax, m_dRange;
		Gallery	m_nGallery;
		bool	m_bHiLow4Series;

		public GalleryDesign(int nGallery, bool bHiLow4Series) 
		{
			// Takes an int value and casts it to Gallery to pick the data layout below.
			m_nGallery		= (Gallery)nGallery;
			m_bHiLow4Series = bHiLow4Series;
		}
	
		void IGalleryDesign.GetRandomData(double[] dat, Random random)
		{
			int nLow, nHigh, nOpen, nClose;

			switch (m_nGallery) 
			{
				case Gallery.HiLow: 
					if (m_bHiLow4Series) 
					{	
						// Index in the generated row for each of low, high, open and close; -1
						// means the three-series layout has no close.
						nLow	= 0;
						nHigh	= 3;
						nOpen	= 2;
						nClose	= 1;
						break;
					} 
					else 
					{
						nLow	= 0;
						nHigh	= 2;
						nOpen	= 1;
						nClose	= -1;
						break;
					}
				case Gallery.Candle:
				case Gallery.HiLowOpen:
					nLow	= 0;
					nHigh	= 3;
					nOpen	= 2;
					nClose	= 1;
					break;
				default:
					return;
			}

			// The existing first value becomes the low. High is above it by at least the range
			// plus a random amount under 1, and open and close fall uniformly between them. For
			// example, low 10 and range 5 give a high between 15 and 16.
			double dOpen	= dat[0];
			double dHigh	= dOpen + (random.NextDouble() + m_dRange);
			dat[nLow]		= dOpen;
			dat[nHigh]		= dHigh;
			dat[nOpen]		= dOpen + random.NextDouble() * (dHigh - dOpen);

			if (nClose != -1)
				dat[nClose] = dOpen + random.NextDouble() * (dHigh - dOpen);
		}

		double IGalleryDesign.SetRange(double dMin, double dMax) 
		{
			m_dMin		= dMin;
			m_dMax		= dMax;
			// Range is a tenth of the axis span, e.g. min 0 and max 50 give 5; it is stored for
			// GetRandomData and returned.
			return m_dRange = (dMax-dMin) / 10;
		}

		int IGalleryDesign.DesiredSeries 
		{
			get { return -1; }
		}

		int IGalleryDesign.DesiredPoints 
		{
			get { return -1; }
		}	
	}

	/// <summary>
	/// 这个类用来创建Line类型
	/// </summary>
	public sealed class Line: IGalleryType 
	{
		// Variables used to pain Line Graphs 
		double	m_dOldValue;
		/// <summary>
		/// Pixel of the previous point; Paint draws from it to the current point and then
		/// overwrites it.
		/// </summary>
		int		m_nOldX;
		int		m_nOldY;

		void IGalleryType.Reset() 
		{
			// No need since we do not make use of initial sets of values in Paint
		}

		int IGalleryType.GetNumSeries(int nSeries) 
		{
			return 1;
		}

		GalleryProp IGalleryType.GetProperties(int nRow) 
		{
			if (nRow == (int)Gallery.Line)
				return (GalleryProp)5734;
			else if (nRow == (int)Gallery.StepLine) 
				return (GalleryProp)16782950;
			else
				return (GalleryProp)5734;
		}

		object IGalleryType.GetAttr(int nSer, GalleryAttribute ga, int nVal, PaintMarkBase pm) 
		{
			switch (ga) 
			{
				case GalleryAttribute.LegendItem:
					return ChartWinForms.GetLegend(Gallery.Line, nVal);
			}
			return null;
		}

		void IGalleryType.Paint(int nSer, PaintMarkBase pm, out int nSizeBySide, out int nDual) 
		{
			int iX	= pm.m_p3DMarker.x;
			int iY	= pm.m_p3DMarker.y;

			if (pm.m_bPaint) 
			{
				// Line galleries draw a segment only when the current point is in range; other
				// galleries such as StepLine always draw.
				if (pm.m_nClipped == Outside.InRange || pm.m_attributesThis.m_nGallery != Gallery.Line)
					paintLine(pm, iX, iY, m_nOldX, m_nOldY);
			}
			// Markers are drawn after the segment so the previous point's marker sits on top of
			// both lines meeting at it.
			DrawMarkers(pm, m_nOldX, m_nOldY, iX, iY, !pm.IsType(ChartType.Polar));

			m_nOldX		= iX;
			m_nOldY		= iY;
			m_dOldValue	= pm.m_dValue;

			nSizeBySide = 0;
			nDual = 1;
		}	

		internal static void DrawSegment(PaintMarkBase pm, int iX, int iY, int nOldX, 
			int nOldY, int nBackIndex) 
		{
			// The first value has no previous point, so there is no segment.
			if (pm.m_nCurVal == pm.m_nFirstVal) return;
			pm.m_px3D.SelectMarker(pm.m_gx, pm.m_nCurSer, nBackIndex);
			if (pm.IsType(ChartType.Polar)) 
			{
				int iTmp;
				// Endpoints are swapped so the left one comes first, then a four-corner plane
				// spanning the series depth is filled between them.
				if (nOldX > iX) 
				{
					iTmp = nOldX; nOldX = iX; iX = iTmp;
					iTmp = nOldY; nOldY = iY; iY = iTmp;
				}
				Point3D[] ptPoly = new Point3D[4];
				ptPoly[0].z = ptPoly[3].z = pm.m_p3DMarker.z;
				ptPoly[1].z = ptPoly[2].z = pm.m_p3DMarker.z + pm.m_zWidth;
				ptPoly[2].x = ptPoly[3].x = iX;
				ptPoly[2].y = ptPoly[3].y = iY;
				ptPoly[0].x = ptPoly[1].x = nOldX;
				ptPoly[0].y = ptPoly[1].y = nOldY;
				pm.m_px3D.Plane(pm.m_gx, ptPoly, 4, pm.m_brushFill, (pm.m_bBorders ? pm.m_penMarker : null));
				return;
			}
			// Zero-length segments are not drawn.
			if (nOldX != iX || nOldY != iY)
				pm.m_gx.DrawLine(pm.m_penBorder, nOldX, nOldY, iX, iY);
		}

		private void paintLine(PaintMarkBase pm, int iX, int iY, int nOldX, int nOldY) 
		{
			// StepLine draws a horizontal step and a vertical step. Moving right from (10,50) to
			// (30,20), it draws (10,50)-(30,50) and then (30,50)-(30,20). Moving left, it draws
			// the vertical at the old x first. Horizontal parts need the previous point to have
			// been in range.
			if (pm.m_attributesThis.m_nGallery == Gallery.StepLine) 
			{
				if (iX < nOldX) 
				{
					if (iY != nOldY)
						DrawSegment(pm, nOldX, iY, nOldX, nOldY, -pm.m_nCurVal);
					if (pm.m_nOldClipped == Outside.InRange)
						DrawSegment(pm, iX, iY, nOldX, iY, pm.m_nOldVal);
				} 
				else 
				{
					if (pm.m_nOldClipped == Outside.InRange)
						DrawSegment(pm, iX, nOldY, nOldX, nOldY, pm.m_nOldVal);
					if (iY != nOldY)
						DrawSegment(pm, iX, iY, iX, nOldY, -pm.m_nCurVal);
				}
			} 
			else 
				DrawSegment(pm, iX, iY, nOldX, nOldY, -pm.m_nCurVal);
		}

		internal static void DrawMarkers(PaintMarkBase pm, int nOldX, int nOldY, int iX, int iY, bool bPaint) 
		{
			if (pm.m_bDetecting) return;

			Point ptTemp;

			// Markers and labels lag one point behind: on each call after the first, the previous
			// point is selected, marked and labelled, if it was not hidden and was in range.
			if (pm.m_nCurVal != pm.m_nFirstVal) 
			{
				if ((pm.m_modeHighlight & (HighlightModes.PointSel | HighlightModes.PanelSel)) != 0 && 
					pm.SelectPoint(pm.m_nCurSer, pm.m_nOldVal, false)) 
				{
					pm.SelectObjects(false);
				}
				if (pm.m_nOldHidden < 2 && pm.m_nOldClipped == Outside.InRange) 
				{
					if (bPaint && pm.m_nOriginalMarkerShape != MarkerShape.None) 
					{
						pm.m_px3D.SelectMarker(pm.m_gx, pm.m_nCurSer, pm.m_nOldVal);
						pm.DrawMarker(nOldX, nOldY, pm.m_p3DMarker.z);
					}
					Point3D pPoint;
					pPoint.x = nOldX; pPoint.y = nOldY;
					pPoint.z = pm.m_p3DMarker.z;
					ptTemp = pm.m_px3D.Proyect(ref pPoint);
					pm.ShowPointLabel(ref ptTemp, true);
				}
			}

			// The last point has no later call, so its marker and label are drawn now, after its
			// original marker shape is restored.
			if (pm.m_nCurVal == pm.m_nLastVal) 
			{
				pm.m_attributesThis.m_nMarkerShape = pm.m_nOriginalMarkerShape;
				if (pm.SelectPoint(pm.m_nCurSer, pm.m_nCurVal, true)) 
				{
					pm.SelectObjects(true);
				}
				if (pm.m_nHidden < 2 && pm.m_nClipped == Outside.InRange) 
				{
					if (bPaint && pm.m_attributesThis.m_nMarkerShape != MarkerShape.None) 
					{
						pm.m_px3D.SelectMarker(pm.m_gx, pm.m_nCurSer, pm.m_nLastVal);
						pm.DrawMarker(iX, iY, pm.m_p3DMarker.z);
					}
					ptTemp = pm.m_px3D.Proyect(ref pm.m_p3DMarker);
					pm.ShowPointLabel(ref ptTemp, false);
				}
			}
		}	
	}

	/// <summary>
	/// 这个类用来创建Pareto图形类型
	/// </summary>
	public sealed class Pareto: IGalleryType 
	{
		/// <summary>
		/// m_nOldX is the x of the previous cumulative-line point; m_dPrevious is the running total
		/// of marker values before the current point.
		/// </summary>
		int	m_nOldX, m_nOldVal;
		double m_dPrevious;
	
		// Implements IGalleryType
		void IGalleryType.Reset() 
		{
			// No need since we do not make use of initial sets of values in Paint()
		}

		int IGalleryType.GetNumSeries(int nSeries) 
		{
			return 1;
		}

		GalleryProp IGalleryType.GetProperties(int nRow) 
		{
			return (GalleryProp)136466506;
		}

		object IGalleryType.GetAttr(int nSer, GalleryAttribute ga, int nVal, PaintMarkBase pm) 
		{
			switch (ga) 
			{
				default:
					return null;
			}
		}

		void IGalleryType.Paint(int nSer, PaintMarkBase pm, out int nSideBySide, out int nDual) 
		{
			int iY;
			int nSize = pm.m_xyWidth;
			int iY0 = pm.m_xyMin;

			int nOffset = pm.m_xyIndex;

			iY		= pm.m_xyValue;
			// Centres the bar in its slot.
			nOffset = nOffset + (pm.m_xyDist - pm.m_xyWidth) / 2;
			
			// The running total restarts at each series' first value.
			if (pm.m_nCurVal == pm.m_nFirstVal)
				m_dPrevious = 0;

			if (pm.m_bPaint) 
			{ 
				// No z offset for a bar
				Bar.PaintBar(pm, nOffset, iY, nSize, iY0, pm.m_p3DMarker.z, pm.m_zWidth,
					Face.Front, pm.m_dMarkerValue);

				// Except on polar charts, the cumulative line's point sits on the bar's far edge.
				if (!pm.IsType(ChartType.Polar)) 
					nOffset += nSize;
				// In m_bFirst mode we wouldn't even need to do the division
				if (!pm.m_bFirst && !pm.m_bDetecting && pm.m_dTotalSeries > 0) 
				{
					int iPrev, iCurr;
					// Cumulative share is mapped between the bar base and m_xyMax. Example: total
					// 100, previous 40, value 20, base 300, max 100 gives iPrev 220 and iCurr 180.
					iPrev = iY0 - (int)(m_dPrevious * (iY0 - pm.m_xyMax) / pm.m_dTotalSeries);
					iCurr = iY0 - (int)((m_dPrevious + pm.m_dMarkerValue) * (iY0 - pm.m_xyMax) / pm.m_dTotalSeries);

					Line.DrawSegment(pm, nOffset, iCurr, m_nOldX, iPrev, -pm.m_nCurVal);
					Line.DrawMarkers(pm, m_nOldX, iPrev, nOffset, iCurr, !pm.IsType(ChartType.Polar));
				}
			}

			// The running total and the last x are updated even when not painting, so later points
			// stay correct.
			m_dPrevious += pm.m_dMarkerValue;
			m_nOldX		= nOffset;
			m_nOldVal	= pm.m_nCurVal;

			// Moves the label position to the middle of the point's slot.
			pm.m_xyIndex += (pm.m_scaleInfo.m_iXsig * pm.m_xyDist) / 2;
			pm.GetPointPos();
			nSideBySide = 0;
			nDual  = 1;
		}
	}
}
