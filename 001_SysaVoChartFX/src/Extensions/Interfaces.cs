using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Extensions
{
	/// <summary>
	/// An extension attached to a chart; null detaches it. It may add its own commands (it is
	/// given the chart's command bar). A caller's extension implements it beside the hooks below.
	/// </summary>
	public interface IExtensionX
	{
		void Attach(IContainerX chart);
		void InitializeCommands(object commands);
	}

	/// <summary>
	/// Hooks called by name through ExtensionManager.InvokeExtensionMethod; each returns true
	/// when it handled the call, which stops the other extensions from getting it.
	/// </summary>
	public interface IPaintX
	{
	}

	public interface IMouseX
	{
		bool OnMouseDown(MouseEventArgs e);
		bool OnMouseUp(MouseEventArgs e);
		bool OnMouseMove(MouseEventArgs e);
	}

	public interface IKeyboardX
	{
	}

	public interface IDataX
	{
		bool DataChanged(DataAccessMode channel);
	}
}
