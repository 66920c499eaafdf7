using System;
using System.Drawing;
using System.Globalization;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	internal sealed partial class ChartLicense
	{
		/// <summary>
		/// True while the licence is marked invalid or past its expiry: the chart then answers a
		/// click with the upgrade notice instead of the click.
		/// </summary>
		internal bool R0()
		{
			return IsInvalidated() || (Features & ChartFeatures.Invalid) != 0 || IsExpired;
		}

		/// <summary>The serial number as the watermark shows it.</summary>
		internal string R4()
		{
			return Serial.ToString(CultureInfo.InvariantCulture);
		}
	}
}
