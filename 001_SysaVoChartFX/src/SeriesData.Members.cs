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

		/// <summary>The caption of the point axis, as a values legend heads its items.</summary>
		internal string aqb
		{
			get
			{
				Title title = Chart.adb.title;
				if (title != null && title.Text != null && title.Text.Length != 0)
					return title.Text;
				return Chart.GetResourceString("XAxis");
			}
		}

		internal int aqc { get { return SeriesCount; } }
	}
}
