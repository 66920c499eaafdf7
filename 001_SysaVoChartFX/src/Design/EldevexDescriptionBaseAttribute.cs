using System.Collections.Specialized;
using System.ComponentModel;

namespace SysaVo.ChartFX.Design
{
	/// <summary>
	/// A description given by key: the text is looked up in Dictionary, and the key itself is
	/// shown when the dictionary does not hold it.
	/// </summary>
	public abstract class EldevexDescriptionBaseAttribute : DescriptionAttribute
	{
		protected EldevexDescriptionBaseAttribute()
		{
		}

		protected EldevexDescriptionBaseAttribute(string key) : base(key)
		{
		}

		public abstract StringDictionary Dictionary { get; set; }

		public override string Description
		{
			get
			{
				string key = DescriptionValue;
				StringDictionary dictionary = Dictionary;
				if (dictionary != null && key != null && dictionary.ContainsKey(key))
					return dictionary[key];
				return key;
			}
		}
	}
}
