using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Borders
{
	public enum ImageBorderType
	{
		/// <summary>A plain bevelled frame.</summary>
		Default = 0,
		/// <summary>A wider bevelled frame with a drag grip on the top band and a size grip in
		/// the lower right corner.</summary>
		DragBeveled = 1,
	}
}
