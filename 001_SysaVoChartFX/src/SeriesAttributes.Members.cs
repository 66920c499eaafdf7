using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public partial class SeriesAttributes
	{
		/// <summary>
		/// The series' place in the collection: its series index.
		/// </summary>
		internal int yz
		{
			get { return SeriesIndex; }
			set { SeriesIndex = value; }
		}

		/// <summary>
		/// Writes the values this series overrides into attributes; false when it overrides none.
		/// </summary>
		internal bool DL(AttributesBase attributes)
		{
			return ApplyToBase(attributes);
		}
	}
}
