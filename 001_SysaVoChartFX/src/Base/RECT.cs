using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	public partial struct RECT
	{
		internal int left;
		internal int top;
		internal int right;
		internal int bottom;
		internal bool Contains(Point p0) { throw new NotImplementedException(); }
		internal int Width;
		internal int Height;
		internal bool IsEmpty() { throw new NotImplementedException(); }
		internal void InflateRectangle(ref Rectangle p0) { throw new NotImplementedException(); }
		internal void DeflateRectangle(ref Rectangle p0, bool p1, bool p2) { throw new NotImplementedException(); }
		internal void DeflateRectangle(ref Rectangle p0) { throw new NotImplementedException(); }
		internal RECT(int p0, int p1, int p2, int p3) { throw new NotImplementedException(); }
		public static implicit operator RECT(Rectangle r) { throw new NotImplementedException(); }
		public static implicit operator Rectangle(RECT r) { throw new NotImplementedException(); }
	}
}
