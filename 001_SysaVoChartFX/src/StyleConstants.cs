/*
 * Internal constant flag values cast to the legend box, axis style and chart type enumerations.
 */
namespace SysaVo.ChartFX
{
	using SysaVo.ChartFX.Base;

	internal class StyleConstants
	{
		internal const LegendBoxFlag LegendBoxFlagMask = (LegendBoxFlag)128;
		internal const AxisStyle AxisStyleFlagMaskA = (AxisStyle)33554432;
		internal const ChartTypeEx ChartTypeFlagMask = (ChartTypeEx)262144;
		internal const AxisStyle AxisStyleFlagMaskB = (AxisStyle)67108864;
	}
}
