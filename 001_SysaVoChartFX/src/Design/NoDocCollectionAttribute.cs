/*
 * Marker attribute for properties; it carries no data.
 */
using System;

namespace SysaVo.ChartFX.Design
{
	[AttributeUsage(AttributeTargets.Property)]
	public sealed class NoDocCollectionAttribute : Attribute
	{
		public NoDocCollectionAttribute()
		{
		}
	}
}
