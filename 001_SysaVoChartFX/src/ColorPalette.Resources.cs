using System;
using System.IO;

namespace SysaVo.ChartFX
{
	internal sealed partial class ColorPalette
	{
		/// <summary>
		/// The palettes shipped in the library: embedded files named
		/// SysaVo.ChartFX.Palettes.&lt;name&gt;.pal. Null when there is no such palette.
		/// </summary>
		private static byte[] ReadEmbeddedPalette(string sResource)
		{
			using (Stream stream = typeof(ColorPalette).Assembly.GetManifestResourceStream("SysaVo.ChartFX.Palettes." + sResource))
			{
				if (stream == null)
					return null;
				byte[] data = new byte[stream.Length];
				int read = 0;
				while (read < data.Length)
				{
					int n = stream.Read(data, read, data.Length - read);
					if (n == 0)
						break;
					read += n;
				}
				return data;
			}
		}
	}
}
