/*
 * Paints curve and curve-area charts in two walks over a series' points. In the first walk, Paint
 * stores each point's pixels in m_points from slot m_nXAdvance on. It also records runs of visible
 * points in m_filled, four ints per run. At the last value it rewinds the current value so the
 * caller walks the points again. GetPoints then pads the array with neighbours and computes the
 * spline, unless the device draws curves itself. In the second walk, Paint draws each stored run
 * as its start value is passed, and draws the markers. ResetState clears everything at the end.
 * DrawBlank and GetY render one span of the spline pixel by pixel (2D) or in 6-pixel steps (3D).
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Design;

namespace SysaVo.ChartFX.GalleryObj
{
    /// <summary>
    /// <p>Use the <b>Curve</b> class to set the behaviour of
    /// Gallery.Curve and Gallery.Area chart types.</p> 
    /// <p>Properties of this class can be modified using 
    /// <see cref="ChartFX.GalleryAttributes.Curve">ChartArea.GalleryAttributes.Curve</see>
    /// or 
    /// <see cref="ChartFX.GalleryAttributes.Area">ChartArea.GalleryAttributes.Area</see>.
    /// </p>
    /// </summary>
    /// <see cref="ChartFX.GalleryAttributes.Curve"/>
    /// <see cref="ChartFX.GalleryAttributes.Area"/>
    [DesignerSerializer("SysaVo.ChartFX.Designer.GalleryObjSerializer,ChartFX.Designer, Version=6.2.1342.0", typeof(CodeDomSerializer))]
    public sealed partial class Curve : IGalleryType, IPersistable
	{
		private const float SmoothTension = 0.5f;
	
		private double m_dLastValue;
	
		private int m_xyLastDrawn;		// last x position painted
		private int m_zLastDrawn;		// last y position painted
	
		/// <summary>
		/// Position in m_blanks of the next run to draw during the second walk; it moves in steps
		/// of 4.
		/// </summary>
		private int m_nNextVal;
		private int m_xyObjects;
		private bool m_bPaintBlanks;
		
		/// <summary>
		/// Point pixels with m_nXAdvance padding slots at each end. m_xp, m_yp and m_ypp run
		/// parallel, and m_ypp holds the second derivatives that GetY reads.
		/// </summary>
		private Point[] m_points;
		private double[] m_xp;
		private double[] m_yp;
		private double[] m_ypp;
		private ArrayList m_filled;
		/// <summary>
		/// m_filled collects runs as groups of four: paint flag (1 or 0), value index where the run
		/// starts, first slot, end slot. m_blanks is its array copy for the second walk.
		/// </summary>
		private int[] m_blanks;
		private int m_nFirstValue;
		private int m_xyFirstPt;
		private int m_xyLastPt;
		private bool m_bSinglePoints;

		private bool m_bNative;

		private int m_nXAdvance;

		private bool m_bSmooth;
		
        /// <summary>
        /// Creates a new instance of the Curve class.
		/// </summary>
        public Curve()
        {
			// Two padding slots at each end of the point array.
			m_nXAdvance = 2;
			m_bNative = true;
		}
		

#region IPersistable Interface
		void IPersistable.Serialize(bool bSet, IPersistBase ar)
		{
			ar.Serialize("Native", ref m_bNative, true);
		}
		#endregion

        /// <summary>
        /// Gets or sets whether curves may be drawn with the native curve support
        /// of the graphics device. When <b>false</b>, curves are always computed
        /// and drawn point by point.
        /// </summary>
		/// <alsoSee cref="ChartFX.GalleryAttributes.Area"/>
		/// <alsoSee cref="ChartFX.GalleryAttributes.Curve"/>
		[DefaultValue(true),
        NotifyParentProperty(true),
		EldevexDescription("Curve.Native")]
		public bool Native
		{
			get { return m_bNative;}
			set { m_bNative	= value; }
		}

		#region IGalleryType Interface
		
		void IGalleryType.Reset()
		{
			ResetState();
		}
		
		/// <summary>
		/// Readies a new first walk. m_filled must already exist, so DrawStart has to run first;
		/// Paint calls them in that order on the first point.
		/// </summary>
		internal void ResetState()
		{
			m_xyObjects = m_nXAdvance;
			m_bPaintBlanks = false;
			m_xyFirstPt = m_nXAdvance;
			m_filled.Clear();
			m_blanks = null;
			m_nNextVal = 0;
		}
		
		int IGalleryType.GetNumSeries(int nBars)
		{
			return 1;
		}

		GalleryProp IGalleryType.GetProperties(int nBars)
		{
			if (nBars == (int)Gallery.Curve)
				return GalleryProp.NonStandC | GalleryProp.HasZero | GalleryProp.NumPrim |
					GalleryProp.IsOrdinal | GalleryProp.ExtInstance | GalleryProp.IsRadar |
					GalleryProp.ExtOne;
			else
				return GalleryProp.NonStandC | GalleryProp.HasZero | GalleryProp.NumPrim |
					GalleryProp.IsOrdinal | GalleryProp.HasBorders | GalleryProp.IsRadar;
		}
	
		object IGalleryType.GetAttr(int s, GalleryAttribute attr, int index,
			PaintMarkBase paintBase)
		{
			switch(attr)
			{
			case GalleryAttribute.AttrList:
				return ChartWinForms.GetAttrList(Gallery.Line, index);
			}
			return null;
		}

		void IGalleryType.Paint(int nBars, PaintMarkBase paintBase, out int nColor, out int nObject)
		{
			nColor = 0;
			nObject = 1;
					
			// The first point of a series sizes the arrays and restarts the run bookkeeping.
			if (paintBase.m_bFirst)
			{
				DrawStart(paintBase);
				ResetState();
				m_nFirstValue = paintBase.m_nFirstVal;
			}
			
			int xPos = paintBase.m_p3DMarker.x;
			int yPos = paintBase.m_p3DMarker.y;
			// First walk: collect points and runs; nothing is drawn. Values equal to
			// double.MaxValue are skipped entirely.
			if (!m_bPaintBlanks)
			{
				if (paintBase.m_dValue == double.MaxValue)
					return;
				
				bool bCheckObjects = true;
				// When m_nHidden is 1, a new run starts here and nothing is recorded. For any
				// other nonzero value, AddBlank closes the current run and the point is not
				// stored.
				if (paintBase.m_nHidden != 0)
				{
					bool bHidden = false;
					if (paintBase.m_nHidden ==  1)
					{
						bHidden = true;
					}
					else
					{
						bHidden = AddBlank(paintBase, true);
						bCheckObjects = false;
					}
					if (bHidden)
					{
						m_nFirstValue = paintBase.m_nCurVal;
						m_xyFirstPt = m_xyObjects;
					}
				}
				// if near the border paint a blank
				if ((paintBase.m_flags & (PaintMarkFlags.DrawingMotion | PaintMarkFlags.DrawingSerialValues)) != 0 &&
					m_xyObjects != m_nXAdvance)
				{
					// In motion or serial drawing, the current run is closed and the next one
					// starts one point back, so the two runs share a point.
					if (bCheckObjects && AddBlank(paintBase, false))
					{
						m_nFirstValue = paintBase.m_nCurVal - paintBase.m_xyIncre;
						m_xyFirstPt = m_xyObjects - 1;
					}
				}
				
				// save values for curve and dots
				if (bCheckObjects)
				{
					m_points[m_xyObjects].X = xPos;
					m_points[m_xyObjects].Y = paintBase.m_xyValue;
					m_xyLastPt = m_xyObjects;
					m_xyObjects++;
				}
	
				// got last point, do the display
				paintBase.m_nValues++;
				// After the last value, the final run is closed and the walk is rewound to one
				// increment before the first value, so the caller repeats it. Padding and spline
				// are then computed.
				if (paintBase.m_nCurVal == paintBase.m_nLastVal)
				{
					AddBlank(paintBase, true);
					m_bPaintBlanks = true;
					m_xyObjects = m_nXAdvance;
					paintBase.m_nCurVal = paintBase.m_nFirstVal - paintBase.m_xyIncre;
					paintBase.m_bHitMarker = false;
					m_nFirstValue = paintBase.m_nFirstVal;
					GetPoints(paintBase);
				}
				m_nNextVal = 0;
				return;
			}
			else
			{
				// Second walk: a run is drawn once the walk has moved one increment past the run's
				// start value.
				if (m_nNextVal < m_blanks.Length && m_blanks[m_nNextVal + 1] == (paintBase.m_nCurVal - paintBase.m_xyIncre))
				{
					DrawPt(paintBase, m_nNextVal, m_nNextVal + 4);
					m_nNextVal+=4;
				}
			
				Line.DrawMarkers(paintBase,
					m_xyLastDrawn, m_zLastDrawn,
					paintBase.m_p3DMarker.x, paintBase.m_p3DMarker.y,
					!paintBase.IsType(ChartType.Chart3D) && 
					paintBase.m_attributesThis.m_nGallery == Gallery.Curve);
				if (paintBase.m_dValue != double.MaxValue)
					m_xyObjects++;
				
				// got last point, reset
				if (paintBase.m_nCurVal == paintBase.m_nLastVal)
					ResetState();
			}
			
			m_xyLastDrawn = xPos;
			m_zLastDrawn = yPos;
			m_dLastValue = paintBase.m_dValue;
		}
	
		#endregion IGalleryType Interface
		
		/// <summary>
		/// Sizes the arrays to the number of marks plus 2·m_nXAdvance, keeping them when the size
		/// is unchanged. It also reads from the device whether curves can be drawn natively; 3D
		/// charts never use that.
		/// </summary>
		private void DrawStart(PaintMarkBase paintBase)
		{
			int numPoints = paintBase.m_scaleInfo.m_nNumMark;
			
			if (paintBase.IsType(ChartType.Chart3D))
				m_bSinglePoints = false;
			else
			{
				GraphicsExCaps capabilities = paintBase.m_gx.Caps;
				m_bSinglePoints = ((capabilities & GraphicsExCaps.NativeCurve) != 0);
				m_bSmooth = ((capabilities & GraphicsExCaps.Tension) != 0);
			}

			if (!m_bNative)
				m_bSinglePoints = false;

			if (m_filled == null)
				m_filled = new ArrayList();
				
			numPoints += m_nXAdvance*2;
			if ((m_points != null) && (m_points.Length == numPoints))
				return;
				
			m_points = new Point[numPoints];
			m_xp = new double[numPoints];
			m_yp = new double[numPoints];
			m_ypp = new double[numPoints];
		}
		
		/// <summary>
		/// Walks from value lVal in direction xyInc, stepping by m_xyIncre, and fills up to
		/// m_nXAdvance slots next to index. Values equal to 1e108 are skipped, and the walk stops
		/// at either end of the data. It returns how many slots were filled.
		/// </summary>
		private int GetPoints(PaintMarkBase pb, int index, int lVal, int xyInc)
		{
			// get x,y values for first, second, last and penultimate points
			int nValues = 0;
			int nIndex;
			while (nValues < m_nXAdvance)
			{
				lVal += xyInc*pb.m_xyIncre;
				if (lVal < 0 || lVal >= pb.m_nPoint)
					break;
					
				nIndex = pb.m_data.GetDataIndex(pb.m_nCurSer, lVal);
				double value = pb.m_data.Values[nIndex];
				if (value != 1e108)
				{
					nValues++;
					index += xyInc;
					m_points[index].Y = pb.m_axis.ValueToPixel(value);
					m_points[index].X = pb.GetMarkerPos(nIndex, pb.m_nCurSer, lVal, out value);
				}
			}
			return nValues;
		}

		/// <summary>
		/// Example with m_nXAdvance 2 and the first value at 0: nothing lies before it, so nBefore
		/// is 0 and slots 1 and 0 are copies of slot 2. The same copying fills the slots after the
		/// last point found.
		/// </summary>
		private void GetPoints(PaintMarkBase pb)
		{
			// fill the points before the first and after the last value
			int nFirst = m_nXAdvance;
			int nBefore = GetPoints(pb, m_nXAdvance, pb.m_nFirstVal, -1);
			int i = nFirst - nBefore;
			Point pt = m_points[i];
			for (i--; i >= 0; i--)
				m_points[i] = pt;

			int nAfter = GetPoints(pb, m_xyLastPt, pb.m_nLastVal, 1);
			i = m_xyLastPt + nAfter;
			if (i < m_points.Length)
			{
				pt = m_points[i];
				for (i++; i < m_points.Length; i++)
					m_points[i] = pt;
			}

			// The spline is computed only when the device does not draw curves natively, over the
			// slots holding real or neighbour points.
			if (!m_bSinglePoints)
				ComputeSpline(pb, nFirst - nBefore, m_xyLastPt + nAfter);

			m_blanks = (int[])m_filled.ToArray(typeof(int));
		}
		
		/// <summary>
		/// Runs spanning at most one slot are not recorded, and false is returned. Otherwise the
		/// run is added to m_filled, and true signals that a new run should start.
		/// </summary>
		private bool AddBlank(PaintMarkBase pb, bool bPaintPt)
		{
			if (Math.Abs(m_xyObjects - m_xyFirstPt) <= 1)
				return false;

			if (m_xyFirstPt != m_xyObjects)
			{
				int nStart = bPaintPt ? 1 : 0; 
                
				m_filled.Add(nStart);
				m_filled.Add(m_nFirstValue);
				m_filled.Add(m_xyFirstPt);
				m_filled.Add(m_xyObjects);
			}
			return true;
		}
	
		/// <summary>
		/// Draws the runs in m_blanks from group nBlank up to nBlankEnd, clamped to the array
		/// length, by calling the point-range Paint overload. A run of length |end−start|−1 below 1
		/// is skipped, and drawing stops when Paint returns false.
		/// </summary>
		private void DrawPt(PaintMarkBase pb, int nBlank, int nBlankEnd)
		{
			if (pb.m_regionClip != null)
				pb.m_gx.Clip = pb.m_regionClip;

			nBlankEnd = Math.Min(m_blanks.Length, nBlankEnd);
			for (int i = nBlank; i < nBlankEnd;)
			{
				int nBlankPaint = m_blanks[i++];
				int nBlankValue = m_blanks[i++];
				int xPos = m_blanks[i++];
				int xEnd = m_blanks[i++];
				int xLen = Math.Abs(xEnd - xPos) - 1;

				if (xLen >= 1)
				{
					if (!(Paint(pb, xPos, xLen, nBlankValue)))
						break;
				}
			}

			if (pb.m_regionClip != null)
				pb.m_gx.Clip = pb.m_regionFull;
		}
	
		/// <summary>
		/// Horizontal pixel distance between slot index and the next slot.
		/// </summary>
		private double IntermediateWeighting(int index)
		{
			return m_points[index+1].X - m_points[index].X;
		}
		
		/// <summary>
		/// Draws the spline between slots nIndex and nIndex+1. Spans whose two ends lie on the same
		/// side outside the x range are skipped; multiplying by m_iXsig makes that test hold for
		/// both axis directions.
		/// </summary>
		private void DrawBlank(PaintMarkBase pb, int nIndex,
			int xPos1, int yPos1, int xPos2, int yPos2)
		{
			int xPos;
			int yPos = 0;
			
			// if blank is out of chart, return
			if ((xPos1*pb.m_scaleInfo.m_iXsig < pb.m_xyXMin*pb.m_scaleInfo.m_iXsig && xPos2*pb.m_scaleInfo.m_iXsig < pb.m_xyXMin*pb.m_scaleInfo.m_iXsig) ||
				(xPos1*pb.m_scaleInfo.m_iXsig > pb.m_xyXMax*pb.m_scaleInfo.m_iXsig && xPos2*pb.m_scaleInfo.m_iXsig > pb.m_xyXMax*pb.m_scaleInfo.m_iXsig))
				return;
	
			int zPos1, zPos2;
			zPos2 = zPos1 = pb.m_p3DMarker.z;
			Point3D zTest;
			// The visibility test decides which z end is the front, so the depth is added to the
			// far side.
			if (!pb.m_px3D.IsVisible(0, 0, -100, out zTest))
				zPos1 += pb.m_zWidth;
			else
				zPos2 += pb.m_zWidth;
	
			if (pb.IsType(ChartType.Chart3D))
			{
				Point3D point1, point2;
				Face dir, clip;
				int nFirstPt = pb.m_bDetecting ? xPos1 : xPos2;
				if (xPos1 > xPos2)
				{
					DrawingUtils.SwapInts(ref xPos1, ref xPos2);
					DrawingUtils.SwapInts(ref yPos1, ref yPos2);
					clip = pb.m_bDetecting ? Face.Up : Face.Down;
				}
				else
					clip = pb.m_bDetecting ? Face.Down : Face.Up;
				
				// A curve area fills boxes down to the zero pixel. A plain curve draws thin sloped
				// boxes and uses no clip face.
				if (pb.m_attributesThis.m_nGallery == Gallery.CurveArea)
					dir = Face.F3 | Face.F34; 
				else
				{
					dir = Face.F34;
					clip = Face.None;
				}
				
				point1.z = zPos1;
				point2.z = zPos2;
				yPos = yPos1;
				bool bLinesOut = false;
				
				int xIndex = xPos1;
				// 3D spans advance 6 pixels at a time, with the last step cut at xPos2.
				while (xIndex < xPos2)
				{
					point1.x = xIndex;
					point1.y = yPos;
					xIndex += 6;
					xIndex = Math.Min(xIndex, xPos2);
					point2.x = xIndex;										// end x
					yPos = GetY(xIndex, nIndex, pb);			// end y
					
					if (pb.m_attributesThis.m_nGallery == Gallery.CurveArea)
					{
						// Values are clamped into the plot band. m_xyMax is the smaller pixel
						// value and m_xyMin the larger.
						yPos = Math.Min(yPos, pb.m_xyMin);
						yPos = Math.Max(yPos, pb.m_xyMax);
						point1.y = Math.Min(point1.y, pb.m_xyMin);
						point1.y = Math.Max(point1.y, pb.m_xyMax);
						point2.y = pb.m_xyZero;
						
						Face dir2 = dir;
						if (point1.x == nFirstPt || point2.x == nFirstPt)
							dir2 |= clip;

						pb.m_px3D.Cube(pb.m_gx, point1, point2,
							pb.m_brushFill, pb.m_penBorder,
							(pb.m_nClipped != Outside.None) ? pb.m_brushClipped : null,
							dir2, Flag3D.None, 0, yPos - point1.y);
					}
					else
					{
						point2.y = yPos;
					
						// Parts of a curve outside the band are cut where they meet the top
						// (m_xyMin) or the bottom (m_xyMax) by linear interpolation. A step with
						// no crossing is skipped.
						if (bLinesOut || yPos > pb.m_xyMin || yPos < pb.m_xyMax)
						{
							if (yPos == point1.y)
								continue;
							pb.m_nClipped = Outside.Inside;
							int xTest = (int)(((double)((pb.m_xyMin - point1.y) * (xIndex - point1.x)) /
								(double)(yPos - point1.y)) + point1.x);
							int yTest;
							if (xTest >= point1.x && xTest <= xIndex)
								yTest = pb.m_xyMin; // top
							else
							{
								xTest = (int)(((double)((pb.m_xyMax - point1.y) * (xIndex - point1.x)) /
									(double)(yPos - point1.y)) + point1.x);
								if (xTest >= point1.x && xTest <= xIndex)
									yTest = pb.m_xyMax; // bottom
								else
								{
									bLinesOut = true;
									continue;
								}
							}
							if (bLinesOut)
							{
								point1.x = xTest;
								point1.y = yTest;
							}
							else
							{
								point2.x = xTest;
								point2.y = yTest;
							}
							bLinesOut = (yPos > pb.m_xyMin || yPos < pb.m_xyMax);
						}
						else
							bLinesOut = false;

						// draw a segment of the blank
						pb.m_px3D.Cube(pb.m_gx, point1, point2, pb.m_brushFill,
							pb.m_penBorder, null, dir, Flag3D.None, point1.y - point2.y, point2.y - point1.y); 
					}
				}
							
				// The first span of a curve area, or a single-series chart, also gets its left
				// wall edge drawn, and then returns.
				if (pb.m_attributesThis.m_nGallery == Gallery.CurveArea &&
					(pb.IsType(ChartType.OneSerie) || pb.m_nCurVal == pb.m_nFirstVal + 1))
				{
					pb.m_px3D.MoveTo3D(pb.m_gx, xPos1, pb.m_xyZero, zPos1);
					pb.m_px3D.LineTo3D(pb.m_gx, pb.m_penBorder, xPos1, yPos1, zPos1);
					pb.m_px3D.LineTo3D(pb.m_gx, pb.m_penBorder, xPos1, yPos1, zPos2);
					return;
				}
			}
	
			// not 3D, paint in 2D
			else
			{
				if (xPos1 > xPos2)
					DrawingUtils.SwapInts(ref xPos1, ref xPos2);
					
				// check we don't draw beyond x-axis range
				xPos1 = Math.Max(pb.m_xyXMin, xPos1);
				// The 2D path walks every pixel column of the span, with smoothing off while
				// drawing; the smoothing mode is restored afterwards.
				xPos2 = Math.Min(pb.m_xyXMax, xPos2);
				
				// paint blanks
				bool first, bb;
				first = bb = true;
				int xtmp, ytmp;
				xtmp = ytmp = 0;
                
				SmoothFlags mode = pb.m_gx.Smooth;
				pb.m_gx.Smooth = SmoothFlags.None;
				for (xPos = xPos1; xPos <= xPos2; xPos++)
				{
					if (xPos == xPos1)
						yPos = yPos1;
					else if (xPos == xPos2)
						yPos = yPos2;
					else
						yPos = GetY(xPos, nIndex, pb);
                    
					// Out-of-band y is clamped and marks the point as clipped. A line is drawn
					// unless both this pixel and the previous one were clamped.
					if (yPos > pb.m_xyMin || yPos < pb.m_xyMax)
					{
						yPos = Math.Min(yPos, pb.m_xyMin);
						yPos = Math.Max(yPos, pb.m_xyMax);
						bb = true;
						pb.m_nClipped = Outside.Inside;
					}
					else
						bb = false;
                    
					if (xPos == xPos1)
					{
						xtmp = xPos;
						ytmp = yPos;
					}
					if (!first || !bb)
					{
						pb.m_gx.DrawLine(pb.m_penBorder, xtmp, ytmp, xPos, yPos);
						xtmp = xPos;
						ytmp = yPos;
					}
					// A curve area fills a 1-pixel column from the curve down to the zero pixel.
					if (pb.m_attributesThis.m_nGallery == Gallery.CurveArea)
						pb.m_gx.FillRectangle(pb.m_brushFill, xPos, yPos, 1/*width*/, pb.m_xyZero - yPos);
					first = bb;
				}
				pb.m_gx.Smooth = mode;
				
				// Outline of the area: the baseline always, the left wall on the first span, and
				// the right wall at the last value or for a single series. The loop leaves xPos
				// one past xPos2, hence xPos − 1.
				if (pb.m_attributesThis.m_nGallery == Gallery.CurveArea)
				{
					pb.m_gx.DrawLine(pb.m_penBorder, xPos1, pb.m_xyZero, xPos2, pb.m_xyZero);
					if (pb.m_nCurVal == pb.m_nFirstVal + 1)
						pb.m_gx.DrawLine(pb.m_penBorder, xPos1, pb.m_xyZero, xPos1, yPos1);
					if (pb.m_nCurVal == pb.m_nLastVal || pb.IsType(ChartType.OneSerie))
						pb.m_gx.DrawLine(pb.m_penBorder, xPos - 1, pb.m_xyZero, xPos - 1, yPos);
				}
			};
		}

		/// <summary>
		/// p³ − p, the cubic term of the spline correction.
		/// </summary>
		private static double Cub(double p)
		{
			return p*p*p - p;
		}
	
		// compute the approximate value of the spline at x
		private int GetY(int x, int xy, PaintMarkBase pb)
		{
			// Spline value at pixel x between slots xy and xy+1: straight-line interpolation plus
			// h²/6·(Cub(t)·y''ᵢ₊₁ + Cub(1−t)·y''ᵢ), where h is the slot gap and t the fraction of
			// the way across. A zero gap is treated as 1 only for t.
			double xWeight, yWeight;
			double iWeight = IntermediateWeighting(xy);
            
			if (iWeight == 0)
				iWeight = 1;

			xWeight = (double)(x - m_points[xy].X)/iWeight;

			yWeight = xWeight*m_points[xy+1].Y + (1 - xWeight)*m_points[xy].Y;

			// Example: slots at x 0 and 10, y 100 and 120, m_ypp 0 and 0.6, x 5. Then t = 0.5, the
			// line gives 110, and the correction is 100·(−0.375·0.6)/6 = −3.75, so the result is
			// 106.
			double iTemp = IntermediateWeighting(xy)*IntermediateWeighting(xy)*
				((Curve.Cub(xWeight))*m_ypp[xy+1] +
					(Curve.Cub(1 - xWeight))*m_ypp[xy])/6;

			int output = (int)(yWeight + iTemp);
			return output;
		}
    }
}
