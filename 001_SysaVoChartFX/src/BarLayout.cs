using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;
using PaintFlags = SysaVo.ChartFX.Base.PaintBar;

namespace SysaVo.ChartFX
{
    internal partial struct BarLayout
    {
        // Bar Helpers
		static public Docked TopDock    = ChartHelpers.DockedFirst;
		static public Docked LeftDock   = ChartHelpers.DockedSecond;
		static public Docked BottomDock = ChartHelpers.DockedThird;
		static public Docked RightDock  = ChartHelpers.DockedFourth;

        // Initialization
        public void Reset()
        {
            // A new control is visible, and Mono calls SetVisibleCore only on a change, so the
            // flag starts set to match.
            Flags          = BarFlags.Borders | BarFlags.Visible;
            Dock           = Docked.Top;
            Dirty          = ChartOptions.ShowTitle | ChartOptions.ShowGrid;
            DockedSize     = new Rectangle(); 
        }

        // Load/Save
        public void Serialize(bool bStore,IPersistBase io,ref IBarClient CHARTBAR)
        {
            // Cleared before loading so a stale DCTInternal state cannot survive; the border flags
            // are rebuilt from the loaded Border below.
            Flags &= ~BarFlags.Borders;

            // General
            Dock              = (Docked)io.Serialize("Docked", (System.Enum)Dock, (System.Enum)default(Docked));
            Border            = (ToolBorder)io.Serialize("ToolBorder", (System.Enum)Border, (System.Enum)ToolBorder.None);
            io.Serialize("AutoSize", ref AutoSize, true);
            
            if((Flags & BarFlags.Titles)!=0)
                 Titles    = (TitleCollection)io.Serialize("Titles", Titles, "TitleCollection", ObjFlags.Serialize);
            
            io.Serialize("ID",       ref Id,     Id);

            // On load the derived DCTInternal flag is recomputed from Border and the compact and
            // panel flags, so the loaded state stays consistent.
            if(!bStore) SetGlobalBorderFlag();

            // Serialize bar client (this must happen last, so that it may
            // potentially refer to the bar)
            CHARTBAR          = (IBarClient)io.Serialize(null, CHARTBAR, null, ObjFlags.Reference);
        }

        private void DrawLegendAdornment(PaintBar pb, AdornmentItem i, ref Rectangle r, ref PaintInfo pi,
                                  IBarClient CHARTBAR, bool bRequestBackground, 
                                  bool bMeasure, bool bFillSolid, ref Rectangle rPaint)
        {
            // The bar's own adornment wins; the paint context's adornment is only the fallback
            // when none was set on the bar.
            IAdornment pb_adornment = Adornment;
            // Saved here because the background adornment may be nulled below and must be put back
            // after drawing.
            IAdornment pi_adornmentBack = pi.adornmentInfo.adornmentBack;

            if (pb_adornment == null)
            {
                pb_adornment = pi.adornment;
            }

            if (bRequestBackground)
            {
                pi.adornmentInfo.clrBack = CHARTBAR.BackColor;
                int A = pi.adornmentInfo.clrBack.A;

                if ((pb & PaintFlags.Panel) == 0)
                {
                    // Only a background with transparency needs the host to paint underneath; an
                    // alpha of 255 covers everything itself.
                    if (bMeasure && A != 255)
                    {
                        pi.adornmentInfo.host.PaintBackground(ref pi, ref rPaint, Border);
                    }
                }
                // An opaque or raised background is drawn without the separate background
                // adornment, unless a solid fill was requested.
                if (!bFillSolid && (A == 255 || Border == ToolBorder.Raised))
                {
                    pi.adornmentInfo.adornmentBack = null;
                }
            }
            else
            {
                // Without a background request the adornment draws only its frame over a
                // transparent color.
                pi.adornmentInfo.clrBack = Color.Transparent;
                pi.adornmentInfo.bNoBack = true;
            }

            pi.adornmentInfo.bNoAdornment = (pb & PaintFlags.DrawAdornment) == 0;
            pi.adornmentInfo.toolBorder = Border;
            // The adornment receives the dock side as its numeric parameter so it can orient the
            // border.
            pi.adornmentInfo.nParam = (int)Dock;

            pb_adornment.Draw(i, pi.gx, ref r, ref pi.adornmentInfo, ref pi);

            // Restores the caller's background adornment, which the measuring branch may have
            // cleared for an opaque or raised background.
            pi.adornmentInfo.adornmentBack = pi_adornmentBack;
        }

