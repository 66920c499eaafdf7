/*
 * A plain struct with no behaviour, copied on assignment, that carries an adornment's host,
 * colours, offset, border, back adornment and rectangle, and two skip switches.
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
	public struct AdornmentInfo
	{
		internal IAdornmentHost host;
		internal Color clrBack;
		internal Color clrExternal;
		internal Point ptOffset;
		internal ToolBorder toolBorder;
		internal IAdornment adornmentBack;
		internal Rectangle rBack;
		internal bool bNoBack;
		internal bool bNoAdornment;
		internal int nParam;
	}
}
