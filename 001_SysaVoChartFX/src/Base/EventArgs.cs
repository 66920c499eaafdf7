using System;
using System.Drawing;
using System.Windows.Forms;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// What is highlighted: the mode, the series and point, and the attributes object.
	/// </summary>
	public class HighlightEventArgs : EventArgs
	{
		public HighlightEventArgs()
		{
		}

		public HighlightEventArgs(HighlightModes mode, int series, int point)
		{
			Mode = mode;
			Series = series;
			Point = point;
		}

		public HighlightModes Mode { get; set; }
		public int Series { get; set; }
		public int Point { get; set; }
		public object Attributes { get; set; }
	}

	/// <summary>
	/// A command on its way from a menu, toolbar or key to its handler.
	/// </summary>
	public class CommandsEventArgs : EventArgs
	{
		internal int nID;
		internal int nID2;
		internal bool bContinue;
		internal IUIObject objExtra;
		internal CommandEventNotify nNotify;
		internal Size size;

		internal CommandsEventArgs(int nID, int nID2)
		{
			this.nID = nID;
			this.nID2 = nID2;
		}

		internal CommandsEventArgs(object extra, int nID, int nID2, int x, int y) : this(nID, nID2)
		{
			objExtra = extra as IUIObject;
		}
	}

	/// <summary>
	/// Owner-draw of a command item: SubIndex is the item of a list, Index the command.
	/// </summary>
	public class DrawItemCmdEventArgs : EventArgs
	{
		internal Graphics Graphics;
		internal Font Font;
		internal Rectangle Bounds;
		internal int SubIndex;
		internal DrawItemState State;
		internal CommandID Index;
		internal int Param;

		internal DrawItemCmdEventArgs(Graphics g, Font font, Rectangle bounds, int subIndex, DrawItemState state, int index, int param)
		{
			Graphics = g;
			Font = font;
			Bounds = bounds;
			SubIndex = subIndex;
			State = state;
			Index = (CommandID)index;
			Param = param;
		}
	}

	/// <summary>
	/// Owner-measure of a command item; the handler sets ItemWidth and ItemHeight.
	/// </summary>
	public class MeasureItemCmdEventArgs : EventArgs
	{
		internal Graphics Graphics;
		internal Font Font;
		internal CommandID Index;
		internal int ItemWidth;
		internal int ItemHeight;

		internal MeasureItemCmdEventArgs(Graphics g, Font font, int index, int param)
		{
			Graphics = g;
			Font = font;
			Index = (CommandID)index;
		}
	}

	/// <summary>
	/// One layout pass of the frame's bars: the rectangle left for the next bar, and the
	/// rectangles the bars report back.
	/// </summary>
	public class BarLayoutEventArgs : EventArgs
	{
		/// <summary>A bar keeps the size it has instead of its docked size (drawing into a new bitmap).</summary>
		internal const LayoutFlag SizeForced = LayoutFlag.NewBitmap;
		/// <summary>Bars are measured but not moved.</summary>
		internal const LayoutFlag DontLayout = LayoutFlag.NoUpdate;

		internal IAdornment m_adornment;
		internal IAdornmentHost m_host;
		internal IGraphicsEx m_gx;
		internal LayoutFlag m_flags;
		internal Rectangle m_rect;
		internal Rectangle m_rectBack;
		internal Rectangle m_rectDraw;
		internal Rectangle m_rectLastBar;
		internal Rectangle m_rectLastBarClient;
		internal bool m_bFixDraw;
		internal bool m_bCalcDraw;

		internal BarLayoutEventArgs(IAdornment adornment, IAdornmentHost host, ref Rectangle r, IGraphicsEx gx, LayoutFlag flags)
		{
			m_adornment = adornment;
			m_host = host;
			m_gx = gx;
			m_flags = flags;
			m_rect = r;
			m_rectBack = r;
			m_rectDraw = r;
			m_bFixDraw = true;
			m_bCalcDraw = true;
		}
	}

	/// <summary>
	/// Lets an extension create the object of a type that the persistence layer reads.
	/// </summary>
	public class CreateSerializedObjectEventArgs : EventArgs
	{
		internal Type Type;
		internal object Object;

		internal CreateSerializedObjectEventArgs(Type type)
		{
			Type = type;
		}
	}
}
