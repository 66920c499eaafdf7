namespace SysaVo.ChartFX
{
	/// <summary>
	/// Declares a delegate for handling events with <see cref="SysaVo.ChartFX.WHEventArgs">WHEventArgs</see> data.
	/// </summary>
	/// <param name="sender">The object that fired the event.</param>
	/// <param name="e">A <see cref="SysaVo.ChartFX.WHEventArgs">WHEventArgs</see>
	/// that contains event data.
	/// </param>
	public delegate void WHEventHandler(object sender, WHEventArgs e);
}
