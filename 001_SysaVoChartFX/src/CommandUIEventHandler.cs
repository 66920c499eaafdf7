namespace SysaVo.ChartFX
{
	/// <summary>
    /// Declares a delegate for handling events with <see cref="SysaVo.ChartFX.CommandUIEventArgs">CommandUIEventArgs</see> data.
	/// </summary>
	/// <param name="sender">The object that fired the event.</param>
    /// <param name="e">A <see cref="SysaVo.ChartFX.CommandUIEventArgs">CommandUIEventArgs</see>
	/// that contains event data.
	/// </param>
    public delegate void CommandUIEventHandler(object sender, CommandUIEventArgs e);
}
