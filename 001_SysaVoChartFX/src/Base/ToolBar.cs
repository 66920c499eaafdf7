using System;
using System.Drawing;

namespace SysaVo.ChartFX.Base
{
	internal partial class ToolBar : IBarClient, IToolBar
	{
		internal bool ShowImages;
		internal CommandBar Commands;

		internal ToolBar() { throw new NotImplementedException(); }

		void IToolBar.Init(int[] commandIds) { throw new NotImplementedException(); }

		public Docked Docked { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
		public bool AutoSize { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
		public int BarEvent(BarEvent be, object arg) { throw new NotImplementedException(); }
		public bool PaintClient(PaintBar fl, ref PaintInfo pi) { throw new NotImplementedException(); }
		public bool ShowToolTips() { throw new NotImplementedException(); }
		public bool GetToolTipText(Point pt, ref string stText) { throw new NotImplementedException(); }
		public object HitTest(bool bMoving, int xTest, int yTest, ref object oConfig, ref HitType htReturn) { throw new NotImplementedException(); }
		public void GetCompactDisplay(IGraphicsEx gx, Docked wDockPos, ref Rectangle rect, ref Size sizeBorder, ref Size sizeTitle) { throw new NotImplementedException(); }
		public int Width { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
		public int Height { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
		public bool Visible { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
		public void Invalidate() { throw new NotImplementedException(); }
		public IBarImpl Bar { get { throw new NotImplementedException(); } }
		public Color BackColor { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
	}
}
