using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Design
{
	public partial class EldevexDescriptionBaseAttribute : System.ComponentModel.DescriptionAttribute
	{
		public virtual System.Collections.Specialized.StringDictionary Dictionary { get; set; }
		internal EldevexDescriptionBaseAttribute(string p0) { throw new NotImplementedException(); }
		internal EldevexDescriptionBaseAttribute() { throw new NotImplementedException(); }
	}
}
