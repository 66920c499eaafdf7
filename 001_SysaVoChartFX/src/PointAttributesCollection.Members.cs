using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public sealed partial class PointAttributesCollection
	{
		/// <summary>
		/// The attributes set for the point: its series-specific entry, else the entry of the
		/// point for all series; null when neither exists.
		/// </summary>
		internal PointAttributes I0(int series, int point)
		{
			PointAttributes attrib = GetPointAttributes(series, point);
			return attrib != null ? attrib : GetPointAttributes(-1, point);
		}

		internal bool HZ(int series, int point, AttributesBase attributes)
		{
			return HasAttributeSet(series, point, attributes);
		}
	}
}
