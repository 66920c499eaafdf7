using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	internal partial class DataEditor : IBarClient
	{
		public void Invalidate() { throw new NotImplementedException(); }
		internal bool beb;
		internal int ScrollPosition;
		internal DataEditor() { throw new NotImplementedException(); }
		public Docked Docked { get; set; }
		public bool AutoSize { get; set; }
		public int BarEvent(BarEvent be, object arg) { throw new NotImplementedException(); }
		public bool PaintClient(PaintBar fl, ref PaintInfo pi) { throw new NotImplementedException(); }
		public bool ShowToolTips() { throw new NotImplementedException(); }
		public bool GetToolTipText(Point pt, ref string stText) { throw new NotImplementedException(); }
		public object HitTest(bool bMoving, int xTest, int yTest, ref object oConfig, ref HitType htReturn) { throw new NotImplementedException(); }
		public void GetCompactDisplay(IGraphicsEx gx, Docked wDockPos, ref Rectangle rect, ref Size sizeBorder, ref Size sizeTitle) { throw new NotImplementedException(); }
		public int Width { get; set; }
		public int Height { get; set; }
		public bool Visible { get; set; }
		public IBarImpl Bar { get; }
		public Color BackColor { get; set; }
		internal void L4(int nSeries, int nPoint) { throw new NotImplementedException(); }
	}
}
