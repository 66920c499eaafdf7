/*
 * Exposes HighlightManager internally as CurrentHighlight; reads and writes pass straight through
 * to it.
 */
using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public partial class HighlightToolSettings
	{
		internal IHighlightManager CurrentHighlight
		{
			get { return HighlightManager; }
			set { HighlightManager = value; }
		}
	}
}
