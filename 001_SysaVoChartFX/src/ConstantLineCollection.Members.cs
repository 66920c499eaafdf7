using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public sealed partial class ConstantLineCollection
	{
		/// <summary>
		/// Each line is drawn in one of the two passes; the front pass is tested first because
		/// it lies on top.
		/// </summary>
		internal IUIObject RI(MarkerPaint paint)
		{
			IUIObject obj = DetectHit(paint, true);
			if (obj == null)
				obj = DetectHit(paint, false);
			return obj;
		}
	}
}
