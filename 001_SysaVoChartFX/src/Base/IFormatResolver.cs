/*
 * Turns a type and a format string into a resolved format string; features is passed by ref, so an
 * implementer can change it.
 */
using System;

namespace SysaVo.ChartFX.Base
{
	internal interface IFormatResolver
	{
		string ResolveFormat(Type type, string format, ref ChartFeatures features);
	}
}
