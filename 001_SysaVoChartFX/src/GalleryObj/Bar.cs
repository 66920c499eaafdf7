/*
 * Paints bar, cylinder and pyramid charts. GetProperties tells the three apart by the gallery
 * number passed in and returns no properties for any other. Paint places the bar inside its slot,
 * splits the width among side-by-side series and chooses the 3D faces for stacked bars. It then
 * calls PaintBar and leaves m_xyIndex at the bar's center. PaintBar turns the bar into a 3D box or
 * cylinder, swapping axes for horizontal charts.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Design;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.GalleryObj
{
	/// <summary>
	/// Bar gallery
	/// </summary>
	public sealed class Bar :IGalleryType
	{
	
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
			if (nBars == (int)Gallery.Bar)
				return GalleryProp.Basic | GalleryProp.ExtPal | GalleryProp.HasZero |
                    GalleryProp.StackUp | GalleryProp.ExtDisplayH |
					GalleryProp.ExtTrans;
			if (nBars == (int)Gallery.Cylinder)
				return GalleryProp.Basic | GalleryProp.ExtPal | GalleryProp.HasZero |
                    GalleryProp.ExtDisplayH;
			if (nBars == (int)Gallery.Pyramid)
				return GalleryProp.Basic | GalleryProp.ExtPal | GalleryProp.HasZero |
					GalleryProp.StackUp | GalleryProp.ExtDisplayH | GalleryProp.ExtTrans |
                    GalleryProp.PointFormat;
            return GalleryProp.None;
		}
	
		object IGalleryType.GetAttr(int s, GalleryAttribute attr, int index,
			PaintMarkBase paintBase)
		{
			switch(attr)
			{
			case GalleryAttribute.AttrList:
				return ChartWinForms.GetAttrList(Gallery.Bar, index);
			}
			return null;
		}

		void IGalleryType.Paint(int nBars, PaintMarkBase paintBase, out int nColor, out int nObject)
		{
			int lValue, xDist;
			lValue = paintBase.m_xyValue;
			// Half the gap between slot and bar, rounded up. Example: m_xyDist 20, m_xyWidth 13
			// gives (20-13+1)/2 = 4.
			xDist = (paintBase.m_xyDist - paintBase.m_xyWidth + 1) / 2;
			
			int xPos, xLen;
			xPos = paintBase.m_xyIndex + paintBase.m_scaleInfo.m_iXsig * xDist;
			int xNext;
			// With several series side by side, series n of N takes the slice from n·width/N to
			// (n+1)·width/N. Example: width 30, N 3, n 1 gives the slice 10..20, length 10.
			// Otherwise the bar is width/N wide and at least 1 pixel.
			if (paintBase.m_nSideBySide > 1)
			{
				xNext = xPos + paintBase.m_scaleInfo.m_iXsig * DrawingUtils.MultiplyDivide(paintBase.m_nSide + 1, paintBase.m_xyWidth, paintBase.m_nSideBySide);
				xPos += paintBase.m_scaleInfo.m_iXsig * DrawingUtils.MultiplyDivide(paintBase.m_nSide, paintBase.m_xyWidth, paintBase.m_nSideBySide);
				xLen = Math.Abs(xNext - xPos);
			}
			else
				xLen = Math.Max(paintBase.m_xyWidth / paintBase.m_nSideBySide, 1);

			if (paintBase.m_bPaint)
			{
				Face fDir;
				// In a stacked 3D chart the piece at the bottom of the stack shows both end faces.
				// Higher pieces show the back or front face by the sign of value times factor.
				if (paintBase.m_attributesThis.m_nStacked != 0 &&
					paintBase.IsType(ChartType.Chart3D))
				{
					fDir = Face.Side;
					if (!paintBase.m_bDetecting || paintBase.m_nCurSer == paintBase.m_nLastSer)
					{
						if (paintBase.m_scaleInfo.m_bMultiStacked ? 
								paintBase.m_dMarkerValue == paintBase.m_dValue :
								paintBase.m_nCurSer == paintBase.m_nFirstSer)
						{
							fDir |= Face.Back | Face.Front;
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

				int v = paintBase.m_xyZero;
				PaintBar(paintBase, 
					xPos, lValue, xLen, v,
					paintBase.m_p3DMarker.z, paintBase.m_zWidth, 
					fDir, paintBase.m_dValue);
			}
			// Leaves the index at the bar's center, signed by m_iXsig; GetPointPos then computes
			// the marker position from it.
			paintBase.m_xyIndex = xPos + paintBase.m_scaleInfo.m_iXsig * xLen / 2;
			paintBase.GetPointPos();
            
			// Unstacked bars in 2D or radar charts advance the object. All other cases advance the
			// color.
			if ((paintBase.IsType(ChartType.Radar) || !paintBase.IsType(ChartType.Chart3D)) &&
				paintBase.m_attributesThis.m_nStacked == 0 && !paintBase.m_scaleInfo.m_bMultiStacked)
			{
				nColor = 0;
				nObject = 1;
			}
			else
			{
				nColor = 1;
				nObject = 0;
			}
               
        }
        
        /// <summary>
        /// Builds the box between corners (xPos, lCur) and (xPos + xLen, lBase) in z from zPos to
        /// zPos + zLen, and hands it to the 3D renderer as a cylinder or a cube.
        /// </summary>
        internal static void PaintBar(PaintMarkBase paintBase, 
			int xPos, int lCur, int xLen, int lBase, int zPos, int zLen, 
			Face fDir, double dValue)
		{
			int yLen;
            
            Flag3D side = Flag3D.None;

			// z is clamped at 0 and the width at 1 pixel. yLen, the distance from the zero pixel
			// to the base, is passed only to the cylinder.
			if (zPos < 0)
				zPos = 0;
			yLen = Math.Abs(paintBase.m_xyZero - lBase);
			if (xLen <= 0)
				xLen = 1;
			// A 2D bar without borders whose value equals its base is given 1 pixel of height.
			if (lBase == lCur && !paintBase.IsType(ChartType.Chart3D) && !paintBase.m_bBorders)
				lBase++;
			bool bCyl = paintBase.m_attributesThis.m_nGallery == Gallery.Cylinder;
			// Cylinders take their base from the previous value pixel, moved by the bar width
			// toward the value and clamped into the chart rectangle. When that base equals the
			// value, nothing is drawn.
			int lFirst = paintBase.m_xyLastValue + ((lBase < lCur) ? - xLen : xLen);

			if (paintBase.m_scaleInfo.m_bHorizontal)
			{
				if (bCyl)
				{
					lBase = Math.Min(lFirst, paintBase.m_rcChart.Right);
					lBase = Math.Max(lBase, paintBase.m_rcChart.Left);
					if (lBase == lCur)
						return;
				}

				// Horizontal bars trade axes. The value span (lBase..lCur) becomes the x extent,
				// and the slot (xPos .. xPos + m_iXsig·(xLen-1)) becomes the y extent. Both y ends
				// are then moved up one pixel.
				int yTemp;
				yTemp = xLen - 1;
				xLen = lCur - lBase;
				lCur = xPos + paintBase.m_scaleInfo.m_iXsig * yTemp;

				DrawingUtils.SwapInts(ref xPos, ref lBase);
				lCur--;
				lBase--;

				// swap Face.Up & Face.Down with Face.Back & Face.Front
				fDir = (fDir & ~(Face.Up | Face.Down | Face.Back | Face.Front)) |
					(Face)(((int)fDir >> 2) & (int)(Face.Up | Face.Down)) |
					(Face)(((int)fDir << 2) & (int)(Face.Back | Face.Front));
			}

			else if (bCyl)
			{
				lBase = Math.Min(lFirst, paintBase.m_rcChart.Bottom);
				lBase = Math.Max(lBase, paintBase.m_rcChart.Top);
				if (lBase == lCur)
					return;
			}

			Point3D point1 = new Point3D();
			point1.x = xPos;
			point1.y = lCur;
			point1.z = zPos;
            
			Point3D point2 = new Point3D();
			point2.x = xPos + xLen;
			point2.y = lBase;
			point2.z = zPos + zLen;

			Brush pbClipped = (paintBase.m_nClipped != Outside.None) ? paintBase.m_brushClipped : null;

			if (paintBase.m_scaleInfo.m_bHorizontal)
                side |= Flag3D.Horizontal;
			if (paintBase.IsType(ChartType.OneSerie))
                side |= Flag3D.SidePoint;

			// Paint the bar

			// A 3D stacked bar names its end caps Back/Front (Up/Down once horizontal); the
			// renderer's caps are Top/Bottom, which a horizontal bar shows as its long sides.
			if ((fDir & Face.Side) == Face.Side && (fDir & Face.All3D) != Face.All3D)
				fDir |= paintBase.m_scaleInfo.m_bHorizontal ? Face.Top | Face.Bottom :
					((fDir & Face.Back) != 0 ? Face.Top : 0) | ((fDir & Face.Front) != 0 ? Face.Bottom : 0);
			// The price and Pareto bars name no face of the renderer's (only Front or the cluster
			// separator): they are whole boxes, as a plain bar.
			else if ((fDir & Face.All3D) == 0)
				fDir |= Face.All3D;

			// A nonzero side count selects the cylinder. While m_bDetecting is set, it uses 4
			// sides in place of the configured count.
			if (paintBase.m_attributesThis.m_nCylSides != 0)
            {
				paintBase.m_px3D.Cylinder(paintBase.m_gx, point1, point2, paintBase.m_brushFill,
					paintBase.m_penBorder, pbClipped,
					paintBase.m_bDetecting ? 4 : paintBase.m_attributesThis.m_nCylSides, fDir, side, 0, yLen);
                return;
            }
				
			paintBase.m_px3D.Cube(paintBase.m_gx, point1, point2, paintBase.m_brushFill, paintBase.m_penBorder,
				pbClipped, fDir, side, 0, 0);
		}

		#endregion IGalleryType Interface
	}
}