        // Measure
        public bool ShouldPaint(PaintBar pb)
        {
            // A bar with margins and no manual size is skipped for painting and hit testing; every
            // other request is allowed.
            if((pb & (PaintFlags.Paint | PaintFlags.Hittest)) !=0 &&
                 (Flags & BarFlags.Margins) !=0 &&
                 (Flags & BarFlags.ManualSize) == 0) return false;
            
            return true;
        }

        // Paint
        public bool PaintBar(PaintBar pb, ref PaintInfo pi, IBarClient CHARTBAR)
        {
            // Width, Height specified before the paint to accomodate things
            // like a gap in the toolbars. The bar border is not all that
            // should be drawn, for example.
            Rectangle rPaint = pi.r;

            Region cliprgn   = null;
            Region saveclip  = null;

            // With the Height flag the bar paints into its stored docked rectangle; the caller's
            // rectangle is restored near the end.
            if((pb & PaintFlags.Height)!=0) // Use specified width and height
            {
                pi.r = DockedSize;
            }

            // Determine if background should be drawn
            bool bBackgroundDrawn = (pb & PaintFlags.DrawBack)!=0;
            
            // See what type of message this is
            if(bBackgroundDrawn)
            {
                if( (pb & PaintFlags.Draw)==0)
                {
                    // Bars that draw their own internal border skip this pass; a bar with no
                    // border has nothing to measure.
                    if((Flags & BarFlags.DCTInternal)==0 && Border !=ToolBorder.None)
                    {
                        Rectangle r = pi.r;
                        // Panel requests measure against the compact rectangle rather than the
                        // full bar rectangle.
                        Rectangle rBk = ((pb & PaintFlags.Panel)!=0) ? CompactRect : r;

                        DrawLegendAdornment(pb,
                                        AdornmentItem.Window,
                                        ref r,
                                        ref pi, 
                                        CHARTBAR,
                                        bBackgroundDrawn,	// want to measure background?
                                        true,				// want to draw background
                                        false,				// dont fill the solid block, 
                                        ref rBk);

                        // The background has been handled, so later steps must not request it
                        // again.
                        bBackgroundDrawn = false;	// dont want to measure the background, we did it 
                    }

                    // Without the Client flag only the bar dimensions were wanted, so layout stops
                    // here.
                    if((pb & PaintFlags.Client)==0)
                    {
                        // Just need the bar dimensions
                        return true; // end the layout
                    }
                }
            }

            // Locals
            bool  bHorz      = (Dock & Docked.Horz) != 0;
            bool  bVert      = (Dock & Docked.Vert) != 0;
            IAdornment aBack = Adornment;

            if(aBack==null) aBack = pi.adornment;

            // Initialization
            if((Dirty & ChartOptions.ShowGrid)!=0)
            {
                // ShowGrid and ShowLegend in Dirty mark the adornment and layout as stale; they
                // are refreshed before margins are computed.
                UpdateAdornment(aBack, CHARTBAR);
            }
            if((Dirty & ChartOptions.ShowLegend)!=0)
            {
                UpdateLayout(CHARTBAR);
            }

        	// Get Margins
        	Size sizeMargins = new Size(0, 0);
	        Size sbMargins = new Size(0, 0);

			// Initialize 'GetSize'
			Rectangle rClient = pi.r;
			// Display margins apply along the bar's length only: horizontally for a horizontal
			// dock, vertically for a vertical one.
			if((Flags & BarFlags.DCTPanel)!=0)
            {
				if (DisplayInfo != null)
				{
					DisplayInfo.GetMargins(ref sizeMargins, ref sbMargins);
					
					if(bHorz)
					{			
						rClient.X     += sizeMargins.Width;
						rClient.Width -= sizeMargins.Width + sbMargins.Width;
					}
					else if(bVert)
					{
						rClient.Y     += sizeMargins.Height;
						rClient.Height-= sizeMargins.Height + sbMargins.Height;
					}
				}
            }

            // Compact display for panes?
            bool bDCTDisplay = (Flags & BarFlags.DCTInternal)!=0;
            bool bDCTPanel   = (bDCTDisplay || (pb & PaintFlags.Client)!=0);
            // The margins from DisplayInfo are replaced here by Padding; from this point they are
            // the bar's own insets.
            sizeMargins.Width= Padding.left;
            sizeMargins.Height=Padding.top;
            sbMargins.Width  = Padding.right;
            sbMargins.Height = Padding.bottom;

            // Apply bar margins if doing panels, don't if just calculating things
            if(bDCTPanel)
            {
                sizeMargins.Width  += Margins.left;
                sizeMargins.Height += Margins.top;
                sbMargins.Width    += Margins.right;
                sbMargins.Height   += Margins.bottom;
            }

			// Compact display lets the bar client compute the client area and both margins;
			// otherwise internal borders trim the length by the margins.
			if((Flags & BarFlags.DCTDisplay)!=0)
			{
                CHARTBAR.GetCompactDisplay(
                    pi.gx,		// painting context
					Dock,       // Docked parameter
					ref rClient,// Will contain client area of CHARTBAR
					ref sizeMargins,  // Will contain display margins
					ref sbMargins     // Will contain scrollbar margins
                );
            } else if((Flags & BarFlags.DCTInternal)!=0)
            {
                if(bHorz)
                {
                    rClient.X     += sizeMargins.Width;
                    rClient.Width -= sizeMargins.Width + sbMargins.Width;
                } else if(bVert)
                {
                    rClient.Y     += sizeMargins.Height;
                    rClient.Height-= sizeMargins.Height + sbMargins.Height;
				}
            }

            // Background? - must laydown background without margins
			bool bNoBackground = false;
            // When the Client flag is set the background is skipped now, since the caller paints
            // again in DrawBack mode.
            if((pb & PaintFlags.Client)==0)
            {
				if(Border!=ToolBorder.Raised)
				{
					pi.adornmentInfo.host.PaintBackground(ref pi, ref pi.r, Border);
				} else
				{
					// A raised border paints its own background, so DrawBack is cleared to stop a
					// second fill.
					PaintBackground(CHARTBAR, ref pi, ref pi.r, true);

					// Remove the background flag since we've drawn the background
					pb &= ~PaintFlags.DrawBack;
				}
			} else // will call in again with the DrawBack mode
			{
				bNoBackground = true;
			}

            // 'rClient' contains the base client area of CHARTBAR 
            LastBounds = rClient;

            // Apply margins to client area
            if(bDCTDisplay)
            {
                // Compact margins lie across the bar: height for horizontal docks, width for
                // vertical ones. The compact client already has its own size (GetCompactDisplay)
                // and the bar's layout added the margins to it (gk), so they only move it.
                if(bHorz)
				{
					rClient.Y += sizeMargins.Height;
				} else if(bVert)
				{
					rClient.X += sizeMargins.Width;
				}

				Padding.InflateRectangle(ref rClient);
            }

			// Adjust the client margin to account for the seperator
			int n; int nSB; 
            // The separator gap is given in screen units and is converted for the output device
            // first.
            if(ScreenGap!=0)
            {
                n  = DisplayInfo.XScrToPrn(ScreenGap);
                // Compact bars take the whole gap on one side; others split it, e.g. a gap of 10
                // moves the client 5 in and shrinks it by 10.
                nSB= bDCTDisplay ? n : n / 2;
                // A compact client already has its own size and place across the bar
                // (GetCompactDisplay) and the bar's layout added the gap to it (gk): it is only
                // kept out of the gap, which stays on the side facing the chart.
                bool bFarDock = (Dock & BottomDock) != 0;
                if(bHorz)
                {
                    if(!bDCTDisplay)
                    {
                        rClient.Height -= n;
                        rClient.Y += nSB;
                    }
                    else if(bFarDock)
                        rClient.Y = Math.Max(rClient.Y, pi.r.Y + n + sizeMargins.Height);
                    else
                        rClient.Y = Math.Min(rClient.Y, pi.r.Bottom - n - sbMargins.Height - rClient.Height);
                } else if(bVert)
                {
                    if(!bDCTDisplay)
                    {
                        rClient.Width -= n;
                        rClient.X += nSB;
                    }
                    else if(bFarDock)
                        rClient.X = Math.Max(rClient.X, pi.r.X + n + sizeMargins.Width);
                    else
                        rClient.X = Math.Min(rClient.X, pi.r.Right - n - sbMargins.Width - rClient.Width);
                }
            }

            // Draw outer region - must draw with the margins
            if(aBack!=null)
            {
                bool bBorder = bDCTPanel && Border != ToolBorder.None;
                if( bBorder )
                {
                    bool bRequestBackground;
                    Rectangle r;
                    AdornmentItem adornBack;

                    // From here on out we want to draw background ourselves
                    bRequestBackground = bBackgroundDrawn;

                    r      = rClient;

                    // A compact bar draws its border along the inflated client edge and always
                    // requests a background.
                    if(bDCTDisplay)
                    {  
                        // Apply draw adornment along near edge
                        Margins.InflateRectangle(ref rClient);
                        adornBack = AdornmentItem.Border;
                        
                        bRequestBackground = true;
                    } else
                    {
                        // Apply draw adornment along outer 
                        rClient= pi.r;
                        // Otherwise the border wraps the whole bar rectangle.
                        adornBack=AdornmentItem.Window; 
                    }
                    
                    // Draw border with background
                    DrawLegendAdornment(pb, 
                                        adornBack,
                                        ref rClient, 
                                        ref pi, 
                                        CHARTBAR,
                                        bRequestBackground, // want to measure background
                                        bNoBackground,     // Need to draw base layer?
                                        false,			   // dont want to fill the solid block
                                        ref rClient);	   // bordered rect - DrawLegendAdornment calcs new one
                    
                    if(!bDCTDisplay)
                    {
                        // Reduce rClient by inner margin to get around border margin
                        rClient = r;
						// Rebuilds the client from the rectangle saved before the border call,
						// then removes the inner margin.
						Margins.DeflateRectangle(ref rClient, bVert, bHorz);
                    }
                    
                    bBackgroundDrawn = false;
                    
                    // Remove the background flag since we've drawn the background
                    pb &= ~PaintFlags.DrawBack;
                }
            }

            // Adornment panes leave background drawing to the adornment.
            if(bBackgroundDrawn && (Flags & BarFlags.AdornmentPane)==0)
            {
                PaintBackground(CHARTBAR, ref pi, ref rClient, bNoBackground);
                pb &= ~PaintFlags.DrawBack;
            }
            
            bool bCancel;

            // Tool bar border
            if((pb & PaintFlags.Draw)!=0)
            {
                // Clip around the border when drawing the background
                if((pb & PaintFlags.Client)!=0)
                {
                    Graphics gx = pi.gx.Graphics;
                    if(gx!=null)
                    {
                        // If we clip then back up the clip
                        cliprgn = pi.gx.Clip;
                        // Clips drawing to the bar rectangle; the previous clip is kept in cliprgn
                        // and put back after painting.
                        saveclip= new Region(pi.r);
                        pi.gx.Clip=saveclip;
                    }
                }

                if(Titles!=null)
                {
                    CHARTBAR.BarEvent(BarEvent.GetDataProvider, pi.gx);
                    
                    Rectangle rMarg = rClient;
                    Padding.DeflateRectangle(ref rMarg);
                                        
                    // The distances between the full and padded client areas give the margin
                    // strips where titles are drawn.
                    Rectangle[] margin_areas = DrawingUtils.GetRectangleDistances(ref rClient, ref rMarg, 0);

	                Titles.DrawAll(new MarkerPaint(pi.gx), margin_areas);

                    // A raised border keeps its height and moves only the top edge; other borders
                    // use the whole padded rectangle.
                    if(Border == ToolBorder.Raised)
                        rClient.Y = rMarg.Y; // Get raised border area only
                    else
                        rClient = rMarg;
                }
                
                // Go ahead and draw bar background on CHARTBAR
                pi.rClient = rClient;
                bCancel = CHARTBAR.PaintClient(pb, ref pi);

                // Reset clip for the rest of the bars
                if(saveclip!=null)
                {                    
                    // The clip is restored before either region is disposed, since the graphics
                    // object still holds saveclip.
                    pi.gx.Clip = cliprgn;

                    if(cliprgn!=null)
                    {
                        cliprgn.Dispose();
                        cliprgn = null;
                    }

                    saveclip.Dispose();
                    saveclip = null;
                }
            }
            else
            {
                bCancel = true;
            }

            // As if 'size' was specified, restore the size
            if((pb & PaintFlags.Height)!=0) pi.r = rPaint;

            // After painting, the bar's docked size is removed from the remaining chart area, e.g.
            // a top bar 30 high moves Y by 30 and cuts Height by 30.
            if ((Dock & TopDock) != 0)
            {
                int nDH = DockedSize.Height;
                // Only the top or left dock moves the origin; the other side of each pair just
                // shrinks the area.
                if (Dock == Docked.Top) { pi.r.Y += nDH; }
                pi.r.Height -= nDH;
            }
            else if ((Dock & LeftDock) != 0)
            {
                int nDW = DockedSize.Width;
                if (Dock == Docked.Left) { pi.r.X += nDW; }
                pi.r.Width -= nDW;
            }

            return bCancel;
        }

