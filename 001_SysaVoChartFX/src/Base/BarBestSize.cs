using System.Drawing;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// The argument of BarEvent.BestSize: the space there is, and the size the bar asks for.
	/// </summary>
	internal class BarBestSize
	{
		internal Size sizeAvail;
		internal IGraphicsEx gx;
		internal bool bPrint;
		internal Docked nDockPos;
		internal Docked nCurrDockPos;
		internal Size size;
	}
}
