/*
 * Static helpers with two jobs. One builds a path or file URL for a file in the "bin" folder of an
 * install directory, which it reads from the registry. The other cuts out the text between a
 * marker string and an end character.
 */
using System;
using System.IO;
using Microsoft.Win32;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Design
{
	internal struct DesignHelper
	{
		internal const double MaxDouble = double.MaxValue;

		public static string GetInstallFilePath(string fileName, bool asUrl)
		{
			RegistryKey key = Registry.LocalMachine.OpenSubKey(ChartInfo.RegistryPath);
			if (key == null)
				return string.Empty;

			object pathValue = key.GetValue("PathName");
			string result = fileName;
			if (pathValue is string)
			{
				result = (string)pathValue;
				if (result.Length != 0)
				{
					string filePath = Path.Combine(Path.Combine(result, "bin"), fileName);
					if (asUrl)
						result = "file:///" + filePath.Replace("\\", "/");
					else
						result = filePath;
				}
			}
			key.Close();
			return result;
		}

		/// <summary>
		/// Example: text "a=b;c", start "a=", end ';' gives "b". A null start searches from
		/// position 0, a start not found gives an empty string, and with no end character the
		/// result runs to the end of the text.
		/// </summary>
		internal static string ExtractBetween(string text, string start, char end)
		{
			int startIndex;
			if (start == null)
				startIndex = 0;
			else
			{
				startIndex = text.IndexOf(start);
				if (startIndex == -1)
					return string.Empty;
				startIndex += start.Length;
			}

			int endIndex = text.IndexOf(end, startIndex);
			if (endIndex == -1)
				return text.Substring(startIndex);
			return text.Substring(startIndex, endIndex - startIndex);
		}
	}
}
