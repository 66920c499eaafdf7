/*
 * Numbers the hook methods of the IDataX and IMouseX extension interfaces, one value per method
 * from zero, in the interfaces' declaration order.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Extensions
{
	public enum IDataXMethod
	{
		DataChanged = 0,
	}

	public enum IMouseXMethod
	{
		OnMouseDown = 0,
		OnMouseUp = 1,
		OnMouseMove = 2,
	}
}
