using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal partial class GraphStd
	{
		internal void ComputeCharts(object p0, LayoutFlag p1) { throw new NotImplementedException(); }
		internal void ComputePage(IGraphicsEx p0, ref Rectangle p1, PaintBar p2, out LayoutFlag p3, out LayoutFlag p4) { throw new NotImplementedException(); }
		internal void DrawPageFromRatio(IGraphicsEx p0, ref Rectangle p1, PaintBar p2, LayoutFlag p3) { throw new NotImplementedException(); }
	}
}
