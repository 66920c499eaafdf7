using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public abstract partial class AxisBase
	{
		internal void GetLayoutMetrics(IGraphicsEx gx, bool bGantt, Rectangle[] margins, SetPropFlag spf, out LayoutMetrics metrics) { throw new NotImplementedException(); }
		internal LabelList MeasureLabels(IGraphicsEx gx, bool fAll, out Size sizeText, out int nAngle) { throw new NotImplementedException(); }
	}
}
