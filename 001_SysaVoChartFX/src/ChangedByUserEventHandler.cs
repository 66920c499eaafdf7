namespace SysaVo.ChartFX
{
	/// <summary>
	/// Declares a delegate for handling events with <see cref="SysaVo.ChartFX.ChangedByUserEventArgs">ChangedByUserEventArgs</see> data.
	/// </summary>
	/// <param name="sender">The object that fired the event.</param>
	/// <param name="e">A <see cref="SysaVo.ChartFX.ChangedByUserEventArgs">ChangedByUserEventArgs</see>
	/// that contains event data.
	/// </param>
	public delegate void ChangedByUserEventHandler(object sender, ChangedByUserEventArgs e);
}
