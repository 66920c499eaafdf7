namespace SysaVo.ChartFX
{
	/// <summary>
	/// Declares a delegate for handling events with <see cref="SysaVo.ChartFX.AxisLabelEventArgs">AxisLabelEventArgs</see> data.
	/// </summary>
	/// <param name="sender">The object that fired the event.</param>
	/// <param name="e">A <see cref="SysaVo.ChartFX.AxisLabelEventArgs">AxisLabelEventArgs</see>
	/// that contains event data.
	/// </param>
	public delegate void AxisLabelEventHandler(object sender, AxisLabelEventArgs e);
}
