/*
 * Lays out, paints and hit-tests a legend shown inside a dockable bar, as a grid of labelled items
 * with a marker or a number beside each one. The bar host drives it through BarEvent. Re_Init
 * attaches and configures the host, BestSize and GetCompactDisplay size the bar, and PaintClient
 * draws it. CreateGridDesc measures the font and labels to set ItemWidth, ItemHeight and
 * ExtraHeight, then CalculateLegend picks RowCount and ColumnCount, and DrawLegendBox walks the
 * items into that grid. The NeedsRecalc bit in DirtyFlags carries pending layout work between
 * events. Mouse hit detection reruns DrawLegendBox in detect mode rather than keeping separate
 * geometry, and subclasses supply items, labels, markers and highlight rules.
 */
namespace SysaVo.ChartFX
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using SysaVo.ChartFX.Design;

	[TypeConverter(typeof(ExpandableObjectConverter))]
	public abstract class LegendBoxBase : MarshalByRefObject, SysaVo.ChartFX.Base.IBarClient,
		SysaVo.ChartFX.Base.IRequiresDisplayInfo,
		SysaVo.ChartFX.Base.IPersistable,
		IDisposable,
		SysaVo.ChartFX.Base.IUIObjPaint,
		SysaVo.ChartFX.Base.IBarClientMouse,
		SysaVo.ChartFX.Base.IHighlightSource,
		IHighlightListener
	{
		/// <summary>
		/// Margin in screen units; it is converted with XScrToPrn before being added to measured
		/// sizes, but CalculateLegend adds it raw in WrapAlign mode.
		/// </summary>
		private const int cBorder = 10;
		/// <summary>
		/// Gap given to the host as ExternalGap in Init and reported back for the External bar
		/// event.
		/// </summary>
		private const int cTool = 12;
		/// <summary>
		/// Bit tested in DisplayInfo.m_dwFlags by GetCompactDisplay to choose printer measurement
		/// when it rebuilds the grid.
		/// </summary>
		private const int cPrinterFlag = 64;

		/// <summary>
		/// Item total from GetItemOffset; zero makes CalculateLegend return a 0x0 grid, and
		/// PaintClient then draws nothing.
		/// </summary>
		internal 	int		ItemCount;
		/// <summary>
		/// Combined with ScrollPos in DrawLegendBox to form nEndPos, the item index at which
		/// drawing stops.
		/// </summary>
		internal 	int		ItemOffset;
		/// <summary>
		/// Width of the marker or number column beside the text; CreateGridDesc sets it to
		/// cxMarker, which is also part of ItemWidth.
		/// </summary>
		internal	int 		LabelWidth;
		internal	int		ColumnCount;
		internal	int 		RowCount;
		internal	int		ItemWidth;
		internal 	int		ItemHeight;
		/// <summary>
		/// Half the font height, added to every item height; whole-grid heights subtract it once so
		/// the last row carries no trailing pad.
		/// </summary>
		internal 	int		ExtraHeight;
		/// <summary>
		/// Width of a measured "a", at least 8, used to pad the marker column and offset markers.
		/// </summary>
		internal 	int		MarkerWidth;
		internal 	int		MarkerOffset;
		internal	LegendBoxFlag		LegendFlags;
		internal Color		CustomTextColor;
		internal	ToolAlignment 			AlignmentMode;
		/// <summary>
		/// NeedsRecalc is set by bar events and property setters and cleared only when
		/// CreateGridDesc starts; RecalcSerIndex waits for the next Preprocess event.
		/// </summary>
		internal		PlacementMode	DirtyFlags;
		internal Color CustomBackColor;
		internal Font 	CustomFont;
		internal HighlightToolSettings	HighlightSettings;
		internal LabelList ItemLabels;
		internal LabelList SecondaryLabels;
		internal SysaVo.ChartFX.Base.IBarImpl BarHost;
		internal ChartDisplayInfo DisplayInfo; 
		/// <summary>
		/// Client rectangle from the last PaintClient; IsLegend uses it as the hit-test bounds and
		/// the command menu receives it.
		/// </summary>
		private Rectangle m_rBarClient;
		private System.Windows.Forms.Control m_control;

		internal abstract int ScrollPos {get;}
		internal abstract string LabelMask {get;}
		internal abstract bool DrawMarkers {get;}
		internal abstract bool Scrolls {get;}
		internal abstract SysaVo.ChartFX.Base.PaintMarkBase CreatePaintMark(SysaVo.ChartFX.Base.IGraphicsEx gx, bool bSize);
		internal abstract void ReleasePaintMark(SysaVo.ChartFX.Base.PaintMarkBase pmb);
		internal abstract bool IsReversed(SysaVo.ChartFX.Base.PaintMarkBase pmb);
		internal abstract bool ShouldSkipLabel(SysaVo.ChartFX.Base.PaintMarkBase pmb, int legItem, string legText);
		internal abstract bool ApplyHighlight(MarkerPaint pmb, int nLeg, SysaVo.ChartFX.Base.HighlightModes hlm);
		internal abstract void PaintMarker(SysaVo.ChartFX.Base.PaintMarkBase pmb, int cx, int cy, int cy1, SysaVo.ChartFX.Base.HighlightModes hlm, bool bSel);
		internal abstract void ResetLayout();
		internal abstract int GetItemOffset(out int nItems);
		internal abstract bool CanHighlight(SysaVo.ChartFX.Base.HighlightModes highlightMode, bool b);
		internal abstract bool HighlightItem(int x, int y, SysaVo.ChartFX.Base.HighlightEventArgs e);
		internal abstract int GetItemIndex(int x, int y, out int legendGroup, out int legendItem);
		
		/// <summary>
		/// BarHost is still null here because it arrives with Re_Init, so only fields that don't
		/// touch the host are set.
		/// </summary>
		internal LegendBoxBase()
		{
			LegendFlags = LegendBoxFlag.ShowMenu;
			AlignmentMode = ToolAlignment.Center;			
			HighlightSettings = new HighlightToolSettings(this);
		}
		
		/// <summary>
		/// Must run after Re_Init has stored BarHost. Compact starts true to match the default
		/// Center alignment; the Alignment setter and SerializeSettings recompute it.
		/// </summary>
		private void Init()
		{
			// Initialize the bar
			BarHost.DrawingArea = true;
			// At the right; Top would add the horizontal bit and lay the bar out as a top bar.
			((SysaVo.ChartFX.Base.IBarClient)BarHost).Docked = Docked.Right|Docked.Limits;
			((SysaVo.ChartFX.Base.IBarClient)BarHost).AutoSize = true;
			BarHost.Compact = true;
			BarHost.ToolBorder = 0;
			BarHost.ExternalGap = cTool;
			((SysaVo.ChartFX.Base.IBar)BarHost).Flags |= SysaVo.ChartFX.Base.BarFlags.ProcessContextMenu;
		}

		void IDisposable.Dispose()
		{
			Dispose(true);
		}

		/// <summary>
		/// Releases the custom font and detaches the highlight manager that SetDisplayInfo
		/// attached.
		/// </summary>
		internal virtual void Dispose(bool disposing)
		{
			DrawingUtils.DisposeFont(ref CustomFont, false);
			HighlightSettings.HighlightManager = null;
       }

		/// <summary>
		/// Each setting passes through info with its default and is assigned from the result.
		/// Compact is recomputed right after Alignment so that a floating legend is not compact.
		/// </summary>
		internal void SerializeSettings(bool bLoad, SysaVo.ChartFX.Base.IPersistBase info)
		{
			CustomFont = (Font) info.SerializeAsFont("Font", CustomFont, SysaVo.ChartFX.Base.ObjFlags.None);
			AlignmentMode = (ToolAlignment) info.Serialize("Alignment", AlignmentMode, ToolAlignment.Center);
			BarHost.Compact = AlignmentMode!=ToolAlignment.Floating;
			LegendFlags = (LegendBoxFlag) info.Serialize("Flags", LegendFlags, LegendBoxFlag.ShowMenu);
			info.Serialize("BackColor", ref CustomBackColor, Color.Empty);
			info.Serialize("TextColor", ref CustomTextColor, Color.Empty);
			// Highlight settings are stored only from file version 24 on; for older data the
			// current HighlightSettings object is kept.
			if (info.FileVersion>=24)
				HighlightSettings = (HighlightToolSettings)info.Serialize("Highlight", HighlightSettings, (string) null, SysaVo.ChartFX.Base.ObjFlags.None);
		}

		void SysaVo.ChartFX.Base.IPersistable.Serialize(bool bLoad, SysaVo.ChartFX.Base.IPersistBase info)
		{
			SerializeSettings(bLoad, info);
		}

		void SysaVo.ChartFX.Base.IRequiresDisplayInfo.SetDisplayInfo(SysaVo.ChartFX.Base.IDisplayInfo data)
		{
			// BackColor, TextColor and most layout code dereference DisplayInfo, so this call has
			// to come before them; it also links highlighting to the owning chart.
			DisplayInfo = (ChartDisplayInfo) data;
			HighlightSettings.HighlightManager = DisplayInfo.OwnerChart.Highlight;
		}

		int SysaVo.ChartFX.Base.IBarClient.BarEvent(SysaVo.ChartFX.Base.BarEvent be, object arg)
		{
			switch(be) 
			{
				case SysaVo.ChartFX.Base.BarEvent.Re_Preprocess:
					// Both bits are set; the next Preprocess turns RecalcSerIndex into a plain
					// NeedsRecalc.
					DirtyFlags |= PlacementMode.NeedsRecalc | PlacementMode.RecalcSerIndex;
					break;
				case SysaVo.ChartFX.Base.BarEvent.Re_Init:
					// The argument is the host. Its control is kept so highlighting and
					// OnHighlight can invalidate it.
					BarHost = (SysaVo.ChartFX.Base.IBarImpl)arg;
					HighlightSettings.hostControl = m_control = (System.Windows.Forms.Control) BarHost.Control;
					Init();
					break;
				case SysaVo.ChartFX.Base.BarEvent.Recalc:
					// A nonzero argument also repaints; the layout is marked dirty either way.
					if (((int) arg) != 0)
						Invalidate();
					DirtyFlags |= PlacementMode.NeedsRecalc;
					break;
				case SysaVo.ChartFX.Base.BarEvent.Preprocess:
					// A true argument or a pending RecalcSerIndex requests a rebuild, and
					// RecalcSerIndex is cleared so it fires once.
					if (((bool) arg) || (DirtyFlags & PlacementMode.RecalcSerIndex)!=0)
					{
						DirtyFlags |= PlacementMode.NeedsRecalc;
						DirtyFlags &= ~PlacementMode.RecalcSerIndex;
					}
					break;
				case SysaVo.ChartFX.Base.BarEvent.BestSize:
				{
					// The grid is rebuilt against the offered size first, so ItemWidth, ItemHeight
					// and the current grid are fresh for the size math below.
					SysaVo.ChartFX.Base.BarBestSize bbs = (SysaVo.ChartFX.Base.BarBestSize) arg;
					Size sizeAvail = bbs.sizeAvail;
					Rectangle recAvail = new Rectangle(0,0,sizeAvail.Width, sizeAvail.Height);
					int cxFirst, cyFirst;

					CreateGrid(bbs.gx,ref recAvail, bbs.bPrint);

					// Border margin in output units, added once to each dimension.
					int mg = ((SysaVo.ChartFX.Base.IDisplayInfo)DisplayInfo).XScrToPrn(cBorder);
					// When both the requested and current docking are floating, two shapes are
					// compared: cyFirst is the rows needed at the current ColumnCount and cxFirst
					// the columns needed at the current RowCount. With 10 items in a 3x3 grid both
					// are 4; if ItemWidth exceeds ItemHeight, the extra column costs more pixels,
					// so columns stay at 3 and a fourth row is added.
					if ((bbs.nDockPos & Docked.Floating)!=0 && (bbs.nCurrDockPos & Docked.Floating)!=0 && ItemCount != 0)
					{
						cyFirst = (ItemCount + ColumnCount - 1) / ColumnCount;
						cxFirst = (ItemCount + RowCount - 1) / RowCount;
						if ((cxFirst-ColumnCount) * ItemWidth > (cyFirst-RowCount) * ItemHeight)
						{
							bbs.size.Width = ItemWidth * ColumnCount + mg;
							bbs.size.Height = ItemHeight * cyFirst + mg - ExtraHeight;
						}
						else
						{
							bbs.size.Width = ItemWidth * cxFirst + mg;
							bbs.size.Height = ItemHeight * RowCount + mg - ExtraHeight;
						}
					}
					else
					{
						// Otherwise the margin comes off the available size, and CalculateLegend
						// without fitting returns the grid it would like, rows into cyFirst and
						// columns into cxFirst.
						sizeAvail.Width -= mg;
						sizeAvail.Height -= mg;
						CalculateLegend(bbs.nDockPos, ref sizeAvail,out cyFirst,out cxFirst, false);

						bbs.size.Width = cxFirst * ItemWidth + mg;
						bbs.size.Height = cyFirst * ItemHeight + mg - ExtraHeight;
					}

					// A preferred grid that differs from the current one, or a scrolling legend,
					// forces a rebuild at the next paint.
					if (cyFirst!=RowCount || cxFirst!=ColumnCount || Scrolls)
						DirtyFlags |= PlacementMode.NeedsRecalc;
					break;
				}
				case SysaVo.ChartFX.Base.BarEvent.HalfTone:
					HighlightSettings.SetTracking((bool) arg);
					break;
				case SysaVo.ChartFX.Base.BarEvent.External:
					// Only this event returns a nonzero value; every other case falls through to
					// return 0.
					return BarHost.ExternalGap;
				case SysaVo.ChartFX.Base.BarEvent.CommandMenu:
				{
					// The menu appears only when the chart allows context menus and the ShowMenu
					// flag is set.
					if(DisplayInfo.OwnerChart.ContextMenus && (LegendFlags & LegendBoxFlag.ShowMenu)!=0)
						DrawingUtils.ShowBarCommandMenu(DisplayInfo.OwnerChart, BarHost, (Point) arg, m_rBarClient, new SysaVo.ChartFX.Base.CommandEventHandler(MenuBarClick));
				}
					break;
				case SysaVo.ChartFX.Base.BarEvent.CustomToolReserveSizeChanged:
					if (DisplayInfo!=null)
						DrawingUtils.ApplySmoothing(arg as SysaVo.ChartFX.Base.IGraphicsEx, DisplayInfo.OwnerChart.ade.m_nSmoothFlags);
					break;
			}
			return 0;
		}

		/// <summary>
		/// Commands the chart's router declines stop here. ClassOptions goes through the Font
		/// setter, which relayouts the bar, and ToolBarPlacement moves the bar to the position
		/// carried in nID2.
		/// </summary>
		private void MenuBarClick(object sender, SysaVo.ChartFX.Base.CommandsEventArgs cea)
		{
			if(!DisplayInfo.OwnerChart.ael.RouteCommand(cea, HitType.LegendToolMask, this))
				return;
	
			switch ((CommandID) cea.nID)
			{
				case CommandID.ClassOptions:
					this.Font = DrawingUtils.ShowFontDialog(this.Font);
					break;
				case CommandID.ToolBarPlacement:
					DrawingUtils.SetBarDockedIndex(BarHost, cea.nID2);
					break;
				default:
					DisplayInfo.OwnerChart.ael.OnCommand(sender, cea);
					break;
			}
		}
		bool SysaVo.ChartFX.Base.IBarClient.PaintClient(SysaVo.ChartFX.Base.PaintBar fl, ref SysaVo.ChartFX.Base.PaintInfo pi)
		{
			bool bPrint;
			SysaVo.ChartFX.Base.IGraphicsEx gx;
			Rectangle rClient;
			
			gx = pi.gx;
			// Export and printer passes both count as printing, which changes measurement in
			// CreateGridDesc.
			bPrint = ((fl & (SysaVo.ChartFX.Base.PaintBar.Export | SysaVo.ChartFX.Base.PaintBar.Printer))!=0);

			// Stored before the layout step so that hit testing and the menu see the same
			// rectangle that was painted.
			m_rBarClient = rClient = pi.rClient;
			
			// The grid is rebuilt only on a real Paint pass, with pi.rMain as the description
			// rectangle.
			if ((DirtyFlags & PlacementMode.NeedsRecalc)!=0 && (fl & SysaVo.ChartFX.Base.PaintBar.Paint)!=0)
				CreateGridDesc(gx, ref rClient, bPrint, ref pi.rMain);
			// if rows==cols, draw nothing.
			if (ColumnCount == 0 && RowCount == 0)
				return true;

			DrawingUtils.ApplySmoothing(gx,DisplayInfo.OwnerChart.ade.m_nSmoothFlags);
			// The paint mark is created for this pass, ended and released after drawing.
			MarkerPaint pmb = (MarkerPaint)CreatePaintMark(gx,false);
			// Draw Text
			DrawLegendBox(pmb,bPrint,rClient);

			pmb.m_px3D.EndPaint(gx);
			ReleasePaintMark(pmb);
			
			return true;
		}

		bool SysaVo.ChartFX.Base.IBarClient.ShowToolTips()
		{
			return false;
		}

		bool SysaVo.ChartFX.Base.IBarClient.GetToolTipText(Point pt,ref string stText)
		{
			return false;
		}

		/// <summary>
		/// Always reports LegendToolMask and returns this object. The point is made relative to the
		/// paint rectangle, and a row-major cell index goes into oConfig.Y. With 3 columns, 40x20
		/// cells and the point (90,45), the index is 90/40 + (45/20)*3 = 2 + 6 = 8.
		/// </summary>
		object SysaVo.ChartFX.Base.IBarClient.HitTest(bool bMoving, int xTest, int yTest, ref object oConfig, ref HitType htReturn)
		{
			htReturn = HitType.LegendToolMask;
			Point pt = new Point(0,0);
			Rectangle rect = BarHost.PaintRectangle;
			xTest -= rect.Left;
			yTest -= rect.Top;
			int nIndex = 0;

			int cx, cy;
			LegendItemSize(rect, out cx, out cy);
			if(ColumnCount > 1)
				nIndex += xTest / cx;
			if(RowCount > 1)
				nIndex += yTest / cy *ColumnCount;
			
			pt.Y = nIndex;
			oConfig = pt;

			return this;
		}

		/// <summary>
		/// Gives the chart focus and returns false so default handling continues.
		/// </summary>
		bool SysaVo.ChartFX.Base.IBarClientMouse.OnMouseDown(System.Windows.Forms.MouseEventArgs mea)
		{
			if(DisplayInfo != null)
				DisplayInfo.OwnerChart.Focus();
			return false;
		}
		
		bool SysaVo.ChartFX.Base.IBarClientMouse.OnMouseMove(System.Windows.Forms.MouseEventArgs mea)
		{
			HighlightSettings.ForwardMouseMove(mea, this);
			return false;
		}

		bool SysaVo.ChartFX.Base.IBarClientMouse.OnMouseUp(System.Windows.Forms.MouseEventArgs mea)
		{
			HighlightSettings.ForwardMouseClick(mea, this);
			return false;
		}
	
		void SysaVo.ChartFX.Base.IBarClientMouse.OnMouseLeave()
		{
			HighlightSettings.ForwardMouseLeave(this);
		}

		void SysaVo.ChartFX.Base.IBarClientMouse.OnMouseEnter()
		{
			HighlightSettings.ForwardMouseEnter(this);
		}
		
		void SysaVo.ChartFX.Base.IBarClientMouse.OnMouseHover()
		{
			HighlightSettings.ForwardMouseHover(this);
		}

		void SysaVo.ChartFX.Base.IBarClientMouse.OnCancel()
		{
		}
	
		/// <summary>
		/// IsLegend finds the series and value under the point by drawing in detect mode, then the
		/// subclass decides whether that item highlights.
		/// </summary>
		bool SysaVo.ChartFX.Base.IHighlightSource.IsHighlight(Point client, SysaVo.ChartFX.Base.HighlightEventArgs e)
		{
			int nLeg,nLegValue;
			if (!IsLegend(client.X,client.Y,out nLeg, out nLegValue))
				return false;

			return HighlightItem(nLeg,nLegValue,e);
		}
	
		void SysaVo.ChartFX.Base.IHighlightSource.ResetMouse()
		{
			BarHost.ResetMouseEventArgs();
		}

		/// <summary>
		/// A ToolBackColor change only records the modes, and marker-only modes are ignored. For
		/// any other mode the control is invalidated, but only if the subclass accepts that mode.
		/// </summary>
		void IHighlightListener.OnHighlight(object sender, SysaVo.ChartFX.Base.HighlightEventArgs e)
		{
			SysaVo.ChartFX.Base.HighlightModes hlm = e.Mode;
			if ((hlm & SysaVo.ChartFX.Base.HighlightModes.ToolBackColor)!=0)
			{
				HighlightSettings.SetModes(hlm);
				return;
			}
			if ((hlm & SysaVo.ChartFX.Base.HighlightModes.ToolMarker)!=0)
				return;
			if (!CanHighlight(hlm,true))
				return;
			m_control.Invalidate();
		}

		void SysaVo.ChartFX.Base.IUIObjPaint.GetPaintLocation(out object control, out System.Drawing.Rectangle rect)
		{
			control = m_control;
			rect = BarHost.PaintRectangle;		
		}

		#region Private Implementation
		/// <summary>
		/// Serves both painting and hit detection. Items are visited from ScrollPos, placed left to
		/// right across ColumnCount cells and then down. It stops after RowCount rows, past the
		/// bottom, at nEndPos, or at the first detect hit. It returns true only when detection
		/// found the point.
		/// </summary>
		bool DrawLegendBox(MarkerPaint pmb, bool bAuxillary, Rectangle rBar)
		{
			SysaVo.ChartFX.Base.IGraphicsEx gx;
			bool bDrawMarker;
			bool bReversed;
			int cxLeg, x;
			int cyLeg, y;
			int nStep;
			int nRow;
			string pszFmt;
			string pszItemFmt = null;
			string pszText;
			string pszNo;
			Color clr = Color.Empty;
			SysaVo.ChartFX.Base.HighlightModes mode;
			int nCurLeg;
			int nCount;
			bool bHighlight;
			Font fontSaved;
			Font fMine;
			int nBorder;
			int nBottom;
			bool bDark = false;

			gx = pmb.m_gx;
			// Bottom saved before the inset, so WrapAlign checks measure against the full bar.
			nBottom = rBar.Bottom;

			fontSaved = fMine = CurrentFont;

			// A 5-unit screen inset converted to output units.
			nBorder = DisplayInfo.XScrToPrn(5);
            rBar.Inflate( -nBorder, -nBorder );
			int hlSeries, hlPoint;
			// The highlight state counts only when it is Active and the subclass allows it;
			// otherwise mode becomes None and nothing is dimmed or selected.
			mode = HighlightSettings.GetHighlightState(out hlSeries, out hlPoint);
			if ((mode & SysaVo.ChartFX.Base.HighlightModes.Active)==0 || !CanHighlight(mode,false))
				mode = SysaVo.ChartFX.Base.HighlightModes.None;
			bHighlight = false;

			LegendItemSize(rBar, out cxLeg, out cyLeg);
			int nScrollPos = ScrollPos;
			// nPos bounds the number of visited cells and nEndPos bounds the item index. With
			// ScrollPos 2, ItemCount 5 and ItemOffset 7, i runs from 2 to 6 and stops once nCurLeg
			// reaches 7.
			int nPos = ItemCount + nScrollPos;
			int nEndPos = ItemOffset + nScrollPos;
			SysaVo.ChartFX.Base.DT dt;
			// Text is right-aligned, with the marker column after it, in a right-to-left culture
			// or when MarksAtBeginning is set. Wrap chooses vertical wrapping; otherwise long text
			// ends with an ellipsis.
			dt = AlignTextRight ? SysaVo.ChartFX.Base.DT.Right : SysaVo.ChartFX.Base.DT.Left;
			if((LegendFlags & LegendBoxFlag.Wrap)!=0)
				dt |= SysaVo.ChartFX.Base.DT.VWrap;
			else
				dt |= SysaVo.ChartFX.Base.DT.EndEllipsis;

			Rectangle rectText, rectMarker;
			rectText = new Rectangle();
			rectMarker = new Rectangle();
			rectText.X = rBar.X;
			rectText.Y = rBar.Y;

			// Left-aligned text starts after the marker column.
			if ((dt & SysaVo.ChartFX.Base.DT.Right)==0)
				rectText.X += LabelWidth;
			if ((LegendFlags & LegendBoxFlag.WrapAlign)!=0)
				rectText.Height = System.Math.Min(cyLeg, nBottom - rectText.Y);
			else
				rectText.Height = System.Math.Min(cyLeg, rBar.Bottom - rectText.Y);

			// Correct Y offset for labels
			if (AlignmentMode==ToolAlignment.Floating && (LegendFlags & LegendBoxFlag.Wrap)==0)
				rectText.Y += (cyLeg - ItemHeight)/2;
			rectMarker.Y = rectText.Y;
			rectMarker.Height = rectText.Height;

			// Without item labels, each item is named by formatting LabelMask with its 1-based
			// number.
			if (ItemLabels.Count==0)
				pszItemFmt = LabelMask;
			Color colorText = pmb.IsTypeEx(ChartTypeEx.ShadedPie) ? Color.Black : this.TextColor;
			Color clrShade = colorText;
			System.Globalization.CultureInfo ci = (pmb!=null) ? pmb.m_cultureInfo : System.Globalization.CultureInfo.CurrentCulture;
			// In a dimmed list, ordinary text is dimmed and clrShade keeps the full colour for
			// selected items.
			if ((mode & SysaVo.ChartFX.Base.HighlightModes.LegendDimmedList)!=0)
			{
				clrShade = colorText;
				colorText = pmb.DimmedColor(colorText);
				pmb.m_flags |= SysaVo.ChartFX.Base.PaintMarkFlags.HighlightChange;
			}
			
			// Builds a number format padded to the width of the largest number, nPos. For nPos 12
			// the width is 2, so left alignment gives "{0,-2:G}:" and item 3 shows as "3 :"; right
			// alignment gives ":{0,-2:G}".
			if (SecondaryLabels.Count==0)
			{
				pszNo = nPos.ToString(ci);
				int o = pszNo.Length;
				if((dt & SysaVo.ChartFX.Base.DT.Right)!=0)
					pszFmt = string.Format(ci, ":{0}0,-{1}:G{2}",new object[]{"{",o,"}"});
				else
					pszFmt = string.Format(ci, "{0}0,-{1}:G{2}:","{",o,"}");
			}
			else
				pszFmt = "";

			nCurLeg = nScrollPos;
			// Reversed order starts at the last item, nEndPos-1, and counts down.
			bReversed = IsReversed(pmb);
			if (bReversed)
			{
				nCurLeg = nEndPos - 1;
				nStep = -1;
			}
			else
				nStep = 1;
			nRow = nCount = 0;

			// In WrapAlign mode, if even the first row would overflow the unshrunk bottom, nothing
			// is drawn and false is returned.
			if ((LegendFlags & LegendBoxFlag.WrapAlign)!=0 && rectText.Y + cyLeg - ExtraHeight > nBottom)
				return bDark;

			// drawText uses the text alignment, and drawLabel draws number labels near/near; both
			// are disposed at the end.
			SysaVo.ChartFX.Base.DrawText drawText = SysaVo.ChartFX.Base.DrawText.FromDT(colorText, dt);
			StringAlignment textAlignment = drawText.Alignment;
			StringAlignment textLineAlignment = drawText.LineAlignment;
			SysaVo.ChartFX.Base.DrawText drawLabel = new SysaVo.ChartFX.Base.DrawText(colorText, StringAlignment.Near, StringAlignment.Near);

			int i = nScrollPos;
			while (i < nPos)
			{
				if (rectText.Y > rBar.Bottom || nCurLeg == nEndPos)
					break;
				if (ItemLabels.Count!=0)
					pszText=ItemLabels[nCurLeg];
				else
					pszText = (String.Format(ci, pszItemFmt, nCurLeg+1));
				// Skipped items move nCurLeg on but take no cell and don't advance i.
				if (ShouldSkipLabel(pmb,nCurLeg,pszText))
				{
					nCurLeg += nStep;
					continue;
				}

				// The text width is the cell minus the marker column, clamped to the bar's right
				// edge, plus one.
				if ((dt & SysaVo.ChartFX.Base.DT.Right)!=0)
					rectText.Width = System.Math.Min(cxLeg, rBar.Right-rectText.X) - LabelWidth + 1;
				else
					rectText.Width = System.Math.Min(cxLeg-LabelWidth,rBar.Right-rectText.X) + 1;

				// A selected item is drawn in clrShade; the colour is reset after that item.
				bool bSelected = ApplyHighlight(pmb,nCurLeg,mode);
				if (bSelected)
				{
					clr = clrShade;
					bHighlight = true;
				}

				// In detect mode the aligned text bounds are filled with the fill brush instead of
				// drawn, so DetectCheck can see whether the test point was covered.
				if (pmb.m_bDetecting)
				{
					Size szText = gx.MeasureString(pszText, fMine).ToSize();
					Rectangle rc = DrawingUtils.AlignRectangle(ref rectText, ref szText, textAlignment, textLineAlignment, false, ((dt & SysaVo.ChartFX.Base.DT.Right)!=0));
					gx.FillRectangle(pmb.m_brushFill, rc);
				}
				else
				{
					drawText.DrawString(gx, fMine, pszText, ref rectText, clr);
				}
				
				bDrawMarker = this.DrawMarkers;
				// Marker x depends on the side. With left alignment, rectText.X 100, LabelWidth
				// 20, MarkerOffset 7 and MarkerWidth 8, x = 100 - 20 + 7 + 2 = 89.
				if (bDrawMarker)
				{
					if ((dt & SysaVo.ChartFX.Base.DT.Right)!=0)
						x = System.Math.Max(rectText.Right + MarkerWidth, rBar.X) + MarkerOffset - MarkerWidth/4;
					else
						x = rectText.X - LabelWidth + MarkerOffset + MarkerWidth/4;
					y = rectText.Y + MarkerOffset;
					PaintMarker(pmb,x,y,cyLeg,mode,bSelected);
				}
				else
				{
					// Without markers, the column shows the secondary label or the padded number,
					// with the colon on the side facing the text.
					if(SecondaryLabels.Count!=0)
					{
						if((dt & SysaVo.ChartFX.Base.DT.Right)!=0)
							pszText = ":" + SecondaryLabels[nCurLeg];
						else
						{
							pszText = SecondaryLabels[nCurLeg];
							pszText += ":";
						}
					}
					else
					{
						pszText = (String.Format(ci, pszFmt, nCurLeg+1));
					}
					if ((dt & SysaVo.ChartFX.Base.DT.Right)!=0)
					{
						rectMarker.X = rectText.Right + MarkerWidth;
						rectMarker.Width = System.Math.Min(LabelWidth, rBar.Right-rectMarker.X) - 1 - MarkerWidth/4;
					}
					else
					{
						rectMarker.X = rectText.Left - LabelWidth + MarkerWidth/4;
						rectMarker.Width = System.Math.Min(LabelWidth, rBar.Right-rectMarker.X) - 1;
					}
					if(pmb.m_bDetecting)
					{
						Size szText = gx.MeasureString(pszText, fMine).ToSize();
						Rectangle rc = DrawingUtils.AlignRectangle(ref rectMarker, ref szText, StringAlignment.Near, StringAlignment.Near, false, ((dt & SysaVo.ChartFX.Base.DT.Right)!=0));
						gx.FillRectangle(pmb.m_brushFill, rc);
					}
					else
					{
						drawLabel.DrawString(gx, fMine, pszText, ref rectMarker, clr);					
					}
				}

				if(bHighlight)
				{
					clr = Color.Empty;
					fMine = fontSaved;
					bHighlight = false;
				}

				// Detection stops at the first covering item, so the paint mark still holds that
				// item's indices.
				if (pmb.m_bDetecting && pmb.DetectCheck())
				{
					bDark = true;
					break;
				}
				// After ColumnCount items the next row begins; WrapAlign stops when that row's
				// bottom, less ExtraHeight, passes nBottom, and drawing stops after RowCount rows.
				nCount++;
				if (nCount >= ColumnCount)
				{
					rectText.X = rBar.X;
					if ((dt & SysaVo.ChartFX.Base.DT.Right)==0)
						rectText.X += LabelWidth;
					rectText.Y += cyLeg;
					if((LegendFlags & LegendBoxFlag.WrapAlign)!=0 && rectText.Bottom - ExtraHeight > nBottom)
						break;
					rectText.Height = System.Math.Min(cyLeg, nBottom-rectText.Y);

					rectMarker.Y = rectText.Y;
					rectMarker.Height = rectText.Height;
					nCount = 0;
					if (++nRow >= RowCount)
						break;
				}
				else
					rectText.X += cxLeg;
				nCurLeg += nStep;
				i++;
			}
			drawText.Dispose();
			drawLabel.Dispose();
			// The graphics object's current object is cleared before returning, whichever way the
			// loop ended.
			pmb.m_gx.CurrentObject = null;
			return bDark;
		}

		/// <summary>
		/// Cell size starts as the item size. Height is stretched to fill the rect when the dock
		/// value has the Left bit or the legend floats, and width when it has the Top bit or
		/// floats. For example, ItemHeight 18 in a 100-high rect with 4 rows gives 25.
		/// </summary>
		private void LegendItemSize(Rectangle rect, out int cx, out int cy)
		{
			cy = ItemHeight;
			if (RowCount > 0 && ((((SysaVo.ChartFX.Base.IBarClient)BarHost).Docked & Docked.Left)!=0 || AlignmentMode==ToolAlignment.Floating))
				cy = System.Math.Max(cy, rect.Height/RowCount);
			cx = ItemWidth;
			if (ColumnCount > 0 && ((((SysaVo.ChartFX.Base.IBarClient)BarHost).Docked & Docked.Top)!=0 || AlignmentMode==ToolAlignment.Floating))
				cx = System.Math.Max(cx, rect.Width/ColumnCount);
		}

		private bool AlignTextRight { get { return DrawingUtils.IsRightToLeftCulture(DisplayInfo.OwnerChart.Culture)? true: (LegendFlags & LegendBoxFlag.MarksAtBeginning)!=0; } }

		/// <summary>
		/// Points outside the last painted client rect miss at once. Otherwise a detect-mode paint
		/// mark seeded with the point redraws the legend in black, with a border pen at least 3
		/// wide. On a hit, the series and value are read from the mark, and the created pen is
		/// disposed before the mark ends.
		/// </summary>
		private bool IsLegend(int x, int y, out int nLeg, out int nLegValue)
		{
			nLeg = nLegValue = 0;
			if(!m_rBarClient.Contains(x,y))
				return false;

			MarkerPaint pmb = (MarkerPaint)CreatePaintMark(null,true);
			pmb.InitDetectBitmap(x,y);
			pmb.m_penBorder = DrawingUtils.CreatePen(Color.Black, System.Math.Max(3, DisplayInfo.OwnerChart.ade.m_Border.Width));
			pmb.m_brushFill = Brushes.Black;			
			pmb.m_penMarker = Pens.Black;			
			pmb.m_penMarkerLeft = Pens.Black;			

			bool b = DrawLegendBox(pmb,false, m_rBarClient);
			if (b)
			{
				nLeg = pmb.m_nCurSer;
				nLegValue = pmb.m_nCurVal;
			}
			pmb.m_penBorder.Dispose();

			pmb.EndPaint();
			return b;
		}
		/// <summary>
		/// Passes an empty description rectangle, so CreateGridDesc takes its non-description
		/// branch.
		/// </summary>
		private void CreateGrid(SysaVo.ChartFX.Base.IGraphicsEx gx, ref Rectangle rect, bool bPrint)
		{
			Rectangle rectDesc = Rectangle.Empty;
			CreateGridDesc(gx, ref rect, bPrint, ref rectDesc);
		}
		
		/// <summary>
		/// Returns without touching the layout if DisplayInfo is missing. Otherwise NeedsRecalc is
		/// cleared first, the subclass resets its layout, and the item count and offset are fetched
		/// before any measuring.
		/// </summary>
		private void CreateGridDesc(SysaVo.ChartFX.Base.IGraphicsEx gx, ref Rectangle rect, bool bPrint, ref Rectangle rectDesc)
		{
			string pszText;
			int cyItem, cxText;
			int cxDesc, cyText;
			Font fText;
			Size sz;
			int cxMarker, nItems, nOffset, cyMarker;
			Rectangle rectAvail;
			bool bDrawMarkers;
			bool bHaveMarkers;
			bool bSeriesLabels;
			
			bool bMyGraphics = false;
			if (DisplayInfo==null)
				return;
			DirtyFlags &= ~PlacementMode.NeedsRecalc;
			System.Globalization.CultureInfo ci = DisplayInfo.OwnerChart.acr;
			if (bPrint && !rectDesc.IsEmpty)
				DisplayInfo.OwnerChart.ET(gx, bPrint, ref rectDesc);
			else
				DisplayInfo.OwnerChart.EV(gx, bPrint);
			ResetLayout();

			nOffset = GetItemOffset(out nItems);

			// No items leaves ItemCount at zero and a 0x0 grid, so painting stops early.
			if (nItems == 0)
			{
				ItemCount = 0;
				RowCount = ColumnCount = 0;
				return;
			}

			// Without a graphics object, one is made from the host and disposed at the end. The
			// no-items return above happens before it is created.
			if (gx==null)
			{
				gx = new SysaVo.ChartFX.Base.GraphicsEx(BarHost.CreateGraphics());
				bMyGraphics = true;
			}
			fText = this.CurrentFont;

			sz = gx.MeasureString("a",fText).ToSize();
			MarkerWidth = System.Math.Max(sz.Width, 8);
			cyMarker = cyText = (int) gx.GetFontHeight(fText);
			// An empty rectangle means the host's display rectangle supplies the available space.
			if (rect.IsEmpty)
				rectAvail = BarHost.DisplayRectangle;
			else
				rectAvail = rect;
			int he = DisplayInfo.XScrToPrn(cBorder);
			Size size = new Size(rectAvail.Width - he, rectAvail.Height - he);
			// Text extents come from both label lists; bHaveMarkers is true if either list reports
			// markers.
			sz = ItemLabels.GetTextExtent(gx, fText, false, out bHaveMarkers);
			cxText = sz.Width;
			cyItem = System.Math.Max(cyText, sz.Height);
			sz = SecondaryLabels.GetTextExtent(gx, fText, false, out bSeriesLabels);
			bHaveMarkers |= bSeriesLabels;
			cxDesc = sz.Width;
			// When only secondary labels exist they become the item labels, and the secondary list
			// becomes the default instance, moving their width into cxText.
			if (SecondaryLabels.Count!=0 && ItemLabels.Count==0)
			{
				ItemLabels = SecondaryLabels;
				SecondaryLabels = LabelList.GetDefaultInstance();
				cxText = cxDesc;
				cxDesc = 0;
			}
			// Without labels, the width is measured from LabelMask formatted with nItems, the
			// largest number shown.
			if (ItemLabels.Count==0)
			{
				string pszFmt = LabelMask;
				pszText = String.Format(ci, pszFmt, nItems);

				sz = gx.MeasureString(pszText,fText).ToSize();
				cxText = sz.Width;
			}
			else if(bPrint && !bHaveMarkers)
			{
				cxText = DisplayInfo.XScrToPrn(cxText);
				cxDesc = DisplayInfo.XScrToPrn(cxDesc);
			}
			
			ExtraHeight = cyText/2;
			cyItem += ExtraHeight;
			bDrawMarkers = DrawMarkers;

			// Without markers, the column holds a number or secondary label plus a colon, so its
			// width grows by that measured text. With markers it is a square of the font height.
			if (!bDrawMarkers)
			{
				if (SecondaryLabels.Count==0)
					pszText = string.Format(ci, "{0}:", DisplayInfo.OwnerChart.abp.aqb);
				else
					pszText = ":";
				sz = gx.MeasureString(pszText,fText).ToSize();
				cxDesc += sz.Width;
				cxMarker = cxDesc;
			}
			else
				cxMarker = cyMarker;

			// Half the marker width pads the column, and the column is added to the item width, so
			// ItemWidth stays positive for CalculateLegend's divisions.
			cxMarker += MarkerWidth/2;
			cxText += cxMarker;

			ItemCount = nItems;
			ItemWidth = cxText;
			ItemHeight = cyItem;

			Docked dwDockPos = ((SysaVo.ChartFX.Base.IBarClient)BarHost).Docked;
			
			// Fitting mode writes the grid straight into RowCount and ColumnCount, using the
			// available size less the border.
			CalculateLegend(dwDockPos,ref size,out RowCount,out ColumnCount, true);
			
			LabelWidth = cxMarker;
			MarkerOffset = cyMarker/2;
			ItemOffset = nOffset;
		
			if (bMyGraphics)
			{
				gx.Dispose();			
			}
		}

		/// <summary>
		/// Floating legends aim for a square grid. With 10 items, sqrt gives 4 rows and ceil(10/4)
		/// = 3 columns; if only 2 columns fit and bFit is set, the columns become 2 and the rows
		/// ceil(10/2) = 5, which the final clamp then limits to the available rows.
		/// </summary>
		private void CalculateLegend(Docked wDockPos, ref Size sizeAvail, out int rows, out int cols, bool bFit)
		{
			if (ItemCount == 0)
			{
				rows = 0;
				cols = 0;
				return;
			}

			int nGridHeight;
			// WrapAlign adds the raw border less the host gap, while other modes add ExtraHeight
			// because the last row needs no trailing pad.
			if ((LegendFlags & LegendBoxFlag.WrapAlign)!=0)
				nGridHeight = sizeAvail.Height+cBorder-BarHost.ExternalGap;
			else
				nGridHeight = sizeAvail.Height+ExtraHeight;

			// Available columns and rows are each kept between 1 and ItemCount.
			int cxAvailCols = System.Math.Min(ItemCount, System.Math.Max(1, sizeAvail.Width/ItemWidth));
			int cyAvailRows = System.Math.Min(ItemCount, System.Math.Max(1, nGridHeight/ItemHeight));

			int nRows;
			int nCols;
			if ((wDockPos & Docked.Floating)!=0)
			{
				double dRows = System.Math.Sqrt(ItemCount);
				nRows = (int) System.Math.Ceiling(dRows);

				nCols = (ItemCount + nRows-1)/nRows;
				if (bFit && (cxAvailCols < nCols || cyAvailRows < nRows))
				{
					nCols = cxAvailCols;
					nRows = (ItemCount + nCols-1)/nCols;
				}
			}
			else if ((wDockPos & Docked.Left)!=0)
			{
					//	A D 
					//	B E
					//	C
				nCols = (ItemCount + cyAvailRows-1)/cyAvailRows;
				// A bar docked at a side (Left, Right: the vertical bit) fills column by column,
				// as the sketch shows. If the needed columns
				// fit, rows are rebalanced. With 5 items and 3 available rows this gives 2 columns
				// and 3 rows.
				if (nCols <= cxAvailCols)
					nRows = (ItemCount+nCols-1)/nCols;
				else
				{
					// When the needed columns don't fit, rows are capped at the available count;
					// the later clamp then limits the columns too.
					nRows = System.Math.Min(ItemCount, cyAvailRows);					
				}
			}
			else
			{
				// A B C
				// D E F
				nRows = (ItemCount + cxAvailCols-1)/cxAvailCols;
				// Top and bottom docking fill row by row. With 5 items and 3 fitting columns this gives 2
				// rows, then ceil(5/2) = 3 columns.
				if (nRows <= cyAvailRows)
					nCols = (ItemCount+nRows-1)/nRows;
				else
					nCols = System.Math.Min(ItemCount, cxAvailCols);
			}
			// Neither count drops below 1 once there are items.
			nRows = System.Math.Max(nRows, 1);
			nCols = System.Math.Max(nCols, 1);

			// Only fitting callers clamp to the available space; BestSize passes false to learn
			// the grid it would prefer.
			if (bFit)
			{
				nRows = System.Math.Min(nRows, cyAvailRows);
				nCols = System.Math.Min(nCols, cxAvailCols); 
			}
			rows = nRows;
			cols = nCols;
		}

		/// <summary>
		/// Rebuilds the grid if dirty, then shrinks rect across the dock axis to the grid size. If
		/// the grid is larger than rect, rect is left as it was and no alignment is applied.
		/// </summary>
		void SysaVo.ChartFX.Base.IBarClient.GetCompactDisplay(SysaVo.ChartFX.Base.IGraphicsEx gx, Docked wDockPos, ref Rectangle rect, ref Size sizeBorder, ref Size sizeTitle)
		{
			int nSize;
			int borderRight;
			int he = DisplayInfo.XScrToPrn(cBorder);
			if ((DirtyFlags & PlacementMode.NeedsRecalc)!=0)
				CreateGrid(gx, ref rect, ((int) DisplayInfo.m_dwFlags & cPrinterFlag)!=0);
			if ((wDockPos & Docked.Left)!=0)
			{
				nSize = ColumnCount*ItemWidth + he;
				if (nSize > rect.Width)
					return;
				borderRight = rect.Right;
				rect.Width = nSize;
			}
			else
			{
				nSize = RowCount*ItemHeight + he - ExtraHeight;
				if (nSize > rect.Height)
					return;
				borderRight = rect.Bottom;
				rect.Height = nSize;
			}

			// Center example: rect.X 0, far edge 200 and nSize 120 give X += 40. Right places the
			// grid flush against the far edge, less the title size.
			switch(AlignmentMode)
			{
				case ToolAlignment.Left:
					if ((wDockPos & Docked.Left)!=0)
						rect.X += sizeBorder.Width;
					else
						rect.Y += sizeBorder.Height;
					break;
				case ToolAlignment.Center:
					if ((wDockPos & Docked.Left)!=0)
						rect.X += (borderRight - rect.X - nSize)/2;
					else
						rect.Y += (borderRight - rect.Y - nSize)/2;
					break;
				case ToolAlignment.Right:
					if ((wDockPos & Docked.Left)!=0)
						rect.X = borderRight - nSize - sizeTitle.Width;
					else
						rect.Y = borderRight - nSize - sizeTitle.Height;
					break;
			}
		}
		#endregion

		#region Public Properties
		[EldevexDescription("LegendBoxBase.AutoSize"), NotifyParentProperty(true), DefaultValue(true)]
		public bool AutoSize 
		{
			get {return ((SysaVo.ChartFX.Base.IBarClient)BarHost).AutoSize;}
			set {((SysaVo.ChartFX.Base.IBarClient)BarHost).AutoSize = value;}
		}

		[EldevexDescription("LegendBoxBase.Docked"), DefaultValue(Docked.Right | Docked.Limits), NotifyParentProperty(true)]
		public Docked Docked 
		{
			get {return ((SysaVo.ChartFX.Base.IBarClient)BarHost).Docked;}
			set {((SysaVo.ChartFX.Base.IBarClient)BarHost).Docked = value;}
		}

		[EldevexDescription("LegendBoxBase.BackColor"), NotifyParentProperty(true)]
		public Color BackColor
		{
			// An empty custom colour lets the display info supply the tool background colour.
			get {return ((SysaVo.ChartFX.Base.IDisplayInfo)DisplayInfo).GetElementColor(SysaVo.ChartFX.Base.ElementColor.ToolBack,CustomBackColor);}
			set {CustomBackColor = value;Invalidate();}
		}

		[EldevexDescription("LegendBoxBase.Width"), NotifyParentProperty(true)]
		public int Width
		{
			get {return ((SysaVo.ChartFX.Base.IBarClient)BarHost).Width;}
			set {((SysaVo.ChartFX.Base.IBarClient)BarHost).Width = value;}
		}
		
		[EldevexDescription("LegendBoxBase.Height"), NotifyParentProperty(true)]
		public int Height
		{
			get {return ((SysaVo.ChartFX.Base.IBarClient)BarHost).Height;}
			set {((SysaVo.ChartFX.Base.IBarClient)BarHost).Height = value;}
		}
		
		[EldevexDescription("LegendBoxBase.Visible"), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), DefaultValue(false), Browsable(false)]
		public bool Visible
		{
			get {return ((SysaVo.ChartFX.Base.IBarClient)BarHost).Visible;}
			set {((SysaVo.ChartFX.Base.IBarClient)BarHost).Visible = value;}
		}

		[EldevexDescription("LegendBoxBase.DrawingArea"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DefaultValue(true), Browsable(false)]
		public bool DrawingArea
		{
			get { return BarHost.DrawingArea; }
			set 
			{
				BarHost.DrawingArea = value;
				// Changing the drawing area asks the chart for a fresh layout.
				SizeToFit();
			}
		}

		public virtual void SizeToFit()
		{
			DisplayInfo.NotifySetProp(SysaVo.ChartFX.Base.SetPropFlag.NewLayout | SysaVo.ChartFX.Base.SetPropFlag.Layout | SysaVo.ChartFX.Base.SetPropFlag.ClientResizeDC);
		}

		[Browsable(false), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public SysaVo.ChartFX.Base.IAdornment BorderObject 
		{
			// Returns null when no host is attached; the setter also repaints.
			get {return (BarHost != null) ? BarHost.BorderObject : null;}
			set {BarHost.BorderObject = value; Invalidate();}
		}

		public void Invalidate()
		{
			((SysaVo.ChartFX.Base.IBarClient)BarHost).Invalidate();
		}

		SysaVo.ChartFX.Base.IBarImpl SysaVo.ChartFX.Base.IBarClient.Bar 
		{
			get {return BarHost;}
		}

		#region Serialization
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeBackColor()
		{
			return !CustomBackColor.IsEmpty;
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeWidth()
		{
			// Width and height are persisted only when auto-size is off.
			return !((SysaVo.ChartFX.Base.IBarClient)BarHost).AutoSize;
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeHeight()
		{
			return !((SysaVo.ChartFX.Base.IBarClient)BarHost).AutoSize;
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeFont() 
		{
			return CustomFont != null;
		}
		
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeTextColor()
		{
			return !CustomTextColor.IsEmpty;
		}

		#endregion Serialization
		private Font CurrentFont
		{
			// Falls back from the custom font to the chart's font, and to a newly created default
			// when there is no display info.
			get { return (CustomFont != null) ? CustomFont : ((DisplayInfo!=null)? DisplayInfo.OwnerChart.adt: DrawingUtils.CreateDefaultFont()); }
		}
		[Browsable(false), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), Editor("SysaVo.ChartFX.Designer.CfxCollectionEditor,ChartFX.Designer, Version=6.2.1342.0", typeof(System.Drawing.Design.UITypeEditor))]
		public  TitleCollection Titles
		{
			get { return (TitleCollection)BarHost.TitleCollection; }
		}

		[Browsable(false)]
		public Font Font
		{
			get 
			{
				return CurrentFont;
			}
			set
			{
				// The previous custom font is disposed before the new one is stored, and the bar
				// frame is laid out again.
				DrawingUtils.DisposeFont(ref CustomFont, false);
				CustomFont = value;
				BarHost.RecalcFrameLayout(true);
			}
		}

		[EldevexDescription("LegendBoxBase.Flags"), NotifyParentProperty(true), Editor("SysaVo.ChartFX.Designer.ExternalEditor,ChartFX.Designer, Version=6.2.1342.0", typeof(System.Drawing.Design.UITypeEditor)), DefaultValueAttribute(LegendBoxFlag.ShowMenu)]
		public LegendBoxFlag Flags
		{
			get {return LegendFlags;}
			// The setter repaints the bar but does not set NeedsRecalc.
			set {LegendFlags = value; Invalidate();}
		}

		[EldevexDescription("LegendBoxBase.Alignment"), NotifyParentProperty(true), DefaultValue(ToolAlignment.Center)]
		public ToolAlignment Alignment
		{
			get {return AlignmentMode;}
			set
			{
				// Compact follows the mode, since a floating legend is not compact, and the grid
				// is marked for rebuilding before the repaint.
				AlignmentMode = value;
				BarHost.Compact = AlignmentMode!=ToolAlignment.Floating;
				DirtyFlags |= PlacementMode.NeedsRecalc;
				((SysaVo.ChartFX.Base.IBarClient)BarHost).Invalidate();
			}
		}

		[EldevexDescription("LegendBoxBase.ToolBorder"), NotifyParentProperty(true), DefaultValue(ToolBorder.None)]
		public ToolBorder ToolBorder
		{
			get {return BarHost.ToolBorder;}
			set 
			{
				BarHost.ToolBorder = value;
				BarHost.RecalcFrameLayout(true);
			}
		}

		[EldevexDescription("LegendBoxBase.TextColor"), NotifyParentProperty(true)]
		public Color TextColor
		{ 
			// An empty custom colour lets the display info supply the tool text colour.
			get {return DisplayInfo.GetElementColor(SysaVo.ChartFX.Base.ElementColor.ToolText, CustomTextColor);}
			set {CustomTextColor = value;((SysaVo.ChartFX.Base.IBarClient)BarHost).Invalidate();}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public HighlightToolSettings Highlight { get { return HighlightSettings; } }
		#endregion Public Properties
	}
}
