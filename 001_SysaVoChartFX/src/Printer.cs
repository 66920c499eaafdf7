using System;
using System.Drawing;
using SysaVo.ChartFX.Base;
using System.Drawing.Printing;
using System.Windows.Forms;

namespace SysaVo.ChartFX
{	
	// Margins class
	internal class PrintMargins: Margins, IPersistable
	{
		/// <summary>
		/// Margins are in hundredths of an inch, the unit used by System.Drawing.Printing.
		/// </summary>
		public PrintMargins(int nLeft,int nTop,int nRight,int nBottom): base(nLeft, nTop, nRight, nBottom)
		{
		}
		public PrintMargins(Margins margins): base(margins.Left, margins.Top, margins.Right, margins.Bottom)
		{
		}
		void IPersistable.Serialize(bool bSaving, IPersistBase pb)
		{
			int n = Left;
			pb.Serialize("Left", ref n, 50);
			Left = n;
			n = Right;
			pb.Serialize("Right", ref n, 50);
			Right = n;
			n = Top;
			pb.Serialize("Top", ref n, 50);
			Top = n;
			n = Bottom;
			pb.Serialize("Bottom", ref n, 50);
			Bottom = n;
		}
	}
	/// <summary>
	/// Printer class.
	/// </summary>
	public class Printer: IPersistable, IRequiresDisplayInfo
	{	// Constructor

		private const SetPropFlag ChartChanged = (SetPropFlag)32;
		private const SetPropFlag PrintRefreshFlags = (SetPropFlag)507920;

		internal Printer()
		{
			m_margins = new PrintMargins(50, 50, 50, 50);	
		}

		internal Printer(ChartCore chart): this()
		{
			m_chart = chart;
		}	

		void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo di)
		{
			ChartDisplayInfo d = di as ChartDisplayInfo;
			if (d != null)
				m_chart = d.OwnerChart;
		}
		// Persists
		void IPersistable.Serialize(bool bSaving, IPersistBase pb)
		{
			int nVersion = pb.FileVersion;
			pb.Serialize("ForceColors", ref m_bForceColors, false);
			pb.Serialize("UsePrinterResolution", ref m_bUsePrinterResolution, false);
			pb.Serialize("Compress", ref m_bCompress, false);	// Compress chart style
			m_nOrientation = (Orientation)pb.Serialize("Orientation", (Enum)m_nOrientation, Orientation.Default); 
			m_margins = (PrintMargins)pb.Serialize("margins", m_margins, "MyMargins", 0);
					// DrawBackground exists only from file version 9.
					if (nVersion >= 9)
						pb.Serialize("DrawBackground", ref m_bDrawBack, false);			
		}

		// Create the printDocument
		private void Initialize()
		{
			// Keeps an existing document, including one supplied through Document.
			if (m_printDocument != null)return;
			m_printDocument = new PrintDocument();
			if (m_chart.ias != null && m_chart.ias[0] != null)
				m_printDocument.DocumentName = m_chart.ias[0].Text;
			else 
				m_printDocument.DocumentName = m_chart.lcl_GetLocalRes("Chart");
			// Default orientation
			if (m_nOrientation != Orientation.Default)
				m_printDocument.DefaultPageSettings.Landscape = (m_nOrientation == Orientation.Landscape);
			// Default margins
			if (m_margins != null)
				m_printDocument.DefaultPageSettings.Margins = (Margins)m_margins;
			AssignEvents();
			m_bAllInside = false;
		}

		// Assign events; removed first, so a document given back through Document gets them once
		private void AssignEvents()
		{
			m_printDocument.BeginPrint -= new PrintEventHandler(OnBeginPrint);
			m_printDocument.EndPrint -= new PrintEventHandler(OnEndPrint);
			m_printDocument.PrintPage -= new PrintPageEventHandler(OnPrintPage);
			m_printDocument.BeginPrint += new PrintEventHandler(OnBeginPrint);
			m_printDocument.EndPrint += new PrintEventHandler(OnEndPrint);
			m_printDocument.PrintPage += new PrintPageEventHandler(OnPrintPage);	
		}
		/// <summary>
		/// Permits the user to use your own PrintDocument class.
		/// </summary>
		public PrintDocument Document
		{
			get
			{
				if (m_printDocument == null)
					Initialize();
				return m_printDocument;
			}
			set
			{
				// The old document is disposed, so a caller must not keep using it.
				if (m_printDocument != null)
					m_printDocument.Dispose();
				m_printDocument = value;
				if (m_printDocument != null)
					AssignEvents();
				m_bAllInside = false;
			}
		}
		public void Print()
		{
			Print(0, 0);
		}

