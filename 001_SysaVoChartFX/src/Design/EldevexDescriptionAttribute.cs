using System;
using System.Collections.Specialized;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Design
{
	/// <summary>
	/// Sets the description that will be displayed by visual designers that support description display.
	/// </summary>
	/// <remarks>
	/// <para>
	/// You typically apply a description attribute to properties to provide users
	/// with information about the characteristics of the member, how to use it, how it relates
	/// to other members, etc.
	/// </para>
	/// </remarks>
	[AttributeUsage(AttributeTargets.Property)]
	public class EldevexDescriptionAttribute : EldevexDescriptionBaseAttribute
	{
		/// <summary>
		/// Static, so every instance of this attribute shares one dictionary, and setting it
		/// through any instance changes it for all.
		/// </summary>
		private static StringDictionary m_dictionary;

		/// <summary>
		/// Creates a new <see cref="EldevexDescriptionAttribute"/> instance.
		/// </summary>
		/// <param name="s">The description text.</param>
		public EldevexDescriptionAttribute(string s) : base(s)
		{
		}

		/// <summary>
		/// Sets or gets the dictionary shared by all instances of this attribute.
		/// </summary>
		public override StringDictionary Dictionary
		{
			get
			{
				return m_dictionary;
			}
			set
			{
				m_dictionary = value;
			}
		}
	}
}
