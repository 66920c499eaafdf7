/*
 * Event data for a command identified by an integer ID. It carries the hit type and hit object the
 * command was raised for, plus a Handled flag that starts false and that handlers may set.
 */
namespace SysaVo.ChartFX
{
	using System;

	using SysaVo.ChartFX.Base;

	/// <include file='Doc/CommandUIEventArgs.xml' path='doc/member[@name="T:SysaVo.ChartFX.CommandUIEventArgs"]/*' />
	public sealed class CommandUIEventArgs : EventArgs
	{
		private int m_nID;
		/// <summary>
		/// Handled reads and writes this field directly; because it is internal, the rest of the
		/// assembly can reach it without going through the property.
		/// </summary>
		internal bool HandledFlag;
		private object m_oObject;
		private HitType m_HitType;

		internal CommandUIEventArgs(int nID, HitType hitType, object objHit)
		{
			m_nID = nID;
			HandledFlag = false;
			m_HitType = hitType;
			m_oObject = objHit;
		}

		/// <include file='Doc/CommandUIEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.CommandUIEventArgs.Handled"]/*' />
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

		/// <include file='Doc/CommandUIEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.CommandUIEventArgs.ID"]/*' />
		public int ID
		{
			get
			{
				return m_nID;
			}
		}

		/// <include file='Doc/CommandUIEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.CommandUIEventArgs.HitType"]/*' />
		public HitType HitType
		{
			get
			{
				return m_HitType;
			}
		}

		/// <include file='Doc/CommandUIEventArgs.xml' path='doc/member[@name="P:SysaVo.ChartFX.CommandUIEventArgs.Object"]/*' />
		public object Object
		{
			get
			{
				// No check is made in the constructor, so this is whatever object the caller
				// passed, null included.
				return m_oObject;
			}
		}
	}
}
