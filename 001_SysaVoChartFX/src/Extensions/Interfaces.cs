using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Extensions
{
	internal interface IExtensionX
	{
		void Attach(object p0);
		void Attach(ChartCore p0);
		void Attach(IContainerX p0);
		void InitializeCommands(CommandBar p0);
		void InitializeCommands(ICommandBar p0);
	}

	public interface IPaintX
	{
	}

	public interface IMouseX
	{
	}

	public interface IKeyboardX
	{
	}

	public interface IDataX
	{
	}
}
