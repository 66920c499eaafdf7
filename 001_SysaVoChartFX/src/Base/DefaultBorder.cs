using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	internal partial class DefaultBorder : IAdornment
	{
		internal DefaultBorder() { throw new NotImplementedException(); }
		public void Draw(Graphics g, Rectangle rect, Color color) { throw new NotImplementedException(); }
		public AdornmentFlags Draw(AdornmentItem item, IGraphicsEx gfxs, ref Rectangle bound, ref AdornmentInfo adornInfo, ref PaintInfo paintInfo) { throw new NotImplementedException(); }
		public void RecalcLayout(AdornmentItem item, ref Rectangle bound, ref Rectangle clip, int space) { throw new NotImplementedException(); }
		public void Dispose() { throw new NotImplementedException(); }
		public IAdornmentHost Host { get; set; }
		public AdornmentFlags Flags { get; }
		public void GetInternalOffset(IAdornment adorn, InternalBorder border, out int xOffset, out int yOffset) { throw new NotImplementedException(); }
		public Color Color { get; set; }
	}
}
