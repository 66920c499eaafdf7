using System.Drawing;
using System.Text;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// What the percentage labels of a pie or pyramid are built from.
	/// </summary>
	public class PercLabelInfo
	{
		internal StringBuilder m_sb;
		internal string m_sFormat;
		internal LabelList m_pLabel;
		internal int m_nLabelCount;
		internal Size m_szSizeLabel;

		internal PercLabelInfo()
		{
		}
	}
}
