using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// The property change sets the engine sends as a whole; AxisModel is what new data
	/// changes (scales, labels, legends and layout).
	/// </summary>
	internal partial class ChartProp
	{
		internal SetPropFlag AxisModel = SetPropFlag.DataProp | SetPropFlag.AxisProp | SetPropFlag.Labels | SetPropFlag.Legend | SetPropFlag.Layout | SetPropFlag.SetMarginsMask;
	}
}
