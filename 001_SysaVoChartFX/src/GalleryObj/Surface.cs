/*
 * Paints a 3D surface as quadrilateral tiles, each filled in colored bands that follow the value
 * axis. The painter calls Paint once per point: on the first call it sizes the per-series history
 * and works out the band count from the axis range and minor step, and at the start of each cycle
 * it prepares the color blender and the optional border pen. Every point past the first series and
 * first value then closes a tile with its neighbors, which DrawTile clips band by band. At the end
 * of the cycle Reset releases the shared pen.
 */
using System;
using System.Drawing;
using System.ComponentModel.Design.Serialization;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Resources;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Design;

namespace SysaVo.ChartFX.GalleryObj
{
	[DesignerSerializer(
		"SysaVo.ChartFX.Designer.GalleryObjSerializer,ChartFX.Designer, Version=6.2.1342.0",
		typeof(CodeDomSerializer))]
	public sealed class Surface: IGalleryType, IRequiresDisplayInfo, IPersistable
	{
		#region Variables

		/// <summary>
		/// We save the last data the user has drawn on the surface.
		/// We need to remember the previous Z series in order to connect
		/// them on the Back and Left surfaces.
		/// </summary>
		private IntPoint[] lastSeries;   // remembers the position of each z serie
		/// <summary>
		/// Y stored for the current series before it was overwritten on the previous call, i.e. the
		/// neighboring series' value at the previous X, used as the tile's back-previous corner.
		/// </summary>
		private int nLastZ;
	
		// View Fields
		private ColorBlender blender;
		private Color[] arColors;
		/// <summary>
		/// Number of color bands per tile. With min 0, max 100 and a zero minor step, the step
		/// becomes 10 and this is 10.
		/// </summary>
		private int iValues;
		private bool bHilite = false;
		/// <summary>
		/// Clone of the painter's border pen, shared by every band while ShowBorders is set;
		/// disposed only in Reset.
		/// </summary>
		private Pen penBorder;

		// Miscellaneous
		private IDisplayInfo displayInfo;

		#endregion Variables

		#region Constructor

		/// ----------------------------------------------------------------------------------------
		/// <summary>
		/// Default Contructor.
		/// </summary>
		/// ----------------------------------------------------------------------------------------
		public Surface()
		{
		}

		#endregion Constructor

		#region IRequiresDisplayInfo
		void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo info)
		{
			this.displayInfo = info;
		}
		#endregion IRequiresDisplayInfo

		#region IPersistable
		void IPersistable.Serialize(bool bLoading, IPersistBase pb)
		{
			pb.Serialize("ShowBorder", ref bHilite, false);

			// since version 2.6 I will save the number of colors in blend
			if (pb.FileVersion >= 26)
			{
				// Colors is read or written only for file versions 26 and later, so older files
				// keep whatever arColors already holds.
				arColors = (Color[])pb.Serialize("Colors", arColors, "Color[]", ObjFlags.None);
			}
		}
		#endregion IPersistable

		#region IGalleryType
		void IGalleryType.Reset()
		{
            if (penBorder != null)
            {
                penBorder.Dispose();
                penBorder = null;
            }
		}

		int IGalleryType.GetNumSeries(int nRows)
		{
			return 1;
		}

		GalleryProp IGalleryType.GetProperties(int nRow)
		{
			// bring gallery's related options dialog pages
            //
			if (nRow == 10)
				return (GalleryProp)(GalleryProp.bBehind|GalleryProp.bAttr|GalleryProp.bYAxis);
			else
				return (GalleryProp)(GalleryProp.bBehind|GalleryProp.bAttr|GalleryProp.bYAxis|GalleryProp.bLog);
		}

		object IGalleryType.GetAttr(int nRow,GalleryAttribute attr,int nSeries,PaintMarkBase d)
		{
			return null;
		}

