/*
 * Event data that gives handlers a Graphics plus a width and height, with a Handled flag that
 * starts false and that handlers may set.
 */
namespace SysaVo.ChartFX
{
	using System;
	using System.Drawing;

	/// <include file='Doc/WHEventArgs.xml' path='doc/member[@name="T:SysaVo.ChartFX.WHEventArgs"]/*' />
	public sealed class WHEventArgs : EventArgs
	{
		private Graphics m_g;
		private int m_nWidth;
		private int m_nHeight;
		internal bool HandledFlag;

		/// <summary>
		/// Width and height are stored as given with no range check, so zero or negative values
		/// pass through unchanged.
		/// </summary>
		internal WHEventArgs(Graphics graphics, int width, int height)
		{
			m_nWidth = width;
			m_nHeight = height;
			m_g = graphics;
			HandledFlag = false;
		}

		/// <include file='Doc/WHEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.WHEventArgs.Handled"]/*' />
		public bool Handled
		{
			get
			{
				return HandledFlag;
			}
			// Handled is the only settable member; Graphics, Width and Height are read-only for
			// handlers.
			set
			{
				HandledFlag = value;
			}
		}

		/// <include file='Doc/WHEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.WHEventArgs.Width"]/*' />
		public int Width
		{
			get
			{
				return m_nWidth;
			}
		}

		/// <include file='Doc/WHEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.WHEventArgs.Height"]/*' />
		public int Height
		{
			get
			{
				return m_nHeight;
			}
		}

		/// <include file='Doc/WHEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.WHEventArgs.Graphics"]/*' />
		public Graphics Graphics
		{
			get
			{
				return m_g;
			}
		}
	}
}
