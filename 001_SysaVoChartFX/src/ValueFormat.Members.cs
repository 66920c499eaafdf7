using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public sealed partial class ValueFormat
	{
		/// <summary>
		/// True when values are shown as percentages: they are then fractions, so a percentage
		/// stack is not scaled to 0..100.
		/// </summary>
		internal bool bfg { get { return IsPercentFormat; } }
	}
}