		void IGalleryType.Paint(int nRows,PaintMarkBase p,out int nSeries,out int nValues)
		{	
			if (p.m_bFirst)
			{
				// One slot per series, reallocated only when the series count changes.
				if (lastSeries == null || lastSeries.Length != p.m_nSerie + 1)
					lastSeries = new IntPoint[p.m_nSerie + 1];

				double dbMin, dbMax;
				p.m_axis.GetMinMax(out dbMin, out dbMax, false);

				double dbStep = p.m_axis.MinorStep;
				if (dbStep == 0.0)
					dbStep = (dbMax - dbMin) / 10;

				// Abs keeps the count positive when the axis is inverted (max below min).
				iValues = (int)Math.Abs(Math.Ceiling((dbMax - dbMin) / dbStep));
			}

			// do this only once - at the beginning of the new cycle
			if (p.m_nCurSer == 0 && p.m_nCurVal == p.m_nFirstVal)
			{
				InitBlender(iValues);
		
				if (bHilite)
					penBorder = (Pen)p.m_penBorder.Clone();
				else
					penBorder = null;
			}

			int p3dx = p.m_p3DMarker.x;
			// -1 marks a point that is not painted; DrawTile skips any tile with such a corner.
			int valy = (p.m_bPaint) ? p.m_xyValue : -1;

			// The first series and the first value have no neighbor to connect to, so they only
			// record their position.
			if (p.m_bPaint && p.m_nCurSer != p.m_nFirstSer && p.m_nCurVal != p.m_nFirstVal)
			{
				// When series are walked in descending order, the neighboring series is at index
				// +1 instead of -1.
				int negZ = (p.m_nLastSer < p.m_nFirstSer)? -1: 1;
				DrawTile(p, p3dx, lastSeries[p.m_nCurSer].X, valy, lastSeries[p.m_nCurSer].Y, nLastZ, lastSeries[p.m_nCurSer - negZ].Y);
			}

			// The order matters: nLastZ must capture the old Y before the slot is overwritten with
			// the current point.
			nLastZ = lastSeries[p.m_nCurSer].Y;
			lastSeries[p.m_nCurSer].X = p3dx;
			lastSeries[p.m_nCurSer].Y = valy;

			// return a single series to Paint3D
			nSeries = 1;
			nValues = 0;

			// do last at the end of the cycle
			if (p.m_nCurSer == p.m_nLastSer && p.m_nCurVal == p.m_nLastVal)
				((IGalleryType)this).Reset();
		}

		private void DrawTile(PaintMarkBase p,
			int xCur, int xPrev, int yCur,
			int yPrev, int yPrevBack, int yBack)
		{
			if (yCur == -1 || yPrev == -1 || yPrevBack == -1 || yBack == -1)
				return;

			int z, z2b, n, vertices;
			Point3D[]	pt = new Point3D[4];
			Point3D[]	pts = new Point3D[8];
			double dbLine;
			bool bVert;

			IAxisBase axis = p.m_axis;
			I3DX px3d = p.m_px3D;

			double dbMin, dbMax;
			axis.GetMinMax(out dbMin, out dbMax, false);


			double dbStep = Math.Abs(axis.MinorStep);
			if (dbStep <= 0.0)
				dbStep = Math.Abs((dbMax - dbMin) / 10);

			int negZ = (p.m_nLastSer < p.m_nFirstSer)? -1: 1;
			pt[0].x = xPrev;
			pt[0].y = yPrev;
			pt[0].z = (z = p.m_p3DMarker.z + DrawingUtils.MultiplyDivide(p.m_zDist, p.m_nCurSer, p.m_nSerie));
			pt[1].x = xPrev;
			pt[1].y = yPrevBack;
			// The back corners sit one series depth further along z, direction set by the series
			// order.
			pt[1].z = (z2b = z - (1 + p.m_zDist + p.m_zDist/p.m_nSerie) * negZ);
			pt[2].x = xCur;
			pt[2].y = yBack;
			pt[2].z = z2b;
			pt[3].x = xCur;
			pt[3].y = yCur;
			pt[3].z = z;
			// Saddle case: corners 0 and 2 are both above, or both below, corners 1 and 3. A
			// single quad would be non-planar, so the tile is drawn as the triangles 0-1-2 and
			// 0-3-2 by swapping corner 1.
			bVert = (pt[0].y > pt[1].y && pt[0].y > pt[3].y && pt[2].y > pt[1].y && pt[2].y > pt[3].y)
				|| (pt[0].y < pt[1].y && pt[0].y < pt[3].y && pt[2].y < pt[1].y && pt[2].y < pt[3].y);
			
			// For an inverted axis the step runs downward, and negZ is reused here to pick the
			// clamp direction.
			if (dbMin > dbMax)
			{
				dbStep = -dbStep;
				negZ = -1;
			}
			else
				negZ = 1;

			// Each band runs from the previous band's edge plus one pixel to the pixel of the next
			// step line, starting at the axis minimum pixel.
			int valy = p.m_xyMin;
			dbLine = dbMin;

			for (int i = 0; i < iValues; i++)
			{
				Brush br = new SolidBrush(GetSegmentColor(i));
				Pen pen = (!bHilite) ? new Pen(br) : penBorder;

				// calculate part #1
				dbLine += dbStep;
				if (negZ < 0)
				{
					// Clamps the last band to the axis maximum, so a range that is not a whole
					// number of steps ends exactly at the top.
					if (dbLine < dbMax)
						dbLine = dbMax;
				}
				else
				{
					if (dbLine > dbMax)
						dbLine = dbMax;
				}

				n = valy;
				valy = axis.ValueToPixel(dbLine);
				n++;

				if (bVert)
				{
					pt[1].x = xPrev;
					pt[1].y = yPrevBack;
					pt[1].z = z2b;
					if ((vertices = Chart3DRenderer.ClipPolygonToBand(pt, pts, valy, n, 3)) != 0)
						px3d.Polygon3D(p.m_gx, pts, vertices, br, pen);
					pt[1].x = xCur;
					pt[1].y = yCur;
					pt[1].z = z;
					if ((vertices = Chart3DRenderer.ClipPolygonToBand(pt, pts, valy, n, 3)) != 0)
						px3d.Polygon3D(p.m_gx, pts, vertices, br, pen);
				}
				else if ((vertices = Chart3DRenderer.ClipPolygonToBand(pt, pts, valy, n, 4)) != 0)
					px3d.Polygon3D(p.m_gx, pts, vertices, br, pen);

				// delete resources
				br.Dispose();
                // The shared border pen must not be disposed here, because later bands and tiles
                // still use it.
                if (!bHilite)
				    pen.Dispose();
			}
		}

