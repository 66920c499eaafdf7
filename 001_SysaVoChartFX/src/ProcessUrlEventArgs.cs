/*
 * Event data for following a link on a chart object. URL and frame come from the object's Link
 * value; hit type, point and series are read from the object on each access.
 */
namespace SysaVo.ChartFX
{
	using System;

	using SysaVo.ChartFX.Base;

	public sealed class ProcessUrlEventArgs : EventArgs
	{
		private ILink m_link;
		private IUIObject m_uiObject;

		internal ProcessUrlEventArgs(IUIObject uiObject)
		{
			m_uiObject = uiObject;
			// If the object has no Link value, or that value is not an ILink, Url and Frame return
			// null.
			m_link = uiObject.GetValue(UIValue.Link) as ILink;
		}

		public string Url
		{
			get
			{
				if( m_link != null )
				{
					return m_link.FinalUrl;
				}
				return null;
			}
		}

		public string Frame
		{
			get
			{
				if( m_link != null )
				{
					return m_link.Target;
				}
				return null;
			}
		}

		public HitType HitType
		{
			get
			{
				return m_uiObject.HitType;
			}
		}

		public int Point
		{
			get
			{
				object value = m_uiObject.GetValue(UIValue.Point);
				// A value that is missing or not an int reads as 0, so 0 does not prove a point
				// was hit.
				if( !(value is int) )
				{
					return 0;
				}
				return (int) value;
			}
		}

		public int Series
		{
			get
			{
				object value = m_uiObject.GetValue(UIValue.Series);
				if( !(value is int) )
				{
					return 0;
				}
				return (int) value;
			}
		}
	}
}
