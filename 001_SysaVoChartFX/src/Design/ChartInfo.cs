namespace SysaVo.ChartFX.Design
{
	/// <summary>
	/// Where the chart keeps its design-time settings in the registry.
	/// </summary>
	internal static class ChartInfo
	{
		internal const string RegistryPath = @"Software\SysaVo\ChartFX";
	}
}
