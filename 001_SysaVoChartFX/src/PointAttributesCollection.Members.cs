/*
 * Forwards two internal calls, each taking a series and a point index: I0 to GetPointAttributes
 * and HZ to HasAttributeSet, returning their results unchanged.
 */
using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public sealed partial class PointAttributesCollection
	{
		internal PointAttributes I0(int series, int point)
		{
			return GetPointAttributes(series, point);
		}

		internal bool HZ(int series, int point, AttributesBase attributes)
		{
			return HasAttributeSet(series, point, attributes);
		}
	}
}