        // Paint Helper
	    internal void PaintBackground(IBarClient CHARTBAR, ref PaintInfo pi, ref Rectangle rFill, bool bNoBackground)
        {
            Color clrBack = CHARTBAR.BackColor;

            // Background
            if(clrBack.A!=255)
            {
                if(bNoBackground) 
                {
                    if(pi.adornmentInfo.host != null)
                    {
                        pi.adornmentInfo.host.PaintBackground(ref pi, ref pi.r, Border);
                    }
                }
            }
            // The fallback adornment is drawn whatever the alpha; the host background is painted
            // first only for a transparent color.
            DrawingUtils.DrawAdornmentFallback(ref pi, ref rFill, pi.adornmentBack, clrBack);
        }

        // Get Size
        internal Size GetInsetSize()
        {
            // Total inset on each axis, e.g. padding 2+2 and margins 3+3 give a width of 10.
            return new Size(
                            Padding.left + Padding.right   + Margins.left + Margins.right,
                            Padding.top  + Padding.bottom  + Margins.top  + Margins.bottom
                           );
        }

        public bool ApplyProperty(SetPropFlag flags, IBarClient CHARTBAR)
        {
            if((flags & (SetPropFlag.DataProviderTouched | SetPropFlag.DataProviderModified))!=0)
            {
                Dirty |= ChartOptions.ShowLegend;
                // With AutoSize on, data changes also flag ShowMarkers so the size is recomputed.
                if(AutoSize != false)
                    Dirty |= ChartOptions.ShowMarkers;

                //forward to bar client
                CHARTBAR.BarEvent(BarEvent.ImModified, true);
            }
            return false;
        }

