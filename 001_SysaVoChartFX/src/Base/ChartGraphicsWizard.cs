using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	internal partial class ChartGraphicsWizard : IGraphicsWizard
	{
		internal ChartGraphicsWizard() { throw new NotImplementedException(); }
		public Graphics GetBitmap(object p0, int p1, int p2) { throw new NotImplementedException(); }
		public Bitmap GetCanvas(bool p0) { throw new NotImplementedException(); }
		public void Dispose() { throw new NotImplementedException(); }
	}
}
