/*
 * Hit-tests a point, passing text back by reference, and reports whether the tester is active.
 */
using System.Drawing;

namespace SysaVo.ChartFX
{
	internal interface IHitTester
	{
		bool HitTest2(Point point, ref string text);

		bool IsActive();
	}
}
