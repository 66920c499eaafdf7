/*
 * A pair of integer X and Y coordinates, shown as "X,Y" in the current culture.
 */
namespace SysaVo.ChartFX
{
	using System.Globalization;

	internal struct IntPoint
	{
		public int X;
		public int Y;

		public IntPoint(int xValue, int yValue)
		{
			X = xValue;
			Y = yValue;
		}

		public override string ToString()
		{
			return string.Format(CultureInfo.CurrentCulture, "{0},{1}", X, Y);
		}
	}
}
