using System.Drawing;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// How a command drop-down paints its item.
	/// </summary>
	internal class CommandPaint
	{
		internal Brush brushBack;

		internal CommandPaint()
		{
		}
	}
}
