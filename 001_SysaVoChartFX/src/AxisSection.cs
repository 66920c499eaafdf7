using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public partial class AxisSection : AxisSectionBase
	{
		internal double To;
		internal double From;
		internal Color BackColor;
		internal FontStyle FontStyle;
		internal AxisBase parentAxis;
		internal AxisSection() { throw new NotImplementedException(); }
	}
}