		/// <summary>
		/// Prints a chart.
		/// </summary>
		public void Print(int fromPage, int toPage)
		{
			Initialize();
			// See which range to print: 'All': PrintRange.AllPages and Toppage==0 (unspecified)		
			// Page range is specified.			
			if (fromPage==-1 && toPage==-1)
				m_bAllInside = true;
			else
			{
				if (fromPage >= 0)m_printDocument.PrinterSettings.FromPage = fromPage;
				if (toPage >= 0)m_printDocument.PrinterSettings.ToPage = toPage;
			}
			m_printDocument.Print();
			// Each print run builds a fresh document from the current settings.
			m_printDocument.Dispose();
			m_printDocument = null;
		}
		/// <summary>
		/// Shows the standard print dialog box.
		/// </summary>
		/// <returns>A DialogResult value.</returns>
		public System.Windows.Forms.DialogResult PrintDialog()
		{
			return PrintDialog(false);
		}
		/// <summary>
		/// Shows the standard print dialog box (allow to select the pages to be printed).
		/// </summary>
		/// <returns>A DialogResult value.</returns>
		public System.Windows.Forms.DialogResult PrintDialog(bool fromTo)
		{
			Initialize();
			System.Windows.Forms.DialogResult rtn;
			PrintDialog printDialog = new PrintDialog();
			printDialog.Document = m_printDocument;
			printDialog.AllowSomePages = fromTo;
			printDialog.AllowSelection = true;
			rtn = printDialog.ShowDialog();
			if (rtn == System.Windows.Forms.DialogResult.OK)
			{
				m_printDocument = printDialog.Document;
				m_bAllInside = (printDialog.PrinterSettings.PrintRange == PrintRange.AllPages);
				// The dialog prints at once when it returns OK.
				m_printDocument.Print();
			}
			printDialog.Dispose();
			m_printDocument.Dispose();
			m_printDocument = null;
			return rtn;
		}

		/// <summary>
		/// Shows the standard print preview dialog box.
		/// </summary>
		/// <returns>A DialogResult value.</returns>
		public System.Windows.Forms.DialogResult PrintPreview()
		{
			Initialize();
			System.Windows.Forms.DialogResult rtn;
			PrintPreviewDialog printPreviewDialog = new PrintPreviewDialog();
			printPreviewDialog.Document = m_printDocument;
			rtn = printPreviewDialog.ShowDialog();
			printPreviewDialog.Dispose();
			m_printDocument.Dispose();
			m_printDocument = null;
			return rtn;
		}

		/// <summary>
		/// Shows the standard page setup box.
		/// </summary>
		/// <returns>A DialogResult value.</returns>
		public System.Windows.Forms.DialogResult PageSetup()
		{
			System.Windows.Forms.DialogResult rtn;
			PageSetupDialog pageSetupDialog = new PageSetupDialog();
			// Works on a copy; the printer's margins and orientation change only on OK.
			PageSettings pageSettings = new PageSettings();
			if (m_margins != null)
				pageSettings.Margins = (Margins)m_margins;
			if (m_nOrientation != Orientation.Default)
				pageSettings.Landscape = (m_nOrientation == Orientation.Landscape);
			pageSetupDialog.PageSettings = pageSettings;
			pageSetupDialog.AllowPaper = false;
			pageSetupDialog.AllowPrinter = false;
			rtn = pageSetupDialog.ShowDialog();
			if (rtn == System.Windows.Forms.DialogResult.OK)
			{
				m_margins = new PrintMargins(pageSettings.Margins);
				m_nOrientation = pageSettings.Landscape ? Orientation.Landscape : Orientation.Portrait;
			}
			return rtn;
		}

