using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	public partial class HighlightEventArgs : EventArgs
	{
		internal HighlightModes Mode;
		internal int Series;
		internal int Point;
		internal object Attributes;
		internal HighlightEventArgs() { throw new NotImplementedException(); }
		internal HighlightEventArgs(HighlightModes p0, int p1, int p2) { throw new NotImplementedException(); }
	}

	public partial class CommandsEventArgs : EventArgs
	{
		internal int nID;
		internal int nID2;
		internal bool bContinue;
		internal IUIObject objExtra;
		internal CommandEventNotify nNotify;
		internal Size size;
		internal CommandsEventArgs(int p0, int p1) { throw new NotImplementedException(); }
		internal CommandsEventArgs(object p0, int p1, int p2, int p3, int p4) { throw new NotImplementedException(); }
	}

	public partial class DrawItemCmdEventArgs : EventArgs
	{
		internal Rectangle Bounds;
		internal int SubIndex;
		internal DrawItemState State;
		internal int Param;
		internal Graphics Graphics;
		internal CommandID Index;
		internal DrawItemCmdEventArgs(Graphics p0, Font p1, Rectangle p2, int p3, DrawItemState p4, int p5, int p6) { throw new NotImplementedException(); }
	}

	public partial class MeasureItemCmdEventArgs : EventArgs
	{
		internal CommandID Index;
		internal int ItemWidth;
		internal int ItemHeight;
		internal MeasureItemCmdEventArgs(Graphics p0, Font p1, int p2, int p3) { throw new NotImplementedException(); }
	}

	public partial class BarLayoutEventArgs : EventArgs
	{
		internal int m_flags;
		internal static int SizeForced;
		internal Rectangle m_rectLastBar;
		internal static int DontLayout;
		internal Rectangle m_rectLastBarClient;
		internal Rectangle m_rectBack;
		internal bool m_bFixDraw;
		internal bool m_bCalcDraw;
		internal Rectangle m_rectDraw;
		internal Rectangle m_rect;
		internal BarLayoutEventArgs(IAdornment p0, IAdornmentHost p1, ref Rectangle p2, IGraphicsEx p3, LayoutFlag p4) { throw new NotImplementedException(); }
	}

	public partial class CreateSerializedObjectEventArgs : EventArgs
	{
		internal Type Type;
		internal object Object;
		internal CreateSerializedObjectEventArgs(Type p0) { throw new NotImplementedException(); }
	}
}
