using System.Windows.Forms;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// Receives mouse down, up and move as MouseEventArgsX. EventFlags reports an EventKind, whose
	/// only shown member is Default.
	/// </summary>
	internal interface IMouseHandler
	{
		void OnMouseDown(MouseEventArgsX args);

		void OnMouseUp(MouseEventArgsX args);

		void OnMouseMove(MouseEventArgsX args);

		EventKind EventFlags { get; }
	}
	/// <summary>
	/// Declares a delegate for handling mouse events with <see cref="SysaVo.ChartFX.MouseEventArgsX">MouseEventArgsX</see> data.
	/// </summary>
	/// <param name="sender">The object that fired the event.</param>
	/// <param name="e">A <see cref="SysaVo.ChartFX.MouseEventArgsX">MouseEventArgsX</see>
	/// that contains event data.
	/// </param>
	public delegate void MouseEventHandlerX(object sender, MouseEventArgsX e);
}
