/*
 * Declares the handler signature for highlight events: the sending object and its
 * HighlightEventArgs.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public delegate void HighlightEventHandler(object sender, HighlightEventArgs e);
}
