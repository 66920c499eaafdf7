using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal sealed partial class SeriesData
	{
		// The arrays the data binding fills after opening the matching channel.
		internal IDataArrayEx DataArray { get { return Values2; } }
		internal IDataArrayEx DataArrayEx { get { return XValues2; } }
		internal IDataArrayEx DataYEx { get { return IniValues2; } }

		/// <summary>
		/// The highest item number a legend row can show; its text sets the width of the number
		/// column.
		/// </summary>
		internal int aqb { get { return Math.Max(SeriesCount, PointCount); } }

		internal int aqc { get { return SeriesCount; } }
	}
}
