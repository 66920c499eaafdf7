using SysaVo.ChartFX;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// Declares a delegate for handling events with <see cref="SysaVo.ChartFX.ConditionalAttributesEventArgs">ConditionalAttributesEventArgs</see> data.
	/// </summary>
	/// <param name="sender">The object that fired the event.</param>
	/// <param name="e">A <see cref="SysaVo.ChartFX.ConditionalAttributesEventArgs">ConditionalAttributesEventArgs</see>
	/// that contains event data.
	/// </param>
	public delegate void ConditionalAttributesEventHandler(object sender, ConditionalAttributesEventArgs e);
}
