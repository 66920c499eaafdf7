/*
 * Mouse event data extended with the chart object under the cursor, its hit type, and a Handled
 * flag. An extra argument is decoded into either a series and point pair or a double value.
 * Button, clicks, position and wheel delta are copied from the original MouseEventArgs.
 */
namespace SysaVo.ChartFX {
	using System;
	using System.Windows.Forms;

	using SysaVo.ChartFX.Base;

	/// <include file='Doc/MouseEventArgsX.xml' path='doc/member[@name="T:SysaVo.ChartFX.MouseEventArgsX"]/*' />
	public sealed class MouseEventArgsX : MouseEventArgs {
		/// <include file='Doc/MouseEventArgsX.xml' path='doc/member[@name="F:SysaVo.ChartFX.MouseEventArgsX.Handled"]/*' />
		internal bool HandledFlag;
		private int m_lPointId;
		private int m_lSeriesId;
		private HitType m_HitType;
		private object m_oObject;
		private double m_dValue;

		/// <summary>
		/// Hit data comes from the hit object only when there is one. With no object, Series and Point
		/// are -1 and Value is the no-value marker.
		/// </summary>
		internal MouseEventArgsX(MouseEventArgs args, IUIObject obj, object objExtra)
			: base(args.Button, args.Clicks, args.X, args.Y, args.Delta) {
			if (obj != null) {
				m_HitType = obj.HitType;
				DoExtra(objExtra);
			} else {
				m_HitType = HitType.None;
				DoExtra(null);
			}
			m_oObject = obj;
			HandledFlag = false;
		}

		/// <summary>
		/// This overload takes the hit type from the caller instead of from the object, and it
		/// decodes the extra argument even when obj is null.
		/// </summary>
		internal MouseEventArgsX(System.Windows.Forms.MouseEventArgs args, object obj, object objExtra, HitType hitType) : base(args.Button, args.Clicks, args.X, args.Y, args.Delta) {
			m_HitType = hitType;
			m_oObject = obj;
			HandledFlag = false;
			DoExtra(objExtra);
		}

		/// <summary>
		/// A Point extra carries the series in X and the point in Y and leaves Value at 0. A double
		/// extra sets Value and puts -1 in both indexes. Anything else, null included, sets both
		/// indexes to -1 and Value to 1.0E+108. Example: new Point(2, 7) gives Series 2 and Point
		/// 7.
		/// </summary>
		private void DoExtra(object objExtra) {
			if( objExtra is System.Drawing.Point ) {
				System.Drawing.Point pt = (System.Drawing.Point) objExtra;
				m_lSeriesId = pt.X;
				m_lPointId = pt.Y;
			} else {
				m_lPointId = m_lSeriesId = -1;
				if (objExtra is double) {
					m_dValue = (double) objExtra;
				} else {
					m_dValue = 1.0E+108;
				}
			}
		}

		/// <include file='Doc/MouseEventArgsX.xml' path='doc/member[@name="P:SysaVo.ChartFX.MouseEventArgsX.Handled"]/*' />
		public bool Handled {
			get {
				return HandledFlag;
			}
			// Handled starts false in both constructors; only a handler's assignment changes it.
			set {
				HandledFlag = value;
			}
		}

		/// <include file='Doc/MouseEventArgsX.xml' path='doc/member[@name="P:SysaVo.ChartFX.MouseEventArgsX.Series"]/*' />
		public int Series {
			get {
				return m_lSeriesId;
			}
		}

		/// <include file='Doc/MouseEventArgsX.xml' path='doc/member[@name="P:SysaVo.ChartFX.MouseEventArgsX.Point"]/*' />
		public int Point {
			get {
				return m_lPointId;
			}
		}

		/// <include file='Doc/MouseEventArgsX.xml' path='doc/member[@name="P:SysaVo.ChartFX.MouseEventArgsX.HitType"]/*' />
		public HitType HitType {
			get {
				return m_HitType;
			}
		}

		/// <include file='Doc/MouseEventArgsX.xml' path='doc/member[@name="P:SysaVo.ChartFX.MouseEventArgsX.Object"]/*' />
		public object Object {
			get {
				return m_oObject;
			}
		}

		/// <include file='Doc/MouseEventArgsX.xml' path='doc/member[@name="P:SysaVo.ChartFX.MouseEventArgsX.Value"]/*' />
		public double Value {
			get {
				return m_dValue;
			}
		}
	}
}
