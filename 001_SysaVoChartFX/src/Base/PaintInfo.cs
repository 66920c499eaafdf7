/*
 * Bundles the graphics wrapper, the adornment data, the client, main and working rectangles, and
 * the paint pass. IBar.Paint, IBarClient.PaintClient and IAdornment.Draw receive it by ref.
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
	public struct PaintInfo
	{
		internal IGraphicsEx gx;
		internal AdornmentInfo adornmentInfo;
		internal Rectangle rClient;
		internal Rectangle rMain;
		internal Rectangle rAll;
		internal Rectangle r;
		internal IAdornment adornment;
		internal PaintBar paintBar;
		internal IAdornment adornmentBack;
	}
}
