using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal sealed partial class SeriesData
	{
		internal IDataArrayEx DataArray { get { throw new NotImplementedException(); } }
		internal IDataArrayEx DataArrayEx { get { throw new NotImplementedException(); } }
		internal IDataArrayEx DataYEx { get { throw new NotImplementedException(); } }
		internal string aqb { get { throw new NotImplementedException(); } }
		internal int aqc { get { throw new NotImplementedException(); } }
	}
}