		private void OnBeginPrint(object sender, PrintEventArgs e)
		{
			// Retrieve print options
			if (m_bAllInside)
				m_nFromPage = m_nToPage = 1;
			else
			{
				m_nFromPage = m_printDocument.PrinterSettings.FromPage;
				m_nToPage = m_printDocument.PrinterSettings.ToPage;
				if (m_nFromPage <= 0)m_nFromPage = 1;	
			}
			// Remember charting options
			m_saveType = m_chart.m_nChartType;
			m_saveStyle = m_chart.m_ChartStyle;
			m_uaSaveAxis = new int[(int)m_chart.awcAll.Count];
			m_daSaveView = new double[2 * m_uaSaveAxis.Length];
			int i = 0;
			foreach (Axis a in m_chart.awcAll)
				if (a != null)
				{
					m_daSaveView[2 * i] = a.visibleMin;
					m_daSaveView[2 * i + 1] = a.visibleMax;
					m_uaSaveAxis[i++] = a.firstLabelIndex;
				}
			// 	Prepare the chart for printing
			// Compress chart style
			if (m_bCompress)
				m_chart.m_ChartStyle &= ~(ChartStyle.PaletteGradient);
			// Grey rendering on monochrome printers unless ForceColors is set.
			if (!m_printDocument.PrinterSettings.SupportsColor && !m_bForceColors)
				m_chart.m_nChartType |= ChartTypeEx.GrayChart;
			if (m_bUsePrinterResolution)
			{	// Set the resolution
				m_chart.pDisplayInfo.m_nLogX = (short)(m_printDocument.DefaultPageSettings.PrinterResolution.X);
				m_chart.pDisplayInfo.m_nLogY = (short)(m_printDocument.DefaultPageSettings.PrinterResolution.Y);
			}else
				m_chart.pDisplayInfo.m_nLogX = m_chart.pDisplayInfo.m_nLogY = 0;	
			// Force graphic recalculation
			m_bIsCurrent = true;
		}
		private void OnEndPrint(object sender, PrintEventArgs e)
		{
			// Reset logical resolution
			m_chart.pDisplayInfo.m_nLogX = m_chart.pDisplayInfo.m_nLogY = 0;	
			// Restore all properties
			m_chart.m_nChartType = m_saveType;
			m_chart.m_ChartStyle = m_saveStyle;
			int i = 0;
			foreach (Axis a in m_chart.awcAll)
			{
				if (a != null)
				{
					// The view too: the pages' layout counted the offset in the page's steps, and
					// a zoomed axis takes its offset from the view.
					a.visibleMin = m_daSaveView[2 * i];
					a.visibleMax = m_daSaveView[2 * i + 1];
					a.firstLabelIndex = m_uaSaveAxis[i++];
				}
			}
			// Re-create the graphic
			m_chart.pGraphStd.ComputeCharts(null, m_nSaveFixed);
			m_chart.OnSetProp(ChartChanged);
		}

