namespace SysaVo.ChartFX
{
	/// <summary>
	/// Declares a delegate for handling events with <see cref="SysaVo.ChartFX.AxisEventArgs">AxisEventArgs</see> data.
	/// </summary>
	/// <param name="sender">The object that fired the event.</param>
	/// <param name="e">A <see cref="SysaVo.ChartFX.AxisEventArgs">AxisEventArgs</see>
	/// that contains event data.
	/// </param>
	public delegate void AxisEventHandler(object sender, AxisEventArgs e);
	/// <summary>
	/// Declares a delegate for handling events with <see cref="SysaVo.ChartFX.PaintMarkerEventArgs">PaintMarkerEventArgs</see> data.
	/// </summary>
	/// <param name="sender">The object that fired the event.</param>
	/// <param name="e">A <see cref="SysaVo.ChartFX.PaintMarkerEventArgs">PaintMarkerEventArgs</see>
	/// that contains event data.
	/// </param>
	public delegate void PaintMarkerEventHandler(object sender, PaintMarkerEventArgs e);
	/// <summary>
	/// Declares a delegate for handling events with <see cref="SysaVo.ChartFX.GetTipEventArgs">GetTipEventArgs</see> data.
	/// </summary>
	/// <param name="sender">The object that fired the event.</param>
	/// <param name="e">A <see cref="SysaVo.ChartFX.GetTipEventArgs">GetTipEventArgs</see>
	/// that contains event data.
	/// </param>
	public delegate void GetTipEventHandler(object sender, GetTipEventArgs e);
}