        // Sizing
        public void ShrinkBounds(ref Rectangle r, bool ext)
        {
            // Margins are removed only when ext is set; Padding is always removed.
            if(ext)
				Margins.DeflateRectangle(ref r);
            
            Padding.DeflateRectangle(ref r);
        }
        
        // Dock
        public void SetDock(Docked b)
        {
            Dock = b;
            // A dock change makes title, legend and grid state stale.
            Dirty |= ChartOptions.ShowTitle | ChartOptions.ShowLegend
                  |  ChartOptions.ShowGrid;

            if(AutoSize!=false)
                Dirty |= ChartOptions.ShowMarkers;
        }

        void SetGlobalBorderFlag()
        {
            // DCTInternal is set only for a compact or panel bar that is not raised; raised
            // borders draw through the host path.
            if((Border != ToolBorder.Raised)&&(Flags & (BarFlags.DCTDisplay | BarFlags.DCTPanel))!=0)
                Flags|=BarFlags.DCTInternal;
            else
                Flags &= ~BarFlags.DCTInternal;
                
            Dirty |= ChartOptions.ShowGrid;
            if(AutoSize!=false)
                Dirty |= ChartOptions.ShowMarkers;
        }

        // Properties
        public bool Compact
        {
            get
            { 
                return (Flags & BarFlags.DCTDisplay)!=0;
            }
            set
            {
                if(value) 
                    Flags |= BarFlags.DCTDisplay;
                else
                    Flags &=~BarFlags.DCTDisplay;

                // Changing the compact flag has to refresh the derived border flag and the dirty
                // state.
                SetGlobalBorderFlag();
            }
        }

        public ToolBorder Border2
        {
            get
            {
                return Border;
            }
            set
            {
                Border=value;
                // We need to check some flags after setting the border
                SetGlobalBorderFlag();
            }
        }

        public bool HasMargins
        {
            get
            {
                return (Flags & BarFlags.DCTPanel)!=0;
            }
            set
            {
                if(value)
                    Flags |= BarFlags.DCTPanel;
                else
                    Flags &=~BarFlags.DCTPanel;

                SetGlobalBorderFlag();
            }
        }
        //interface members
        public Docked           Dock;
		public ToolBorder       Border;
        public bool             AutoSize;
        public TitleCollection  Titles;        
        public int              Id;

	    public RECT             Margins;
	    public RECT             Padding;   // as dev pixels

	    public Rectangle        DockedSize;
	    public Rectangle        CompactRect;
	    public Rectangle        LastBounds;    // Client area of CHARTBAR
        public int              Extent;
        public int              Offset;

        // This is where user specified adornment is kept
        public IAdornment       Adornment; 

        public IDisplayInfo     DisplayInfo;

        public BarFlags         Flags;
        public ChartOptions     Dirty;
        internal int            ScreenGap;
        internal Size           MinSize;
        private int             layoutState;

	};
}
