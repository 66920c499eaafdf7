/*
 * Lays out and paints a frame that hosts dockable bars around a client area, with an optional main
 * adornment (border) and an optional back adornment. LayoutFrame works out the adornment and bar
 * layout and stores it in drawRect, rectBack, layoutOffset, mainRect and the frameFlags bits.
 * PaintFrame reads those fields and bits to draw the adornment and the bars, so a layout pass has
 * to run before painting. LayoutAndPaint chains flag computation, a full layout, frame and client
 * painting, and a lighter second layout; CreateBitmap and DrawToMetafile drive it against an
 * offscreen surface. ContainerFrame takes its bars and client rectangle from a Windows Forms
 * container.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Imaging;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal abstract partial class FrameBase : IPersistable, IFrame
	{
		/// <summary>
		/// Span of the visible docked bars on each side, rebuilt by ComputeDockedInsets;
		/// LayoutFrame compares the old and new values to decide whether the client gets a Begin
		/// notification.
		/// </summary>
		internal RECT dockedInsets;
		internal IFrameClient frameClient;
		internal IAdornmentHost adornmentHost;
		internal IAdornment currentAdornment;
		internal IAdornment backAdornment;
		internal Rectangle drawRect;
		internal Rectangle rectBack;
		internal Point layoutOffset;
		/// <summary>
		/// Bits used here: Background is set when the adornment is Flat, Foreground when layout
		/// produced a draw rectangle, and Border when a new-bitmap request arrived while layout was
		/// skipped; LayoutFrame only does real work when Shadow is set.
		/// </summary>
		internal RenderFlags frameFlags;
		internal Rectangle mainRect;
		/// <summary>
		/// While this is nonzero, LayoutFrame returns at once and leaves every layout field
		/// unchanged.
		/// </summary>
		private int ignoreLayoutCount;
		private Title currentTitle;

		protected abstract IEnumerable Bars
		{
			get;
		}

		protected abstract Rectangle ClientRectangle
		{
			get;
		}
		
		/// <summary>
		/// Raises the ignore count before disposing, so layout stays suppressed from then on and
		/// does not touch the disposed adornments.
		/// </summary>
		internal void ReleaseAdornments()
		{
			IgnoreLayout++;

			if (currentAdornment != null)
			{
				currentAdornment.Dispose();
				currentAdornment = null;
			}
			if (backAdornment != null)
			{
				backAdornment.Dispose();
				backAdornment = null;
			}
		}
		
		public IAdornment Adornment
		{
			get
			{
				return currentAdornment;
			}
			// Attaches the host, refreshes the Background bit from the adornment's Flat flag, and
			// asks the host for a full relayout.
			set
			{
				currentAdornment = value;
				if (currentAdornment != null)
				{
					currentAdornment.Host = adornmentHost;
				}
				UpdateAdornmentFlags(currentAdornment);
				adornmentHost.RecalcLayout(true);
			}
		}		

		public IAdornment AdornmentBack
		{
			get
			{
				return backAdornment;
			}
			// Lays the back adornment out against the current drawRect and rectBack only; the
			// frame itself is not relaid.
			set
			{
				backAdornment = value;
				if (backAdornment != null)
				{
					backAdornment.RecalcLayout(AdornmentItem.All, ref drawRect, ref rectBack, 0);
				}
			}
		}

		IFrameAmbient IFrame.Ambient
		{
			get
			{
				return frameClient;
			}
		}

		bool IFrame.FullBorder
		{
			get
			{
				return (frameFlags & RenderFlags.Foreground) != 0;
			}
		}

		public int IgnoreLayout
		{
			get
			{
				return ignoreLayoutCount;
			}
			set
			{
				ignoreLayoutCount = value;
			}
		}

		abstract public void Add(IBar bar, bool bKnown, bool bDesignMode);
		abstract public void PostAdd(IBar bar);		

		public IAdornment GetAdornmentInfo(ref AdornmentInfo info)
		{
			frameClient.GetAdornmentInfo(ref info);
			return currentAdornment;
		}
		
		public void RecalcLayout(IGraphicsEx gx, LayoutFlag flags)
		{
			Rectangle r = ClientRectangle;

			this.LayoutFrame(gx, flags, ref r);
		}

		/// <summary>
		/// Works on r in place: the adornment shrinks it to the inner area, bars carve their docked
		/// space out of it, and the remainder becomes the client area.
		/// </summary>
		public void LayoutFrame(IGraphicsEx gx, LayoutFlag flags, ref Rectangle r)
		{
			if (IgnoreLayout != 0)
				return;

			//
			// recalculate adornment
			//
			IAdornment goAdn = currentAdornment;

			// Without the Shadow bit, a NewBitmap request is only remembered in the Border bit, so
			// the next full layout reapplies the adornment flags.
			if ((frameFlags & RenderFlags.Shadow) == 0)
			{
				if ((flags & LayoutFlag.NewBitmap) != 0)
					frameFlags |= RenderFlags.Border;

				return;
			}

			// An empty rectangle lays out nothing, and the previous layout results stay in place.
			if (r.Width == 0 || r.Height == 0)
				return;

			// The default border replaces the adornment for this pass only; currentAdornment is
			// untouched, and NewBitmap forces the flags to be recomputed for it.
			if ((flags & LayoutFlag.MakeNoBorder) != 0)
			{
				goAdn = this.CreateDefaultBorder();
				flags |= LayoutFlag.NewBitmap;
			}

			if ((flags & LayoutFlag.NewBitmap) != 0 || (frameFlags & RenderFlags.Border) != 0)
			{
				frameFlags &= ~RenderFlags.Border;
				UpdateAdornmentFlags(goAdn);
			}

			// Snapshot of the previous insets, compared after recomputation.
			RECT rExtBar = dockedInsets;

			ComputeDockedInsets();

			bool bDraw, bFillDraw;

			// A Flat adornment fixes the draw rectangle from the start; otherwise the first bar
			// that reports m_bCalcDraw as false supplies it.
			bDraw = bFillDraw = (frameFlags & RenderFlags.Background) != 0;

			drawRect = r;
			rectBack = r;

			// Mode 0 layout: the adornment shrinks r to its inner area and writes its background
			// rectangle into rectBack.
			if (goAdn != null)
				goAdn.RecalcLayout(AdornmentItem.Complete, ref r, ref rectBack, 0);

			BarLayoutEventArgs e = new BarLayoutEventArgs(goAdn, this.adornmentHost, ref r, gx, flags);

			e.m_rectBack = rectBack;
			if (bFillDraw)
				e.m_bFixDraw = false;

			if (! dockedInsets.Equals(rExtBar))
			{
				frameClient.LayoutClient(e, LayoutClientState.Begin);
			}

			PaintBar pFlags = 0;

			// If both bits are present, IncludeFixed wins: flags with IncludeFixed and
			// IncludeFloat give pFlags IsFixed only.
			if ((flags & (LayoutFlag.IncludeFixed | LayoutFlag.IncludeFloat)) != 0)
			{
				if ((flags & LayoutFlag.IncludeFixed) != 0)
					pFlags |= PaintBar.IsFixed;
				else
					pFlags |= PaintBar.IsFloat;
			}

			if ((flags & LayoutFlag.NoClient) == 0)
			{
				IBar bar;
				foreach (object o in Bars)
				{
					bar = o as IBar;
					if (bar != null)
					{
						IBarClient iBar = bar;
						if (iBar.Visible)
						{
							if (pFlags == 0 || bar.PaintTest(pFlags))
							{
								bar.RecalcLayout(e);

								// Only the first qualifying bar sets drawRect, because bDraw stays
								// true for all later bars.
								if (! bDraw)
								{
									if (! e.m_bCalcDraw)
									{
										bDraw = true;
										drawRect = e.m_rectDraw;
									}
								}
							}
						}
					}
				}
			}

			// When no bar supplied a draw rectangle and the adornment is not Flat, the whole
			// remaining rectangle becomes drawRect and the adornment is laid out around it in mode
			// 1.
			if ((flags & LayoutFlag.IncludeFloat) != 0)
			{
				if (! bDraw && ! bFillDraw)
				{
					Rectangle rcNew;
					rcNew = e.m_rect;
					drawRect = e.m_rect;
					if (goAdn != null)
						goAdn.RecalcLayout(AdornmentItem.Complete, ref e.m_rect, ref rcNew, 1);
				}
			}

			if (bDraw)
				frameFlags |= RenderFlags.Foreground;
			else
				frameFlags &= ~RenderFlags.Foreground;

			// Bars may have changed the background rectangle in the event args during their
			// layout.
			rectBack = e.m_rectBack;

			if (backAdornment != null)
				backAdornment.RecalcLayout(AdornmentItem.All, ref drawRect, ref rectBack, 0);

			layoutOffset = e.m_rect.Location;
			// With NoUpdate, the client gets Ok and mainRect is replaced outright; otherwise it
			// gets End and is invalidated, and mainRect keeps its location and takes only the new
			// size.
			if ((flags & LayoutFlag.NoUpdate) == 0)
			{
				frameClient.LayoutClient(e, LayoutClientState.End);
				frameClient.Invalidate();
				mainRect.Size = e.m_rect.Size;
			}
			else
			{
				frameClient.LayoutClient(e, LayoutClientState.Ok);
				mainRect = e.m_rect;
			}
		}
		
		/// <summary>
		/// Stream format: for each saved bar, _Pos=1, then _ID (the bar ID, or -1 for an unknown
		/// bar), then _Contents; a final _Pos=0 ends the list. Unknown bars are written only when
		/// the AddUnknownBars mask bit is set. Loading reads until _Pos is 0. An ID of -1 creates a
		/// plain BarControl; any other ID asks the client for the known bar. Both adornments follow
		/// the bar list in either direction.
		/// </summary>
		void IPersistable.Serialize(bool save, IPersistBase pb)
		{
			short io = 1;
			int nID;
			IBar bar;
			bool bKnown;

			if (save)
			{
				int addUnknownBars = pb.FileMask & (int)FileMask.AddUnknownBars;

				foreach (object o in Bars)
				{
					bar = o as IBar;

					if (bar != null)
					{
						if ((bar.Flags & BarFlags.Known) != 0)
						{
							nID = bar.ID;
						}
						else
						{
							nID = -1;
							if (addUnknownBars == 0)
								continue;
						}

						pb.Serialize("_Pos", ref io, (short) 0);
						pb.Serialize("_ID", ref nID, 0);
						pb.Serialize("_Contents", bar, "DockableBar", ObjFlags.AltForm);
					}
				}

				io = 0;
				pb.Serialize("_Pos", ref io, (short) 0);
			}
			else
			{
				nID = 0;
				for (;;)
				{
					pb.Serialize("_Pos", ref io, (short) 0);
					if (io == 0)
						break;
					pb.Serialize("_ID", ref nID, 0);
					if (nID != -1)
					{
						bar = frameClient.CreateKnownBar(nID);
						bKnown = true;
					}
					else
					{
						bar = new BarControl();
						bKnown = false;
					}

					bar = (IBar)pb.Serialize("_Contents", bar, "DockableBar", ObjFlags.AltForm);
					Add(bar, bKnown, false);
				}
			}
			currentAdornment = (IAdornment)pb.Serialize("_Adornment", currentAdornment, null, ObjFlags.AltForm | ObjFlags.New);
			backAdornment = (IAdornment)pb.Serialize("_AdornmentBack", backAdornment, null, ObjFlags.AltForm | ObjFlags.New);
			// After loading, the host is reattached and the Background bit refreshed; no relayout
			// happens here.
			if (! save)
			{
				if (currentAdornment != null)
				{
					currentAdornment.Host = adornmentHost;
				}
				UpdateAdornmentFlags(currentAdornment);
			}
		}		

		internal IAdornment CreateDefaultBorder()
		{
			IAdornment ad = new DefaultBorder();
			ad.Host = adornmentHost;
			return ad;
		}

		/// <summary>
		/// Expects a current title. Passing true clears both title bits and drops the reference, so
		/// later paint calls skip toggling; passing false clears only the RAND bit.
		/// </summary>
		internal void ToggleTitle(bool b)
		{
			if (b)
			{
				currentTitle.flagsValue &= ~(TitleFlag.MBI | TitleFlag.RAND);
				currentTitle = null;
			}
			else
			{
				currentTitle.flagsValue &= ~TitleFlag.RAND;
			}
		}
		
		internal PaintBar PaintAdornment(IGraphicsEx gx, ref Rectangle r, PaintBar paintBar)
		{
			// Draws the main adornment only when the last layout did not set Foreground, marking
			// the paint as non-client.
			if ((frameFlags & RenderFlags.Foreground) == 0 && currentAdornment != null)
			{
				PaintInfo pi;
				
				pi = new PaintInfo();
				pi.gx = gx;
				pi.paintBar = paintBar | PaintBar.InNCPaint;
				this.GetAdornmentInfo(ref pi.adornmentInfo);
				if (currentTitle != null)
				{
					this.ToggleTitle(true);
				}
				currentAdornment.Draw(AdornmentItem.Complete, gx, ref r, ref pi.adornmentInfo, ref pi);
			}
			
			return paintBar;
		}

		/// <summary>
		/// DisableChildPaints skips every bar; otherwise a fixed or float filter is applied through
		/// PaintTest. Bars paint with pi.paintBar, not the value passed in.
		/// </summary>
		private void PaintBars(PaintBar paintBar, ref PaintInfo pi)
		{
			if ((paintBar & PaintBar.DisableChildPaints) != 0)
				return;

			IBar bar;
			foreach (object o in Bars)
			{
				bar = o as IBar;
				if (bar != null)
				{
					IBarClient iBar = (IBarClient) bar;
					if (iBar.Visible)
					{
						if ((paintBar & (PaintBar.IsFixed | PaintBar.IsFloat)) == 0 || bar.PaintTest(paintBar))
						{
							bar.Paint(pi.paintBar, ref pi);
						}
					}
				}
			}
		}		
		
		/// <summary>
		/// Returns the incoming flags, with DoFrameBack removed for manual draws. r comes back as
		/// mainRect.
		/// </summary>
		public PaintBar PaintFrame(IGraphicsEx gx, ref Rectangle r, PaintBar paintBar)
		{
			PaintInfo pi;
			bool bFillDraw;

			pi = new PaintInfo();
			pi.gx = gx;
			pi.rMain = mainRect;
			bFillDraw = (frameFlags & RenderFlags.Background) != 0;
			
			IAdornment goAdn = currentAdornment;
			// Same condition as MakeNoBorder in ComputeLayoutFlags: a non-bitmap fixed or float
			// paint with an adornment lacking OptBorder draws the default border instead, treated
			// as Flat.
			if ((paintBar & PaintBar.IsBitmapPaint) == 0
				&& (paintBar & (PaintBar.IsFixed | PaintBar.IsFloat)) != 0
				&& goAdn != null
				&& (goAdn.Flags & AdornmentFlags.OptBorder) == 0)
			{
				goAdn = this.CreateDefaultBorder();
				bFillDraw = true;
			}
			
			if ((paintBar & PaintBar.ForManualDraw) != 0)
				paintBar |= PaintBar.DoFrameBack;

			PaintBar origPaintBar = paintBar;

			pi.adornment = goAdn;
			
			frameClient.GetAdornmentInfo(ref pi.adornmentInfo);

			if ((paintBar & PaintBar.AllowBranding) != 0)
				pi.adornmentInfo.clrExternal = Color.White;

			// Originals are saved because adornmentInfo is modified below and partly restored
			// before the adornment is drawn.
			Color clrBackOrig = pi.adornmentInfo.clrBack;
			IAdornment iBackAdorn = pi.adornmentInfo.adornmentBack;
			
			if ((paintBar & PaintBar.ForManualDraw) != 0)
			{
				// clear DoFrameBack, set the temporary paint flag

				origPaintBar &= ~PaintBar.DoFrameBack;
				pi.paintBar = paintBar | PaintBar.IsInNCPaintTempFlag;

				if (currentTitle != null)
					this.ToggleTitle(true);

				if (goAdn == null)
				{
					// just paint background
					DrawingUtils.DrawAdornmentFallback(ref pi, ref rectBack, backAdornment, clrBackOrig);
				}
				else
				{
					// Flat case: the adornment is laid out over r in mode 1 to find the background
					// rectangle, the background is painted, and then the bars are painted.
					if (bFillDraw)
					{
						pi.adornmentInfo.rBack = r;
						Rectangle rTmpFrame = r;
						goAdn.RecalcLayout(AdornmentItem.Complete,
							ref rTmpFrame,
							ref pi.adornmentInfo.rBack, 1);
						pi.adornmentInfo.ptOffset = pi.adornmentInfo.rBack.Location;

						pi.paintBar |= PaintBar.InNCPaint | PaintBar.IsFrameBack;
						DrawingUtils.DrawAdornmentFallback(ref pi, ref rectBack, backAdornment, clrBackOrig);

						pi.paintBar &= ~(PaintBar.InNCPaint | PaintBar.NoFrameInfoUpdate);
						PaintBars(paintBar, ref pi);
					}
				}
			}
			// The adornment draws over drawRect when layout set Foreground or the caller asked for
			// the draw rectangle; either way r is overwritten with drawRect.
			if (((frameFlags & RenderFlags.Foreground) != 0)
			    || ((paintBar & PaintBar.ReturnDrawRect) != 0))
			{
				pi.adornmentInfo.clrBack = clrBackOrig;
				pi.adornmentInfo.bNoBack = bFillDraw;
				if (bFillDraw)
					pi.adornmentInfo.adornmentBack = iBackAdorn;

				pi.adornmentInfo.toolBorder = ToolBorder.None;

				r = drawRect;
				if (goAdn != null)
					goAdn.Draw(AdornmentItem.Complete, pi.gx, ref r, ref pi.adornmentInfo, ref pi);
			}

			// restore title rect
			if (currentTitle != null)
				this.ToggleTitle(false);

			pi.paintBar = paintBar | PaintBar.IsInNCPaintTempFlag | PaintBar.IsBitmapPaint;
			// into a bitmap the bars are drawn here, border and client, at their docked places
			// (on screen they are child controls that paint themselves)
			if ((paintBar & PaintBar.IsBitmapPaint) != 0)
				pi.paintBar |= PaintBar.BorderAndClient | PaintBar.Height;
			if (bFillDraw)
				pi.paintBar |= PaintBar.IsFrameBack;
			pi.r = r;
			PaintBars(paintBar, ref pi);

			r = mainRect;
			
			return origPaintBar;
		}
		
		/// <summary>
		/// Each visible non-floating bar assigns, rather than adds, its span to its side, so the
		/// last bar on a side wins: top bars of 20 then 30 give top=30.
		/// </summary>
		protected void ComputeDockedInsets()
		{
			dockedInsets.left = dockedInsets.top = dockedInsets.right = dockedInsets.bottom = 0;
			int pos;
			Docked dock;
			IBar bar;
			
			foreach (object o in Bars)
			{
				bar = o as IBar;
				if (bar != null)
				{
					IBarClient iBar = (IBarClient) bar;
					if (iBar.Visible)
					{
						dock = iBar.Docked;
						if ((dock & Docked.Floating) == 0)
						{
							pos = iBar.BarEvent(BarEvent.GetSpan, null);
							switch (dock)
							{
								case Docked.Left:
									dockedInsets.left = pos;
									break;
								case Docked.Top:
									dockedInsets.top = pos;
									break;
								case Docked.Right:
									dockedInsets.right = pos;
									break;
								case Docked.Bottom:
									dockedInsets.bottom = pos;
									break;
							}
						}
					}
				}
			}
		}
		
		protected void UpdateAdornmentFlags(IAdornment ad)
		{
			if (ad != null && (ad.Flags & AdornmentFlags.Flat) != 0)
			{
				frameFlags |= RenderFlags.Background;
			}
			else
			{
				frameFlags &= ~RenderFlags.Background;
			}
		}

		/// <summary>
		/// Returns -1 (append; Add skips SetChildIndex) when the bar's order value is 0. Otherwise
		/// it returns the index of the first bar with a higher value: orders 1,3,5 and a new bar of
		/// 4 give 2. Scanning stops at the first non-bar entry.
		/// </summary>
		protected int GetInsertIndex(IBar pos)
		{
			int nTest = ((IBarClient) pos).BarEvent(BarEvent.ReOrder, null);

			if (nTest == 0)
				return -1;

			// find the first control in the array that has a higher value
			// and insert to the left of that, otherwise, tack it on the end.
			int c = 0;
			IBar bar;
			
			foreach (object o in Bars)
			{
				bar = o as IBar;
				if (bar == null)
					break;
				
				if (((IBarClient) bar).BarEvent(BarEvent.ReOrder, null) > nTest)
					return c;
				c++;
			}
			return c;
		}

		/// <summary>
		/// Runs a full layout with NoUpdate, so mainRect is set outright, then notifies the client
		/// with Partial. flagsLightWeight is returned for the later relayout.
		/// </summary>
		public void ComputeLayoutFlags(IGraphicsEx gx, ref Rectangle r, PaintBar paintBar, out LayoutFlag flags, out LayoutFlag flagsLightWeight)
		{
			flags = LayoutFlag.NoUpdate | LayoutFlag.IncludeFloat | LayoutFlag.IncludeAttached;
			flagsLightWeight = LayoutFlag.NoUpdate;
			if ((paintBar & PaintBar.IsFixed) != 0)
				flags |= LayoutFlag.IncludeFixed;
			if ((paintBar & PaintBar.ExpandAdornment) != 0)
			{
				flags |= LayoutFlag.ExpandAdornment;
				flagsLightWeight |= LayoutFlag.ExpandAdornment;
			}
			if ((paintBar & PaintBar.IsBitmapPaint) == 0
				&& (paintBar & (PaintBar.IsFixed | PaintBar.IsFloat)) != 0)
			{
				if (currentAdornment != null && (currentAdornment.Flags & AdornmentFlags.OptBorder) == 0)
					flags |= LayoutFlag.MakeNoBorder;
				flagsLightWeight |= LayoutFlag.NewBitmap;
			}

			Rectangle _rtemp = r;

			LayoutFrame(gx, flags, ref _rtemp);

			BarLayoutEventArgs e = new BarLayoutEventArgs(currentAdornment, this.adornmentHost, ref mainRect, gx, flags);
			frameClient.LayoutClient(e, LayoutClientState.Partial);
		}

		public void PaintClientArea(IGraphicsEx gx, ref Rectangle r, PaintBar paintBar, LayoutFlag flags)
		{
			PaintBar po = PaintFrame(gx, ref r, paintBar | PaintBar.NoFrameInfoUpdate | PaintBar.ReturnDrawRect);
			frameClient.PaintClient(po, gx, ref mainRect);
		}

		public void RecalcLayoutPass(IGraphicsEx gx, LayoutFlag flagsLightWeight)
		{
			this.RecalcLayout(gx, flagsLightWeight);
		}
		
		/// <summary>
		/// The order matters: layout must fill mainRect and drawRect before painting, and the light
		/// pass relays afterwards with NoUpdate.
		/// </summary>
		public void LayoutAndPaint(IGraphicsEx gx, ref Rectangle r, PaintBar paintBar)
		{
			LayoutFlag flags, flagsLightWeight;

			ComputeLayoutFlags(gx, ref r, paintBar, out flags, out flagsLightWeight);
			PaintClientArea(gx, ref r, paintBar, flags);
			RecalcLayoutPass(gx, flagsLightWeight);
		}

		public Bitmap CreateBitmap(Size sz)
		{
			IGraphicsWizard gs = new ChartGraphicsWizard();
			Rectangle r = new Rectangle(0, 0, sz.Width, sz.Height);

			Graphics g = gs.GetBitmap(null, sz.Width, sz.Height);
			GraphicsEx gx = new GraphicsEx(g);
			// The frame is laid out and painted at the bitmap's size as a floating, manually drawn
			// bitmap.
			this.LayoutAndPaint(gx, ref r, PaintBar.ForManualDraw | PaintBar.IsFloat | PaintBar.IsBitmapPaint | PaintBar.AllowBranding);

			// Get the canvas now.
			Bitmap bitmap = gs.GetCanvas(true);

			// Call dispose to dispose the GraphicsX and remove
			// the reference to the Bitmap we created. This 
			// frees up the Bitmap for us to use. Otherwise you
			// would get a ""Object cannot be deleted because
			// it is still in use error.""
			gx.Dispose();
			gs.Dispose();

			return bitmap;
		}
		
		public Metafile DrawToMetafile(Metafile metafile, Size size)
		{
			Graphics grMeta = Graphics.FromImage(metafile);
			GraphicsEx gx2 = new GraphicsEx(grMeta);
			Rectangle r = new Rectangle(0, 0, size.Width, size.Height);
			// Clears the surface, one pixel past the size, before drawing; child paints are
			// enabled for this path.
			gx2.FillRectangle(Brushes.Transparent, 0, 0, size.Width + 1, size.Height + 1);
			this.LayoutAndPaint(gx2, ref r, PaintBar.ForManualDraw | PaintBar.IsFloat | PaintBar.IsBitmapPaint | PaintBar.AllowBranding | PaintBar.EnableChildPaints);
			gx2.Dispose();
			return metafile;
		}

		public void SetTitle(Title titles)
		{
			currentTitle = titles;
		}
	}
	
	
	//
	// This is the Windows Forms Frame class
	//
	
	internal sealed class ContainerFrame : FrameBase
	{
		internal ContainerControl container;
		internal Control.ControlCollection controls;
		internal Control.ControlCollection barCollection;

		/// <summary>
		/// The client must be a ContainerControl, because its Controls collection serves as the bar
		/// list.
		/// </summary>
		public ContainerFrame(IFrameClient frameClient) : base(frameClient)
		{
			container = frameClient as ContainerControl;
			barCollection = controls = container.Controls;
		}
		
		protected override IEnumerable Bars
		{
			get
			{
				return barCollection;
			}
		}

		protected override Rectangle ClientRectangle
		{
			get
			{
				return container.DisplayRectangle;
			}
		}
		
		/// <summary>
		/// Applies the client's display info, disables the bar in design mode, inserts it at its
		/// order position, registers it with the frame, and matches its visibility to the
		/// container's.
		/// </summary>
		public override void Add(IBar bar, bool bKnown, bool bDesignMode)
		{
			Control.ControlCollection cc = controls;
			DrawingUtils.SetDisplayInfoRecursive(bar, frameClient.DisplayInfo);
			Control co = bar as Control;
			if (bDesignMode)
			{
				co.Enabled = false;
			}
			int nPos = this.GetInsertIndex(bar);
			cc.Add(co);
			if (nPos != -1)
				cc.SetChildIndex(co, nPos);
			bar.AddToFrame(this, bKnown);

			((IBarClient) bar).BarEvent(BarEvent.SetVisible, container.Visible);
		}

		public override void PostAdd(IBar bar)
		{
			this.RecalcLayout(null, LayoutFlag.None);
		}

		public void PaintToGraphics(Graphics g, ref Rectangle r)
		{
			PaintFrame(new GraphicsEx(g), ref r, PaintBar.IsBitmapPaint | PaintBar.ForManualDraw);
		}

		/// <summary>
		/// Walks backward so indices stay valid if disposal removes entries; the final Clear drops
		/// every entry, including the skipped control.
		/// </summary>
		public void RemoveBarsExcept(bool all, Control skip)
		{
			Control.ControlCollection cs = controls;
			for (int i = cs.Count - 1; i >= 0; i--)
			{
				Control test = cs[i];
				if (all || test != skip)
				{
					test.Dispose();
				}
			}
			cs.Clear();
		}

		public void NotifyVisibleChanged(bool show)
		{
			BroadcastBarEvent(BarEvent.SetVisible, show);
		}

		public void BroadcastBarEvent(BarEvent p, object val)
		{
			IBar bar;
			foreach (object o in Bars)
			{
				bar = o as IBar;
				if (bar != null)
				{
					((IBarClient) bar).BarEvent(p, val);
				}
			}
		}

		public void RemoveBar(IBarImpl bi)
		{
			controls.Remove((Control)bi.Control);
		}
	}
}
