using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.GalleryObj
{
	public sealed partial class Curve
	{
		/// <summary>
		/// Computes the second derivatives m_ypp of the natural cubic spline through the points in
		/// slots nFirst..nLast (zero curvature at both ends); GetY evaluates the spline from them.
		/// Slots outside the range get no curvature. m_xp holds the x values, m_yp the decomposition
		/// terms.
		/// </summary>
		internal void ComputeSpline(PaintMarkBase pb, int nFirst, int nLast)
		{
			Array.Clear(m_ypp, 0, m_ypp.Length);
			if (nLast - nFirst < 2)
				return;

			for (int i = nFirst; i <= nLast; i++)
				m_xp[i] = m_points[i].X;

			m_yp[nFirst] = 0;
			for (int i = nFirst + 1; i < nLast; i++)
			{
				// Repeated x values (X data) are given a width of 1, as GetY does.
				double hPrev = SplineWidth(m_xp[i] - m_xp[i - 1]);
				double hNext = SplineWidth(m_xp[i + 1] - m_xp[i]);
				double sig = hPrev / (hPrev + hNext);
				double p = sig * m_ypp[i - 1] + 2;
				m_ypp[i] = (sig - 1) / p;
				double slopes = (m_points[i + 1].Y - m_points[i].Y) / hNext - (m_points[i].Y - m_points[i - 1].Y) / hPrev;
				m_yp[i] = (6 * slopes / (hPrev + hNext) - sig * m_yp[i - 1]) / p;
			}
			m_ypp[nLast] = 0;
			for (int k = nLast - 1; k > nFirst; k--)
				m_ypp[k] = m_ypp[k] * m_ypp[k + 1] + m_yp[k];
			m_ypp[nFirst] = 0;
		}

		static double SplineWidth(double h)
		{
			return h == 0 ? 1 : h;
		}

		/// <summary>
		/// Draws one run of the curve: nSegments segments from slot nSlot on, the first segment
		/// ending at the value after nValue. Returns false when the hit test found the pointer on
		/// the curve, so no later run is drawn over the result.
		/// </summary>
		internal bool Paint(PaintMarkBase pb, int nSlot, int nSegments, int nValue)
		{
			int nCurVal = pb.m_nCurVal;
			bool bArea = pb.m_attributesThis.m_nGallery == Gallery.CurveArea;
			bool bContinue = true;

			if (m_bSinglePoints && !pb.IsType(ChartType.Chart3D))
			{
				// The device draws the curve itself from the points.
				Point[] pts = new Point[nSegments + 1];
				Array.Copy(m_points, nSlot, pts, 0, pts.Length);
				float tension = m_bSmooth ? SmoothTension : 0.5f;

				pb.m_px3D.SelectMarker(pb.m_gx, pb.m_nCurSer, -(nValue + pb.m_xyIncre));
				if (bArea && pb.m_brushFill != null)
				{
					using (GraphicsPath fill = new GraphicsPath())
					{
						fill.AddCurve(pts, tension);
						fill.AddLine(pts[pts.Length - 1].X, pts[pts.Length - 1].Y, pts[pts.Length - 1].X, pb.m_xyZero);
						fill.AddLine(pts[pts.Length - 1].X, pb.m_xyZero, pts[0].X, pb.m_xyZero);
						fill.CloseFigure();
						pb.m_gx.FillPath(pb.m_brushFill, fill);
					}
				}
				using (GraphicsPath path = new GraphicsPath())
				{
					path.AddCurve(pts, tension);
					pb.m_gx.DrawPath(pb.m_penBorder, path);
				}
				if (pb.m_bDetecting && pb.DetectCheck())
				{
					pb.m_bHitMarker = true;
					bContinue = false;
				}
			}
			else
			{
				for (int i = 0; i < nSegments && bContinue; i++)
				{
					int index = nSlot + i;
					// DrawBlank closes an area at the first and last value, which it reads from
					// m_nCurVal.
					pb.m_nCurVal = nValue + (i + 1) * pb.m_xyIncre;
					pb.m_px3D.SelectMarker(pb.m_gx, pb.m_nCurSer, -pb.m_nCurVal);
					DrawBlank(pb, index, m_points[index].X, m_points[index].Y, m_points[index + 1].X, m_points[index + 1].Y);
					if (pb.m_bDetecting && pb.DetectCheck())
					{
						pb.m_bHitMarker = true;
						bContinue = false;
					}
				}
			}

			pb.m_nCurVal = nCurVal;
			return bContinue;
		}
	}
}
