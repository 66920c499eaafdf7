namespace SysaVo.ChartFX.GalleryObj
{
	/// <summary>
	/// Series numbers with a special meaning for a gallery's attributes.
	/// </summary>
	internal enum Series
	{
		/// <summary>
		/// Asks for labels that are not bound to a series of the chart.
		/// </summary>
		RandomLabels = -1,
	}
}