		#endregion IGalleryType

		#region Properties
		private bool WantCreateColors
		{
			get { return ( arColors == null || arColors.Length == 0 ); }
		}

		internal void InitBlender(int colorCount)
		{
			if (WantCreateColors)
			{
				// Blends from the first series' color to its alternate color, or to a contrasting
				// color when no alternate is set.
				SeriesAttributes serieAttributes = ((ChartDisplayInfo)displayInfo).OwnerChart.GetSeriesAttributes(0, MultiFlag.bInterior | MultiFlag.bLine);
				Color start = serieAttributes.Color;
				Color end   = serieAttributes.AlternateColor;
				if (end.IsEmpty)
					end = DrawingUtils.GetContrastingColor(start, 0.0F);

				// call color blender to bulild the colors
				blender = new ColorBlender(start,end, colorCount);
			}
		}

		internal Color GetSegmentColor(int nIndex)
		{
			// should we blend the colors
			if (WantCreateColors)
			{	// if we use blender
				// Restarting at index 0 gives every tile the same band color sequence.
				if (nIndex == 0)
				{
					blender.StartBlending();
				}
				return blender.NextColor();
			}

			// use user's provided color - modulu offset
				Color c = arColors[nIndex % arColors.Length];
				// An empty entry in the user array falls back to the chart's series color for the
				// same wrapped index.
				if (c.IsEmpty)
					c = ((ChartDisplayInfo)displayInfo).OwnerChart.acd.SeriesColor(nIndex % arColors.Length);

			return c;
		}

		/// <summary>
		/// Gets/Sets whether or not to apply a border to each rectangle that makes up the surface.
		/// </summary>
        [
        DefaultValue(false), 
        NotifyParentProperty(true),
        EldevexDescription("Surface.ShowBorders") 
        ]
		public bool ShowBorders
		{
			get{ return bHilite; }
			set{
					bHilite = value; 
					if (displayInfo != null)
						displayInfo.Repaint();
			}
		}

		/// <summary>
		/// Gets/Sets the colors used in a blend.
		/// </summary>
		[
		Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public System.Collections.ICollection Colors
		{
			get{ return arColors; }
			set{
                if (value == null)
                {
                    arColors = null;
                }
                else
                {
                    // The caller's collection is copied; a null value clears the array, so colors
                    // are blended again.
                    arColors = new Color[value.Count];
                    value.CopyTo(arColors, 0);
                }

				if (displayInfo != null)
				{
					ChartDisplayInfo ch = ((ChartDisplayInfo)displayInfo);

					if (ch.OwnerChart.LegendBox != null)
						ch.OwnerChart.LegendBox.ResetCache();

					// Forces the gallery to be reset and applied so the new colors replace the
					// cached ones; the legend cache is cleared first for the same reason.
					ch.NotifySetProp(SetPropFlag.bForceResetGallery
                        |SetPropFlag.bApply);
				}
			}
		}
		#endregion Properties
	}
}
