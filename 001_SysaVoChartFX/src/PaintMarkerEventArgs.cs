/*
 * Event data for drawing one marker. It gives the Graphics to draw on, the series and point
 * indexes and a position, plus a Handled flag that starts false and that handlers may set.
 */
namespace SysaVo.ChartFX
{
	using System;
	using System.Drawing;

	/// <include file='Doc/PaintMarkerEventArgs.xml' path='doc/member[@name="T:SysaVo.ChartFX.PaintMarkerEventArgs"]/*' />
	public sealed class PaintMarkerEventArgs : EventArgs
	{
		/// <summary>
		/// The Graphics is stored as passed and nothing in this class disposes it.
		/// </summary>
		private Graphics m_g;
		private int m_nSeriesIndex;
		private int m_nPointIndex;
		/// <summary>
		/// Point is a struct, so Position returns a copy, and changing that copy does not alter the
		/// stored position.
		/// </summary>
		private System.Drawing.Point m_ptPosition;
		internal bool HandledFlag;

		/// <summary>
		/// Series and point are stored without range checks.
		/// </summary>
		internal PaintMarkerEventArgs(Graphics graphics, int series, int point, System.Drawing.Point position)
		{
			m_g = graphics;
			m_nSeriesIndex = series;
			m_nPointIndex = point;
			m_ptPosition = position;
			HandledFlag = false;
		}

		/// <include file='Doc/PaintMarkerEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.PaintMarkerEventArgs.Series"]/*' />
		public int Series
		{
			get
			{
				return m_nSeriesIndex;
			}
		}

		/// <include file='Doc/PaintMarkerEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.PaintMarkerEventArgs.Point"]/*' />
		public int Point
		{
			get
			{
				return m_nPointIndex;
			}
		}

		/// <include file='Doc/PaintMarkerEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.PaintMarkerEventArgs.Graphics"]/*' />
		public Graphics Graphics
		{
			get
			{
				return m_g;
			}
		}

		/// <include file='Doc/PaintMarkerEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.PaintMarkerEventArgs.Position"]/*' />
		public System.Drawing.Point Position
		{
			get
			{
				return m_ptPosition;
			}
		}

		/// <include file='Doc/PaintMarkerEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.PaintMarkerEventArgs.Handled"]/*' />
		public bool Handled
		{
			get
			{
				return HandledFlag;
			}
			set
			{
				HandledFlag = value;
			}
		}
	}
}
