using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	public partial class PercLabelInfo
	{
		internal System.Text.StringBuilder m_sb;
		internal string m_sFormat;
		internal LabelList m_pLabel;
		internal int m_nLabelCount;
		internal Size m_szSizeLabel;
		internal PercLabelInfo() { throw new NotImplementedException(); }
	}
}
