/*
 * Paints bubble charts, which use series in pairs, as GetNumSeries returns 2. An even series gives
 * the bubble's position. The odd series after it gives the radius and paints nothing itself. The
 * radius is scaled against the range of the radius series' axis. The bubble is drawn as a sphere,
 * or as a marker when ShowMarkers is on, and only when the point is not clipped.
 */
using System.ComponentModel;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.GalleryObj
{
	public sealed class Bubble :IGalleryType, IRequiresDisplayInfo, IPersistable
	{
		private bool m_bShowMarkers = false;
		private IDisplayInfo m_dispInfo;

		void IRequiresDisplayInfo.SetDisplayInfo (IDisplayInfo dispInfo)
		{
			m_dispInfo = dispInfo;
		}

		#region IPersistable Interface
		void IPersistable.Serialize(bool bSet, IPersistBase ar)
		{
			ar.Serialize("ShowMarkers", ref m_bShowMarkers, false);
		}
		#endregion
		
		#region IGalleryType Interface

		void IGalleryType.Reset()
		{}
		
		int IGalleryType.GetNumSeries(int nBars)
		{
			return 2;
		}

		GalleryProp IGalleryType.GetProperties(int nBars)
		{
			return GalleryProp.HasZero | GalleryProp.NumPrim | GalleryProp.IsOrdinal | GalleryProp.ExtPal |
				(m_bShowMarkers ? GalleryProp.ExtInstance : GalleryProp.None);
		}
	
		object IGalleryType.GetAttr(int s, 
			GalleryAttribute attr, int index, PaintMarkBase paintBase)
		{
			return null;
		}

		void IGalleryType.Paint(int nBars, PaintMarkBase paintBase, out int nColor, out int nObject)
		{
            // if it is a radius series just return
			if (0 != (paintBase.m_nCurSer & 1))
			{
				// Radius series only advance the color and draw nothing.
				paintBase.m_bPaint = false;
				nColor = 1;
				nObject = 0;
				return;
			}

            // get marker position	
			int xPos = paintBase.m_p3DMarker.x;
			int yPos = paintBase.m_p3DMarker.y;

            // radius to paint in pixels
			int radius;

            // get the radius series axis
            IAxisBase axis = paintBase.MultiAxis(paintBase, paintBase.m_nCurSer + 1);
			double dRadius;
            
			// The radius comes from the next series at the same point, or is 0 when there is no
			// next series.
			if (paintBase.m_nCurSer + 1 < paintBase.m_nSerie)
				dRadius = paintBase.m_data.NoHiddenValue(paintBase.m_data.GetDataIndex(paintBase.m_nCurSer + 1, paintBase.m_nCurVal));
			else
				dRadius = 0;

            // get the max value for this axis
			double dMin, dMax;
			// Pixel radius = value · (m_xyWidth / 2) / (max − min); note the integer halving of
			// the width. Example: value 5, width 40, axis 0..10 gives 5·20/10 = 10 pixels.
			axis.GetMinMax(out dMin, out dMax, false);
            
            // compute the pixel radius
			radius = (int)(dRadius * (paintBase.m_xyWidth / 2) / (dMax - dMin));
	
			if (paintBase.m_bPaint && paintBase.m_nClipped == Outside.None)
			{
                // Sphere representing the bubble
				Point3D sphereCenter = new Point3D();
				sphereCenter.x = xPos;
				sphereCenter.y = yPos;
				sphereCenter.z = paintBase.m_p3DMarker.z + (paintBase.m_zDist / 2);	// center

				// The clip region, when set, applies only while the bubble is drawn; afterwards
				// the clip goes back to m_regionFull.
				if ((paintBase.m_regionClip!= null))
					paintBase.m_gx.Clip = paintBase.m_regionClip;

				if (m_bShowMarkers)
                     paintBase.DrawMarker(sphereCenter.x, sphereCenter.y, sphereCenter.z, radius);
				else
					paintBase.m_px3D.Sphere(paintBase.m_gx, sphereCenter, // center
						radius, // screen radius
						paintBase.m_brushFill,
						paintBase.m_penBorder);
				
				if ((paintBase.m_regionClip!= null))
					paintBase.m_gx.Clip = paintBase.m_regionFull;
			}
			
			nColor = 1;
			nObject = 0;
           }

		/// <summary>
		/// Persisted as "ShowMarkers", default false. When on, GetProperties also reports
		/// ExtInstance. Setting it asks the display info, if one was given, to repaint.
		/// </summary>
		[DefaultValue(false)]
		public bool ShowMarkers
		{
			get { return m_bShowMarkers; }
			set
			{
				m_bShowMarkers = value;
				if(m_dispInfo != null)
					m_dispInfo.Repaint();
			}
		}
		#endregion IGalleryType Interface
	}
}
