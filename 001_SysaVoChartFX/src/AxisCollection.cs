using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal partial class AxisCollection
	{
		internal Axis KB(short p0) { throw new NotImplementedException(); }
		internal void K2(bool p0) { throw new NotImplementedException(); }
		internal void K1() { throw new NotImplementedException(); }
		internal void K6() { throw new NotImplementedException(); }
		internal IUIObject KA(MarkerPaint p0, Rectangle[] p1, int p2, int p3, ref object p4) { throw new NotImplementedException(); }
		internal void K8(SetPropFlag p0, ref Rectangle p1, IGraphicsEx p2) { throw new NotImplementedException(); }
		internal void K7() { throw new NotImplementedException(); }
		[System.Runtime.CompilerServices.IndexerName("Axes")]
		internal Axis this[int p0] { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
		public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
		internal void SuspendUpdate() { throw new NotImplementedException(); }
		internal void ResumeUpdate() { throw new NotImplementedException(); }
		internal void Recalculate() { throw new NotImplementedException(); }
		internal Axis Item(int p0) { throw new NotImplementedException(); }
		internal AxisBase Category(int p0) { throw new NotImplementedException(); }
	}
}
