/*
 * Shows the chart's values as a grid bar docked at the bottom and lets the user edit them in
 * place. PaintClient stores the client rectangle, which GetCell, GetCellRectangle and HitTest use
 * to map mouse positions to cells, so hits need a prior paint. A left click on a value cell opens
 * a TextBox over it. Enter or loss of focus commits the text through SetValue, while Escape, a
 * cancel, hiding the bar, or a refresh or layout event drops it. L4 either repaints one cell after
 * a value change or grows the row count and asks for a new layout.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// The data grid bar: a header row with the point numbers, then one row per series with its
	/// values, starting at the point ScrollPosition. A click on a value opens an in-place editor;
	/// the edited value goes through the chart's DataChangedByUser (a handler may veto it) into
	/// the chart's values.
	/// </summary>
	internal partial class DataEditor : IBarClient, IBarClientMouse
	{
		/// <summary>
		/// The header column is 64 pixels wide and each value cell 60. The best size counts at most
		/// 8 series rows.
		/// </summary>
		private const int cHeaderWidth = 64;
		private const int cCellWidth = 60;
		private const int cMaxRows = 8;

		private IBarImpl m_bar;
		private ChartCore m_chart;
		private Color m_backColor = Color.Empty;
		/// <summary>
		/// This is the client rectangle of the last paint. It is empty before the first paint, so
		/// GetCell finds no cell until then.
		/// </summary>
		private Rectangle m_rClient;
		private TextBox m_edit;
		/// <summary>
		/// These hold the cell of the open editor, which is read back when it commits.
		/// </summary>
		private int m_editSeries;
		private int m_editPoint;

		/// <summary>The grid follows the chart's scroll position (ChartDisplayInfo.SetScrollPosition).</summary>
		internal bool beb;
		/// <summary>The first point shown.</summary>
		internal int ScrollPosition;

		internal DataEditor()
		{
			beb = true;
		}

		#region IBarClient

		public Docked Docked
		{
			get { return ((IBarClient) m_bar).Docked; }
			set { ((IBarClient) m_bar).Docked = value; }
		}

		public bool AutoSize
		{
			get { return ((IBarClient) m_bar).AutoSize; }
			set { ((IBarClient) m_bar).AutoSize = value; }
		}

		public int Width
		{
			get { return ((IBarClient) m_bar).Width; }
			set { ((IBarClient) m_bar).Width = value; }
		}

		public int Height
		{
			get { return ((IBarClient) m_bar).Height; }
			set { ((IBarClient) m_bar).Height = value; }
		}

		public bool Visible
		{
			get { return ((IBarClient) m_bar).Visible; }
			set { ((IBarClient) m_bar).Visible = value; }
		}

		public IBarImpl Bar
		{
			get { return m_bar; }
		}

		public Color BackColor
		{
			get { return m_backColor.IsEmpty ? SystemColors.Window : m_backColor; }
			set { m_backColor = value; Invalidate(); }
		}

		public void Invalidate()
		{
			if (m_bar != null)
				((IBarClient) m_bar).Invalidate();
		}

		public int BarEvent(BarEvent be, object arg)
		{
			switch (be)
			{
				// The bar arrives with the Create event. It is docked at the bottom, sized
				// automatically and given a raised border.
				case Base.BarEvent.Create:
					m_bar = (IBarImpl) arg;
					((IBarClient) m_bar).Docked = Docked.Bottom;
					((IBarClient) m_bar).AutoSize = true;
					m_bar.ToolBorder = ToolBorder.Raised;
					break;
				case Base.BarEvent.AddToFrame:
					// The chart is null when the frame's ambient is not a ChartCore. In that case
					// the grid is empty and SetValue stores nothing.
					m_chart = ((IFrame) arg).Ambient as ChartCore;
					break;
				case Base.BarEvent.BestSize:
				{
					BarBestSize bbs = (BarBestSize) arg;
					// For example, 3 series with font height 13 give a row height of 17, 4 rows
					// and 69 pixels; 10 points give 64 + 600 + 1 = 665 pixels.
					int nRows = Math.Min(SeriesCount, cMaxRows) + 1;
					int cy = nRows * RowHeight + 1;
					int cx = cHeaderWidth + Math.Max(1, PointCount) * cCellWidth + 1;
					// A horizontal bar takes the whole width, a vertical one the whole height;
					// neither takes more than half of the room there is.
					if ((bbs.nDockPos & Docked.Vert) != 0)
						bbs.size = new Size(Math.Min(cx, bbs.sizeAvail.Width / 2), bbs.sizeAvail.Height);
					else
						bbs.size = new Size(bbs.sizeAvail.Width, Math.Min(cy, bbs.sizeAvail.Height / 2));
					break;
				}
				case Base.BarEvent.Refresh:
				case Base.BarEvent.UpdateLayout:
				case Base.BarEvent.SizeChanged:
					// A layout change can move cells, so an open editor is dropped without
					// committing before the repaint.
					CancelEdit();
					Invalidate();
					break;
				case Base.BarEvent.VisibleChanged:
					if (!(bool) arg)
						CancelEdit();
					break;
			}
			return 0;
		}

		public bool PaintClient(PaintBar fl, ref PaintInfo pi)
		{
			m_rClient = pi.rClient;
			Graphics g = pi.gx.Graphics;
			Font font = Font;
			CultureInfo ci = Culture;
			int nSeries = SeriesCount;
			int nPoints = PointCount;
			int cy = RowHeight;
			// The count of series rows shown is reset on each paint and capped at cMaxRows. L4
			// compares against it.
			m_nRowsShown = Math.Min(nSeries, cMaxRows);

			using (SolidBrush back = new SolidBrush(BackColor))
				g.FillRectangle(back, m_rClient);

			StringFormat sf = new StringFormat(StringFormatFlags.NoWrap);
			sf.LineAlignment = StringAlignment.Center;
			sf.Trimming = StringTrimming.EllipsisCharacter;
			using (SolidBrush header = new SolidBrush(SystemColors.Control))
			using (SolidBrush text = new SolidBrush(SystemColors.WindowText))
			using (Pen grid = new Pen(SystemColors.ControlDark))
			{
				g.FillRectangle(header, m_rClient.X, m_rClient.Y, m_rClient.Width, cy);
				g.FillRectangle(header, m_rClient.X, m_rClient.Y, cHeaderWidth, m_rClient.Height);

				sf.Alignment = StringAlignment.Center;
				int x = m_rClient.X + cHeaderWidth;
				// Point numbers are 1-based and start at ScrollPosition. Columns stop at the right
				// edge.
				for (int p = ScrollPosition; p < nPoints && x < m_rClient.Right; p++, x += cCellWidth)
					g.DrawString((p + 1).ToString(ci), font, text, new Rectangle(x, m_rClient.Y, cCellWidth, cy), sf);

				int y = m_rClient.Y + cy;
				// Rows are drawn for every series down to the bottom edge, not only for the first
				// cMaxRows.
				for (int s = 0; s < nSeries && y < m_rClient.Bottom; s++, y += cy)
				{
					sf.Alignment = StringAlignment.Near;
					g.DrawString(SeriesName(s), font, text, new Rectangle(m_rClient.X + 2, y, cHeaderWidth - 2, cy), sf);
					sf.Alignment = StringAlignment.Far;
					x = m_rClient.X + cHeaderWidth;
					for (int p = ScrollPosition; p < nPoints && x < m_rClient.Right; p++, x += cCellWidth)
						g.DrawString(GetText(s, p), font, text, new Rectangle(x, y, cCellWidth - 2, cy), sf);
				}

				// Grid lines cover the whole client area, including the space past the last point
				// or series.
				for (x = m_rClient.X + cHeaderWidth; x < m_rClient.Right; x += cCellWidth)
					g.DrawLine(grid, x, m_rClient.Y, x, m_rClient.Bottom);
				for (y = m_rClient.Y + cy; y < m_rClient.Bottom; y += cy)
					g.DrawLine(grid, m_rClient.X, y, m_rClient.Right, y);
			}
			sf.Dispose();
			return true;
		}

		public bool ShowToolTips()
		{
			return false;
		}

		public bool GetToolTipText(Point pt, ref string stText)
		{
			return false;
		}

		/// <summary>
		/// A value cell answers as a data point with Point(series, point) in oConfig, the form
		/// MouseEventArgsX reads Series and Point from.
		/// </summary>
		public object HitTest(bool bMoving, int xTest, int yTest, ref object oConfig, ref HitType htReturn)
		{
			int nSeries, nPoint;
			htReturn = HitType.None;
			if (GetCell(xTest, yTest, out nSeries, out nPoint))
			{
				oConfig = new Point(nSeries, nPoint);
				htReturn = HitType.DataPoint;
			}
			return this;
		}

		public void GetCompactDisplay(IGraphicsEx gx, Docked wDockPos, ref Rectangle rect, ref Size sizeBorder, ref Size sizeTitle)
		{
		}

		#endregion

		#region IBarClientMouse

		bool IBarClientMouse.OnMouseDown(MouseEventArgs mea)
		{
			int nSeries, nPoint;
			// Only a left click on a value cell opens the editor and consumes the event.
			if (mea.Button != MouseButtons.Left || !GetCell(mea.X, mea.Y, out nSeries, out nPoint))
				return false;
			BeginEdit(nSeries, nPoint);
			return true;
		}

		bool IBarClientMouse.OnMouseMove(MouseEventArgs mea)
		{
			return false;
		}

		bool IBarClientMouse.OnMouseUp(MouseEventArgs mea)
		{
			return m_edit != null;
		}

		void IBarClientMouse.OnMouseLeave()
		{
		}

		void IBarClientMouse.OnMouseEnter()
		{
		}

		void IBarClientMouse.OnMouseHover()
		{
		}

		void IBarClientMouse.OnCancel()
		{
			CancelEdit();
		}

		#endregion

		/// <summary>
		/// A value of the chart changed (SeriesData.FitNewValue): its cell is repainted, and a new
		/// series below the shown rows makes the bar ask for its size again.
		/// </summary>
		internal void L4(int nSeries, int nPoint)
		{
			if (m_chart == null)
				return;
			// For example, with 2 rows shown, a value in series 2 raises the count to 3 and asks
			// the frame for a new layout instead of repainting one cell. Series from cMaxRows on
			// only repaint their own cell.
			if (nSeries >= m_nRowsShown && nSeries < cMaxRows)
			{
				m_nRowsShown = nSeries + 1;
				m_bar.RecalcFrameLayout(true);
				return;
			}
			// A point left of ScrollPosition or outside the client area gives an empty rectangle,
			// which repaints nothing.
			Rectangle r = GetCellRectangle(nSeries, nPoint);
			if (!r.IsEmpty)
				m_bar.InvalidateRect(r);
		}

		private int m_nRowsShown;

		/// <summary>
		/// Parses text in the chart's culture and stores it at (nSeries, nPoint), unless a
		/// DataChangedByUser handler sets Handled. Returns whether the value was stored.
		/// </summary>
		internal bool SetValue(int nSeries, int nPoint, string text)
		{
			double dValue;
			// The text may carry a sign, a decimal point, an exponent and group separators in the
			// chart's culture. Text that does not parse returns false before any event is raised.
			if (m_chart == null || !double.TryParse(text, NumberStyles.Float | NumberStyles.AllowThousands, Culture, out dValue))
				return false;

			// Handlers see the text as it was typed, not the parsed number.
			PointLabelEventArgs e = new PointLabelEventArgs(text, nSeries, nPoint, null);
			m_chart.OnDataChangedByUser(e);
			if (e.HandledFlag)
				return false;

			// The write sits between OpenData and CloseData on the values, with the other two
			// arguments Unchanged. OnSetProp with Data then reports the change to the chart.
			m_chart.OpenData(DataAccessMode.Values, (int) DataAccessMode.Unchanged, (int) DataAccessMode.Unchanged);
			((IDataArray) m_chart.abp.Values)[nSeries, nPoint] = dValue;
			m_chart.CloseData(DataAccessMode.Values);
			m_chart.OnSetProp(SetPropFlag.Data);
			Invalidate();
			return true;
		}

		internal string GetText(int nSeries, int nPoint)
		{
			SeriesData data = Data;
			// No data, or a cell past the series or point count, reads as empty.
			if (data == null || !data.Values.HasData || nSeries >= data.Series || nPoint >= data.Points)
				return string.Empty;
			double d = ((IDataArray) data.Values)[nSeries, nPoint];
			// six significant digits fit a cell; measured values carry many more
			return SeriesData.IsEmptyValue(d) ? string.Empty : d.ToString("G6", Culture);
		}

		internal bool GetCell(int x, int y, out int nSeries, out int nPoint)
		{
			// For example, with row height 17, a point 40 pixels below the client top gives (40 -
			// 17) / 17 = 1, which is series 1. Integer division rounds toward zero, so positions
			// just above or left of the value area would also give 0; the checks below exclude
			// them.
			nSeries = (y - m_rClient.Y - RowHeight) / RowHeight;
			nPoint = ScrollPosition + (x - m_rClient.X - cHeaderWidth) / cCellWidth;
			if (!m_rClient.Contains(x, y) || x < m_rClient.X + cHeaderWidth || y < m_rClient.Y + RowHeight)
				return false;
			// The edge checks leave both indexes non-negative, so only the upper bounds need
			// testing.
			return nSeries < SeriesCount && nPoint < PointCount;
		}

		private Rectangle GetCellRectangle(int nSeries, int nPoint)
		{
			// The row offset adds 1 for the header row, and the result is clipped to the client
			// area.
			if (nPoint < ScrollPosition)
				return Rectangle.Empty;
			Rectangle r = new Rectangle(m_rClient.X + cHeaderWidth + (nPoint - ScrollPosition) * cCellWidth,
				m_rClient.Y + (nSeries + 1) * RowHeight, cCellWidth, RowHeight);
			return Rectangle.Intersect(r, m_rClient);
		}

		private void BeginEdit(int nSeries, int nPoint)
		{
			// Any open editor is dropped without committing before the new one is placed.
			CancelEdit();
			Control host = m_bar.Control as Control;
			if (host == null)
				return;

			m_editSeries = nSeries;
			m_editPoint = nPoint;
			m_edit = new TextBox();
			m_edit.BorderStyle = BorderStyle.FixedSingle;
			m_edit.TextAlign = HorizontalAlignment.Right;
			m_edit.Font = Font;
			m_edit.Text = GetText(nSeries, nPoint);
			m_edit.Bounds = GetCellRectangle(nSeries, nPoint);
			m_edit.KeyDown += new KeyEventHandler(OnEditKeyDown);
			// Enter or loss of focus commits the text, and Escape drops it.
			m_edit.LostFocus += new EventHandler(OnEditLostFocus);
			host.Controls.Add(m_edit);
			m_edit.Focus();
			m_edit.SelectAll();
		}

		private void OnEditKeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Enter)
				EndEdit(true);
			else if (e.KeyCode == Keys.Escape)
				EndEdit(false);
		}

		private void OnEditLostFocus(object sender, EventArgs e)
		{
			EndEdit(true);
		}

		private void CancelEdit()
		{
			EndEdit(false);
		}

		/// <summary>
		/// The box is detached first, so that removing it (which moves the focus) cannot commit
		/// a second time.
		/// </summary>
		private void EndEdit(bool commit)
		{
			TextBox box = m_edit;
			if (box == null)
				return;
			m_edit = null;
			box.KeyDown -= new KeyEventHandler(OnEditKeyDown);
			box.LostFocus -= new EventHandler(OnEditLostFocus);
			if (commit)
				SetValue(m_editSeries, m_editPoint, box.Text);
			if (box.Parent != null)
				box.Parent.Controls.Remove(box);
			box.Dispose();
		}

		private SeriesData Data
		{
			get { return m_chart != null ? m_chart.abp : null; }
		}

		private int SeriesCount
		{
			get { SeriesData data = Data; return data != null ? data.Series : 0; }
		}

		private int PointCount
		{
			get { SeriesData data = Data; return data != null ? data.Points : 0; }
		}

		private CultureInfo Culture
		{
			get { return (m_chart != null && m_chart.acr != null) ? m_chart.acr : CultureInfo.CurrentCulture; }
		}

		private Font Font
		{
			get { return (m_bar != null && m_bar.MyFont != null) ? m_bar.MyFont : Control.DefaultFont; }
		}

		private int RowHeight
		{
			// The row height is the font height plus 4 pixels, so changing the bar font changes
			// the grid geometry and the hit tests.
			get { return Font.Height + 4; }
		}

		private string SeriesName(int nSeries)
		{
			LabelList labels = m_chart != null ? m_chart.SerLeg : null;
			// A non-empty legend label names the row; otherwise the 1-based series number does.
			if (labels != null && nSeries < labels.Count && !string.IsNullOrEmpty(labels[nSeries]))
				return labels[nSeries];
			return (nSeries + 1).ToString(Culture);
		}
	}
}
