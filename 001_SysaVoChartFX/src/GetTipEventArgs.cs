/*
 * Event data for a tooltip request. It records the hit type and, for point hits, the series and
 * point indexes of the object under the cursor, plus tip text that handlers may replace.
 */
namespace SysaVo.ChartFX {
	using System;

	using SysaVo.ChartFX.Base;

	/// <include file='Doc/GetTipEventArgs.xml' path='doc/member[@name="T:SysaVo.ChartFX.GetTipEventArgs"]/*' />
	public sealed class GetTipEventArgs : EventArgs {
		private int m_lSeriesId;
		private int m_lPointId;
		private HitType m_HitType;
		private object m_oObject;
		internal string TipText;
		internal bool TipChanged;

		internal GetTipEventArgs(IUIObject obj, string sText) {
			// A non-null object that is not a PointHitTarget gives Series and Point of -1. A null
			// object leaves both at 0 and sets HitType to None, so a 0 index alone does not show
			// that a point was hit.
			if (obj != null) {
				m_HitType = obj.HitType;
				PointHitTarget target = (object) obj as PointHitTarget;
				if (target == null) {
					m_lSeriesId = m_lPointId = -1;
				} else {
					m_lSeriesId = target.SeriesIndex;
					m_lPointId = target.PointIndex;
				}
			} else {
				m_HitType = HitType.None;
			}
			m_oObject = obj;
			TipText = sText;
			TipChanged = false;
		}

		/// <include file='Doc/GetTipEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.GetTipEventArgs.Series"]/*' />
		public int Series {
			get {
				return m_lSeriesId;
			}
		}

		/// <include file='Doc/GetTipEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.GetTipEventArgs.Point"]/*' />
		public int Point {
			get {
				return m_lPointId;
			}
		}

		/// <include file='Doc/GetTipEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.GetTipEventArgs.HitType"]/*' />
		public HitType HitType {
			get {
				return m_HitType;
			}
		}

		/// <include file='Doc/GetTipEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.GetTipEventArgs.Object"]/*' />
		public object Object {
			get {
				return m_oObject;
			}
		}

		/// <include file='Doc/GetTipEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.GetTipEventArgs.Text"]/*' />
		public string Text {
			get {
				return TipText;
			}
			// Setting Text flags TipChanged even when the new value equals the old one.
			set {
				TipText = value;
				TipChanged = true;
			}
		}
	}
}
