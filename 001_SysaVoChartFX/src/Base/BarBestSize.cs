using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	internal partial class BarBestSize
	{
		internal Size sizeAvail;
		internal IGraphicsEx gx;
		internal bool bPrint;
		internal Docked nDockPos;
		internal Docked nCurrDockPos;
		internal Size size;
	}
}