		private void OnPrintPage(object sender, PrintPageEventArgs e)
		{
			Rectangle r = e.MarginBounds;
			if (m_bUsePrinterResolution)
			{	// Inverse scaling
				e.Graphics.PageUnit = GraphicsUnit.Pixel;
				Rectangle r1 = r;
				// Scales the margin box from hundredths of an inch to printer pixels; at 600 dpi a
				// width of 650 becomes 3900.
				r.X = DrawingUtils.MultiplyDivide(r1.X, m_chart.pDisplayInfo.m_nLogX, 100);
				r.Width = DrawingUtils.MultiplyDivide(r1.Width, m_chart.pDisplayInfo.m_nLogX, 100);
				r.Y = DrawingUtils.MultiplyDivide(r1.Y, m_chart.pDisplayInfo.m_nLogY, 100);
				r.Height = DrawingUtils.MultiplyDivide(r1.Height, m_chart.pDisplayInfo.m_nLogY, 100);
			}
			else if (!m_printDocument.PrintController.IsPreview)
			{	// Mono's printer Graphics places text in points whatever the PageUnit, lines follow
				// it: the page is laid out in points, where both agree (text was misplaced or cut).
				// The preview draws on a bitmap, which keeps to the PageUnit.
				e.Graphics.PageUnit = GraphicsUnit.Point;
				r = Rectangle.FromLTRB(DrawingUtils.MultiplyDivide(r.Left, 72, 100), DrawingUtils.MultiplyDivide(r.Top, 72, 100),
					DrawingUtils.MultiplyDivide(r.Right, 72, 100), DrawingUtils.MultiplyDivide(r.Bottom, 72, 100));
			}
			IGraphicsEx printGraphics = new GraphicsEx(e.Graphics);
			PaintBar paintBar = PaintBar.BackColor|PaintBar.Forecolor;
			if (m_bDrawBack)
				paintBar |= PaintBar.Background;
			if (m_bUsePrinterResolution)
				paintBar |= PaintBar.PrompCoord;
			// The page layout is computed once, on the first page of a run.
			if (m_bIsCurrent)
			{
				m_bIsCurrent = false;
				m_chart.OnSetProp(PrintRefreshFlags);
				m_chart.pDisplayInfo.SetAutoMarginFlag(true);
				m_chart.pGraphStd.ComputePage(printGraphics, ref r, paintBar, 
					out m_nSaveFrom, out m_nSaveFixed);
				int nMaxPages;
				// Pages are the ticks divided by points per page, rounded up, plus one; with 25
				// ticks and 10 per page that gives 4.
				if (m_chart.pDisplayInfo.m_nNumMark != 0)
					nMaxPages = (m_chart.pcAxisX.tickCount + m_chart.pDisplayInfo.m_nNumMark - 1)/
						m_chart.pDisplayInfo.m_nNumMark + 1;
				else
					nMaxPages = 0;
				// A missing or too large end page is clamped to the computed page count.
				if (m_nToPage <= 0 || m_nToPage > nMaxPages)
					m_nToPage = nMaxPages;
				if (m_nFromPage > m_nToPage)
					m_nFromPage = m_nToPage;
				m_nPageNumber = m_nFromPage;
			}
			if (!m_bAllInside)
			{
				// Scrolls the X axis so the page starts at the first point for that page number, at
				// most as far as the axis scrolls: the last page ends at the last point.
				m_chart.pcAxisX.firstLabelIndex = Math.Min((int)((m_nPageNumber-1)*m_chart.pDisplayInfo.m_nNumMark/Math.Abs(m_chart.pcAxisX.minorStep)), m_chart.pcAxisX.tickCount);
				m_chart.pcAxisX.ApplyScrollOffset();
			}
			m_chart.pGraphStd.DrawPageFromRatio(printGraphics, ref r, paintBar, m_nSaveFrom);
			m_nPageNumber++;
			// Printing continues until the page number passes the last requested page.
			e.HasMorePages = (m_nPageNumber <= m_nToPage);
		}
		/// <summary>
		/// Controls if your colors are used to paint your chart,
		/// or if the printer (driver) colours are used.
		/// </summary>
		public bool ForceColors
		{
			get{return m_bForceColors;}
			set{m_bForceColors = value;}
		}
		/// <summary>
		/// Controls the ability to compress a chart style (on one line).
		/// </summary>
		public bool Compress
		{
			get{return m_bCompress;}
			set
			{
				m_bCompress = value;
			}
		}
		/// <summary>
		/// Controls the use of the printer resolution.
		/// </summary>
		public bool UsePrinterResolution
		{
			get{return m_bUsePrinterResolution;}
			set{m_bUsePrinterResolution = value;}
		}
		/// <summary>
		/// Gets/Sets the paper orientation of the print out.
		/// </summary>
		public Orientation Orientation
		{
			get{return m_nOrientation;}
			set{m_nOrientation = value;}
		}
		/// <summary>
		/// Gets/Sets the margins of the print out.
		/// </summary>
		public Margins Margins
		{
			get{return m_margins;}
			set{m_margins = new PrintMargins(value);}
		}
		/// <summary>
		///  Gets/Sets whether the background will be printed.
		/// </summary>
		public bool DrawBackground
		{
			get{return m_bDrawBack;}
			set{m_bDrawBack = value;}
		}
		/// <summary>
		/// Gets the index (1 based) of the current page while printing.
		/// </summary>
		public int CurrentPage
		{
			get{return m_nPageNumber;}
		}

		private ChartCore m_chart;
		private bool m_bForceColors;
		private bool m_bUsePrinterResolution;
		private bool m_bCompress;
		private bool m_bDrawBack;
		private Orientation m_nOrientation;
		private PrintMargins m_margins;
		// Used to save the state of the chart
		private LayoutFlag m_nSaveFrom;
		private LayoutFlag m_nSaveFixed;
		private ChartTypeEx m_saveType;
		private ChartStyle m_saveStyle;
		private int[] m_uaSaveAxis;
		private double[] m_daSaveView;
		private int m_nFromPage;
		private int m_nToPage;
		private PrintDocument m_printDocument;
		private int m_nPageNumber;
		private bool m_bIsCurrent;
		private bool m_bAllInside;
	}
}
