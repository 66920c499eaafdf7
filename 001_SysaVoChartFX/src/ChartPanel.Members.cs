using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal sealed partial class ChartPanel
	{
		/// <summary>The object a command menu was opened for; null means the panel itself.</summary>
		internal IUIObject afu;

		// Mono's ResetMouseEventArgs does nothing; its hover is armed again through XplatUI.
		private static readonly Type xplatUI = typeof(Control).Assembly.GetType("System.Windows.Forms.XplatUI");

		/// <summary>
		/// Arms the mouse hover again, so the highlight manager gets the next OnMouseHover.
		/// </summary>
		private void ResetMouseHover()
		{
			ResetMouseEventArgs();
			if (xplatUI != null && IsHandleCreated)
				xplatUI.GetMethod("ResetMouseHover", BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, new object[] { Handle });
		}

		/// <summary>
		/// The panel tracks a zoom or crosshair rectangle from the pressed point.
		/// </summary>
		UITrackDirection IUIObjectTrack.BeginMouseTrack(int x, int y)
		{
			trackRect = new RECT(x, y, x, y);
			drawingTrack = true;
			return UITrackDirection.Any;
		}

		/// <summary>
		/// Hit test of galleries drawn per point against axes: axes, constant lines and titles
		/// first, then each marker is drawn alone into the one-pixel detect bitmap, in the
		/// reverse order BeginPaint set for detection, so the marker on top is found first.
		/// </summary>
		internal IUIObject HC(MarkerPaint cjInst, bool inside, int x, int y, ref Point point, ref object objTag)
		{
			IUIObject obj = HitTestAxes(cjInst, inside, x, y, true, ref objTag);
			if (obj != null)
				return obj;
			if (inside)
			{
				int iChg, nReqCluster;
				cjInst.m_bDetecting = true;
				while (cjInst.m_nValues != 0)
				{
					cjInst.BeginLoop();
					cjInst.SelectObjects(true);
					cjInst.ResetDetect();
					cjInst.PaintCurrentMarker(out iChg, out nReqCluster);
					if (cjInst.DetectCheck())
					{
						PointHitTarget target = new PointHitTarget(Owner, cjInst.m_nCurSer, cjInst.m_nCurVal);
						target.HitKind = ((cjInst.m_flags & PaintMarkFlags.ArrayElement) == 0) ? HitType.DataPoint : HitType.Series;
						objTag = new Point(target.SeriesIndex, target.PointIndex);
						point = new Point(target.SeriesIndex, target.PointIndex);
						return target;
					}
					cjInst.EndLoop(iChg, nReqCluster);
				}
			}
			obj = HitTestOverlay(cjInst, inside, false);
			return obj != null ? obj : this;
		}
	}
}
