/*
 * Declares the handler signatures for command events and for drawing and measuring owner-drawn
 * command items, each taking the sender and its event arguments.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	public delegate void CommandEventHandler(object sender, CommandsEventArgs e);

	public delegate void DrawItemCmdEventHandler(object sender, DrawItemCmdEventArgs e);

	public delegate void MeasureItemCmdEventHandler(object sender, MeasureItemCmdEventArgs e);
}
