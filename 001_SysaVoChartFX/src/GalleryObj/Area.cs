/*
 * Draws an area chart one segment at a time. The caller invokes Paint once per point. Paint keeps
 * each series' previous value pixel, x pixel and base pixel in per-series arrays. From the second
 * point of a series on, it hands the previous and current ends to PaintArea. PaintArea draws the
 * band between them as one sloped 3D box, or as two boxes split where the segment crosses the zero
 * line, and then draws the markers. Each Paint call finally advances the value pixel and reports
 * whether the caller should advance the color or the object.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.GalleryObj
{
	/// <summary>
	/// Area gallery
    /// one series per plot
	/// </summary>
	public sealed class Area :IGalleryType
	{
		/// <summary>
		/// m_points holds the previous point of each series (its x and value pixel), m_lastBase
		/// its base pixel. The others are never read by this class.
		/// </summary>
		private int m_xyFirst;
		private int m_yFirst;
		private int m_xyLast;
		private int m_yLast;
		private IntPoint[] m_points;
		private double m_dLastValue;
		private int[] m_lastBase;

		#region IGalleryType Interface

		void IGalleryType.Reset()
		{
		}
		
		int IGalleryType.GetNumSeries(int nBars)
		{
			return 1;
		}

		GalleryProp IGalleryType.GetProperties(int nBars)
		{
			return  GalleryProp.HasZero | GalleryProp.StackUp |
                    GalleryProp.IsOrdinal | GalleryProp.NumPrim |
                    GalleryProp.HasBorders | GalleryProp.ExtTrans | 
					GalleryProp.IsRadar;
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
	
		/// <summary>
		/// Draws one band between two points. lCur and lOld are the base pixels handed in from
		/// Paint. The ends are first ordered left to right, with their value and base pixels
		/// swapped along, so x1 below always lies between xOld and xCur.
		/// </summary>
		private void PaintArea(PaintMarkBase paintBase, int xOld, int yOld, 
			int xCur, int yCur, int lCur, int lOld, Face fDir)
		{
			if (xOld > xCur)
			{
				DrawingUtils.SwapInts(ref xOld, ref xCur);
				DrawingUtils.SwapInts(ref yOld, ref yCur);
				DrawingUtils.SwapInts(ref lOld, ref lCur);
			}

			Point3D point1, point2;
			point1.z = paintBase.m_p3DMarker.z; point2.z = paintBase.m_p3DMarker.z + paintBase.m_zWidth;

            Brush pbClipped = (paintBase.m_nClipped != Outside.None) ? paintBase.m_brushClipped : null;

			// Pixel row of the zero value; it is used to split a band whose value crosses zero.
			int yZero = paintBase.m_axis.ValueToPixel(paintBase.m_fZero);
            
			// The split applies only when the axis paints its zero line, zero lies inside the axis
			// range, and the band has nonzero width (xCur != xOld also keeps the slope division
			// below from dividing by zero).
			if ((paintBase.m_axis.Style & AxisStyle.PaintZero) != 0 && 
				paintBase.m_dMin <= 0 && paintBase.m_dMax >= 0 && xCur != xOld && 
				!paintBase.m_data.IniValues.HasData)
			{
				if ((yOld > yZero && yCur < yZero) || (yOld < yZero && yCur > yZero))
				{
					double slope, intercept;
					// The crossing point comes from the base line when the base itself crosses
					// zero, and from the value line otherwise. Example for the value line: xOld 0,
					// yOld 10, xCur 10, yCur 30, yZero 20 gives slope 2, intercept 10, x1
					// (20-10)/2 = 5, so one box spans x 0..5 and the other 5..10.
					if ((lCur > yZero && lOld < yZero) || (lCur < yZero && lOld > yZero))
					{
						slope = (double)(lOld - lCur) / (xCur - xOld);
						intercept = lCur - slope * xOld;
					}
					else
					{
						slope = (double)(yCur - yOld) / (xCur - xOld);
						intercept = yOld - slope * xOld;
					}

					int x1 = (int)((yZero - intercept) / slope);

					point1.x = xOld;
					point1.y = yOld;
					point2.x = x1;
					point2.y = yZero;
					if (yOld < yZero)
						paintBase.m_px3D.Cube(paintBase.m_gx, point1, point2, paintBase.m_brushFill,
							paintBase.m_penBorder, pbClipped, fDir, Flag3D.None, lCur - yZero, yZero - yOld);
					else
						paintBase.m_px3D.Cube(paintBase.m_gx, point1, point2, paintBase.m_brushFill,
							paintBase.m_penBorder, pbClipped, fDir, Flag3D.None, lCur > yZero ? lCur - yZero : 0, yZero - yOld);
					
					point1.x = x1;
					point1.y = yZero;
					point2.x = xCur;
					point2.y = yCur;
					if (yCur > yZero)
						paintBase.m_px3D.Cube(paintBase.m_gx, point1, point2, paintBase.m_brushFill,
							paintBase.m_penBorder, pbClipped, fDir, Flag3D.None, yZero - yCur, lOld > yZero ? lOld - yZero : 0);
					else
						paintBase.m_px3D.Cube(paintBase.m_gx, point1, point2, paintBase.m_brushFill,
							paintBase.m_penBorder, pbClipped, fDir, Flag3D.None, yZero - yCur, lOld - yZero);
				}
				else
				{
					// No zero crossing: a single box whose front and back are left open
					// (Flag3D.NoFrontBack).
					point1.x = xOld; point1.y = yOld;
					point2.x = xCur; point2.y = lOld;
					paintBase.m_px3D.Cube(paintBase.m_gx, point1, point2, paintBase.m_brushFill,
						paintBase.m_penBorder, pbClipped, fDir, Flag3D.NoFrontBack, lCur - lOld, yCur - yOld);
				}
			}
			else
			{
				point1.x = xOld; point1.y = yOld;
				point2.x = xCur; point2.y = lOld;
				paintBase.m_px3D.Cube(paintBase.m_gx, point1, point2, paintBase.m_brushFill,
					paintBase.m_penBorder, pbClipped, fDir, Flag3D.NoFrontBack, lCur - lOld, yCur - yOld);
			}

			Line.DrawMarkers(paintBase, 
				xOld, yOld, 
				xCur, yCur, false);
		}
	
		void IGalleryType.Paint(int nBars, PaintMarkBase paintBase, out int nColor, out int nObject)
		{
            if (paintBase.m_bPaint)
			{
				// From the second series on, with automatic brush or pen, the provider's current
				// brush and pen are popped and fetched again, so each series is drawn with its own
				// colors.
				if ((paintBase.m_nCurSer != paintBase.m_nFirstSer) &&(paintBase.m_bAutoBrush || paintBase.m_bAutoPen))
				{
					paintBase.m_provider.PopBrush(false);
					paintBase.m_provider.PopPen(false);
					if (paintBase.m_bAutoBrush)
					{
						paintBase.m_brushFill = paintBase.m_provider.GetBrush();
						paintBase.m_brushFill2 = paintBase.m_provider.GetDepthBrush();
					}
					if (paintBase.m_bAutoPen)
					{
						paintBase.m_penBorder = paintBase.m_provider.GetPen();
						paintBase.m_penBorder2 = paintBase.m_provider.GetDepthPen();
                    }
				}
				
				Face fDir;
				// For a stacked chart, the bottom of the stack gets the cap face, and higher
				// pieces get the back or front face by the sign of value times factor. An
				// unstacked chart draws all faces.
				if (paintBase.m_attributesThis.m_nStacked != 0)
				{
					fDir = Face.F34 | Face.Right;	// the next segment covers the right face; the last one is the end wall
					if (!paintBase.m_bDetecting || paintBase.m_nCurSer == paintBase.m_nLastSer)
					{
						// In multi-stacked charts the bottom piece is the one whose marker value
						// equals its own value; otherwise it is the first series.
						if (paintBase.m_scaleInfo.m_bMultiStacked ?
							paintBase.m_dMarkerValue == paintBase.m_dValue : paintBase.m_nCurSer == paintBase.m_nFirstSer)
						{
							fDir |= Face.Cap;
						}
						else
						{
						fDir |= (paintBase.m_dValue * paintBase.m_dFactor > 0) ?
							Face.Back : Face.Front;
						}
					}
				}
				else
					fDir = Face.All3D;

				if (!paintBase.m_bDetecting)
					fDir |= (Face)paintBase.m_attributesThis.m_nBorderEffect;

				// a segment from the series' previous point (its x, value and base pixels) to
				// this one: PaintArea takes the value and base of each end as Cube's sloped box
				// reads them (left edge yOld..lCur, right edge yCur..lOld)
				// (the series may be walked point by point, so each keeps its own)
				if (paintBase.m_nCurVal != paintBase.m_nFirstVal && m_points != null && paintBase.m_nCurSer < m_points.Length)
				{
					IntPoint last = m_points[paintBase.m_nCurSer];
					PaintArea(paintBase, 
						last.X, last.Y,
						paintBase.m_xyIndex, paintBase.m_xyValue,
						m_lastBase[paintBase.m_nCurSer], paintBase.m_xyZero, fDir);
				}
			}
			// The arrays are (re)created when missing or too short for the current series, with
			// m_nCurSer + 1 + m_nLastSer slots. Example: series 0 with last series 3 gives 4
			// slots.
			if (m_points == null || paintBase.m_nCurSer >= m_points.Length)
			{
				m_points = new IntPoint[paintBase.m_nCurSer + 1 + paintBase.m_nLastSer];
				m_lastBase = new int[m_points.Length];
			}
			// The current point is saved even when m_bPaint is false, so the next call still has a
			// start for its segment.
			m_points[paintBase.m_nCurSer] = new IntPoint(paintBase.m_xyIndex, paintBase.m_xyValue);
			m_lastBase[paintBase.m_nCurSer] = paintBase.m_xyZero;
			// Moves the value pixel by the increment and recomputes the point position for the
			// caller.
			paintBase.m_xyValue += paintBase.m_xyIncre;
			paintBase.GetPointPos();
			
			// Stacked or multi-stacked charts advance the color, in 3D too: the stacking sums
			// restart at each point (MarkerPaint.BeginLoop); all other cases advance the object.
			if((paintBase.m_attributesThis.m_nStacked != 0 || paintBase.m_scaleInfo.m_bMultiStacked))
			{
				nColor = 1;
				nObject = 0;
			}
			else
			{
				nColor = 0;
				nObject = 1;
			}
		}
	
		#endregion IGalleryType Interface
	}
}
