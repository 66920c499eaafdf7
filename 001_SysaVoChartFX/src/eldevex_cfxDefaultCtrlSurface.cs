/*
 * Implements a bar control that docks inside a frame and hands painting, hit testing, layout
 * events and persistence to a connected client object, along with a tooltip helper and a splitter
 * dragger. BarControl keeps its layout, dock side and flag bits in the BarLayout held in State.
 * Mouse input goes first to the frame's ambient mouse handler, then to the current
 * IBarClientMouse, then to splitter handling. A press on the splitter swaps that handler for a
 * SplitterDragger and sets the capture bit, and EndCapture puts the client back on mouse up or
 * Escape. ToolTipManager starts a DelayTimer on mouse moves and, on each tick, asks the host's
 * IHitTester for the text under the cursor.
 */
using System;
using System.Security;
using System.Windows.Forms;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	#region BarControl class

	/// <summary>
	/// Many members, including OnResize, SetVisibleCore and the relayed interface calls, use Client
	/// directly. A client must therefore be connected, through the second constructor or through
	/// Serialize, before the control is resized, shown or painted.
	/// </summary>
	internal sealed class BarControl : Control, IHitTester, IBarImpl, IBar, IBarClient, IPersistable, IHitTest, IDisplayInfo, IRequiresDisplayInfo
	{
		/// <summary>
		/// The layout state is reset before any event can read it. The control is double-buffered
		/// and painted by user code, and it is not selectable, so clicking it does not move focus
		/// to it.
		/// </summary>
		public BarControl()
		{
			this.ToolTips = new ToolTipManager(this);
			this.State = new BarLayout();
			this.State.Reset();
			this.SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true);
			this.SetStyle(ControlStyles.Selectable, false);
		}

		public BarControl(IBarClient client) : this()
		{
			this.Connect(client);
		}

		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				this.ToolTips.Dispose();
			}

			base.Dispose(disposing);
		}

		/// <summary>
		/// The client gets BarEvent.Create with this bar as its argument. If the client does not
		/// implement IBarClientMouse, MouseHandler becomes null and only the ambient handler and
		/// splitter logic see mouse events.
		/// </summary>
		private void Connect(IBarClient b)
		{
			this.Client = b;
			this.Client.BarEvent(global::SysaVo.ChartFX.Base.BarEvent.Create, this);
			this.MouseHandler = this.Client as IBarClientMouse;
		}

	#region IBarClient overrides

		/// <summary>
		/// ToolTipManager's timer calls this with its current text. A true result makes the timer
		/// use ReshowDelay as its next interval instead of InitialDelay.
		/// </summary>
		bool IHitTester.HitTest2(Point point, ref string text)
		{
			return Client.GetToolTipText(point, ref text);
		}

		bool IHitTester.IsActive()
		{
			return Client.ShowToolTips();
		}

		bool IBarClient.GetToolTipText(Point point, ref string text)
		{
			return Client.GetToolTipText(point, ref text);
		}

		bool IBarClient.ShowToolTips()
		{
			return Client.ShowToolTips();
		}

		object IBarClient.HitTest(bool bCompact, int x, int y, ref object subPart, ref HitType where)
		{
			// In compact mode, a point outside the last painted bounds counts as a hit on the
			// client itself. In that case subPart and where are left as the caller passed them.
			if(this.State.Compact && !this.State.LastBounds.Contains(x, y))
			{
				return this.Client;
			}

			return this.Client.HitTest(bCompact, x, y, ref subPart, ref where);
		}

		void IPersistable.Serialize(bool bStore, IPersistBase pb)
		{
			int cx, cy;
			bool bVisible;

			bool bWantSize;

			// With wantSize set during a load, both sizes start at -1, which is also the default
			// passed to pb. Unless pb supplies a value, the SetExtent calls further down are
			// skipped for that axis.
			bWantSize = ( (pb.Flags & PersFlags.wantSize) != 0 );
			cx = this.Width;
			cy = this.Height;
			bVisible = this.Visible;

			if(bWantSize)
			{
				if(!bStore)
				{
					cx = cy = -1;
				}
			}

			// The stored width and height are left out only when storing a wantSize pass for an
			// autosized bar.
			if(!bWantSize || !bStore || !this.State.AutoSize)
			{
				pb.Serialize("Width", ref cx, -1);
				pb.Serialize("Height", ref cy, -1);
			}

			pb.Serialize("Visible", ref bVisible, true);

			// If no client exists yet, State.Serialize may supply one through the ref argument,
			// and it is connected afterwards. If a client already exists during a load, it is
			// reconnected first, so it receives Create before the state is read.
			bool bRestoreConnect = this.Client == null;

			if(!bStore && !bRestoreConnect)
			{
				this.Connect(this.Client);
			}

			this.State.Serialize(bStore, pb, ref this.Client);

			if(!bStore)
			{
				DrawingUtils.SetDisplayInfoRecursive(this.State.Titles, this);
			}

			if(bRestoreConnect)
			{
				this.Connect(this.Client);
			}

			if(!bStore)
			{
				// Raising LayoutDepth while the size and visibility are restored makes OnResize
				// send SizeChanged with false. It also makes OnParentChanged and OnVisibleChanged
				// skip the frame relayout.
				LayoutDepth++;

				// On load, the sizes are applied when wantSize is set or when the bar is not
				// autosized. SetExtent also clears AutoSize, which clears the ShowMarkers bit.
				if(bWantSize || !this.State.AutoSize)
				{
					if(cx >= 0)
					{
						this.SetExtent(cx, true);
					}
					if(cy >= 0)
					{
						this.SetExtent(cy, false);
					}
				}
				this.Visible = bVisible;

				DrawingUtils.SetDisplayInfoRecursive(this.State.Titles, this);

				LayoutDepth--;
			}
		}

        object IHitTest.HitTest(int x, int y, ref object subPart, ref HitType hit)
		{		
			// Performs a non-compact hit test, starting with where reset to None.
			hit = HitType.None;
			return ((IBarClient)this).HitTest(false, x, y, ref subPart, ref hit);
		}

	#endregion

		protected override void OnKeyDown(KeyEventArgs ev)
		{
			base.OnKeyDown(ev);

			// The ShowTooltips bit of State.Dirty acts as the capture flag, the same bit that
			// IBarImpl.Capture exposes. Pressing Escape during a capture cancels the active
			// handler and hands mouse input back to the client.
			if( (this.State.Dirty & ChartOptions.ShowTooltips) != 0 && ev.KeyCode == Keys.Escape )
			{
				this.MouseHandler.OnCancel();
				this.EndCapture();
			}
		}
		protected override void OnMouseDown(MouseEventArgs ev)
		{
			// A button may drop a menu down: the tip would stay over its first item under Mono.
			this.ToolTips.HideToolTip();
			// Events are offered in this order: the ambient handler, then the bar's mouse handler,
			// then a splitter drag on resizable bars. Each stage stops the chain if it reports the
			// event as handled.
			MouseEventArgsX evax = this.CreateMouseEventArgsX(ev);

			if(Ambient != null && evax != null)
			{
				Ambient.OnMouseDown(evax);

				if( evax.HandledFlag )
				{
					return;
				}
			}			

			if( this.MouseHandler != null && this.MouseHandler.OnMouseDown(ev) )
			{
				return;
			}

			if( ( this.State.Flags & BarFlags.Resizable) != 0 )
			{
				this.BeginSplitterDrag(ev);
			}
		}
		protected override void OnMouseMove(MouseEventArgs ev)
		{
			// The ambient handler sees moves only when the Default bit is set in EventFlags.
			// Presses and releases always go to it.
			if( ( this.EventFlags & EventKind.Default ) != 0 )
			{
				MouseEventArgsX evax = this.CreateMouseEventArgsX(ev);

				if(Ambient != null && evax != null)
				{
					Ambient.OnMouseMove(evax);

					if( evax.HandledFlag )
					{
						return;
					}
				}
			}

			this.ToolTips.OnMouseMoved();

			// The splitter cursor is checked only on resizable bars that are not capturing. While
			// the pointer is over the splitter, the mouse handler gets no move events.
			if( ( this.State.Flags & BarFlags.Resizable) != 0 
				&& ( this.State.Dirty & ChartOptions.ShowTooltips) == 0 
				&& this.UpdateSplitterCursor(ev) )
			{
				return;
			}

			if( this.MouseHandler != null )
			{
				this.MouseHandler.OnMouseMove(ev);
			}
		}
		protected override void OnMouseUp(MouseEventArgs ev)
		{
			MouseEventArgsX evax = this.CreateMouseEventArgsX(ev);

			if(Ambient != null && evax != null)
			{
				Ambient.OnMouseUp(evax);

				if( evax.HandledFlag )
				{
					return;
				}
			}

			bool bHandled = false;

			if( this.MouseHandler != null )
			{
				// After any handler's mouse up, the capture ends. If the handler was a
				// SplitterDragger, it is dropped and the client becomes the handler again.
				bHandled = this.MouseHandler.OnMouseUp(ev);

				this.EndCapture();
			}

			// An unhandled right click reaches the client as RightClick, carrying the point in
			// this control's coordinates.
			if(!bHandled && ev.Button == MouseButtons.Right)
			{
				this.Client.BarEvent(global::SysaVo.ChartFX.Base.BarEvent.RightClick, new Point(ev.X,ev.Y));
			}
		}
		protected override void OnParentChanged(EventArgs ev)
		{
			// Relayout here happens only outside the bar's own layout, when the ShowMarkers bit
			// (which AutoSize sets) is on, and when the frame is not ignoring layout.
			if(LayoutDepth == 0 && (this.State.Dirty & ChartOptions.ShowMarkers) != 0 && this.Frame != null && this.Frame.IgnoreLayout == 0)
			{
				this.Frame.RecalcLayout(null, LayoutFlag.None);
			}
		}
		protected override void OnResize(EventArgs e)
		{
			// The argument is true only when the resize did not come from the bar's own layout or
			// restore.
			this.Client.BarEvent(global::SysaVo.ChartFX.Base.BarEvent.SizeChanged, LayoutDepth == 0);
		}
		protected override void OnPaint(PaintEventArgs e)
		{
			// The paint info covers the whole client rectangle. Adornment data comes from the
			// frame, if there is one, and the external color is taken from the adornment's back
			// color. The offset comes from the location saved by the last RecalcLayout.
			PaintInfo pi = new PaintInfo();

			pi.gx = new GraphicsEx(e.Graphics);

			pi.rClient = pi.rAll = pi.r = this.ClientRectangle;

			if(this.Frame != null)
				pi.adornment = this.Frame.GetAdornmentInfo(ref pi.adornmentInfo);

			pi.adornmentInfo.clrExternal = pi.adornmentInfo.clrBack;

			pi.adornmentInfo.ptOffset = this.LastBarLocation;
			pi.adornmentInfo.toolBorder = this.State.Border;

			((IBar)this).Paint(PaintBar.BorderAndClient, ref pi);
		}

		/// <summary>
		/// Left empty so the background is never erased separately. OnPaint draws everything into
		/// the double buffer.
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs e)
		{
		}

        /// <summary>
        /// Frame must be non-null here because it is dereferenced right away. The ambient mouse
        /// handler and its event flags are copied from the frame.
        /// </summary>
        void IBar.AddToFrame(IFrame parentFrame, bool bExplicitlAdded)
		{
			this.Frame = parentFrame;
			this.Client.BarEvent(global::SysaVo.ChartFX.Base.BarEvent.AddToFrame, parentFrame);

			this.Ambient = this.Frame.Ambient as IMouseHandler;

			if(this.Ambient != null)
			{
				this.EventFlags = this.Ambient.EventFlags;
			}

			if(bExplicitlAdded)
			{
				this.State.Flags |= BarFlags.ExplicitlyAdded;
			}
		}

		bool IBar.PaintTest(PaintBar pass)
		{
			return this.State.ShouldPaint(pass);
		}

		bool IBar.Paint(PaintBar pass, ref PaintInfo pi)
		{
			return this.State.PaintBar(pass, ref pi, this.Client);
		}

        /// <summary>
        /// The docked size is the starting size, unless SizeForced asks for the current control
        /// size instead. The location saved here is used later by OnPaint as the adornment offset.
        /// </summary>
        void IBar.RecalcLayout(BarLayoutEventArgs e)
		{
			Size szMBorder = this.State.DockedSize.Size;

			if( ( e.m_flags & BarLayoutEventArgs.SizeForced ) != 0 )
			{
				szMBorder = base.Size;
			}

			bool bCanDoIt = this.State.gk(this.Client, e, szMBorder);

			this.LastBarLocation = e.m_rectLastBar.Location;

			// LayoutDepth goes up around SetBounds only when State.gk returned true. In that case
			// the resulting OnResize sends SizeChanged with false.
			if( (e.m_flags & BarLayoutEventArgs.DontLayout) == 0 )
			{
				if(bCanDoIt)
				{
					LayoutDepth++;
				}

				this.SetBounds(e.m_rectLastBarClient.X, e.m_rectLastBarClient.Y, e.m_rectLastBarClient.Width, e.m_rectLastBarClient.Height);

				if(bCanDoIt)
				{
					LayoutDepth--;
				}

				this.Invalidate(true);
			}
		}

		#region IBarClient Members

		/// <summary>
		/// The control handles five events itself and forwards all others to the client.
		/// UpdateTools toggles double buffering, and UpdateRequest repaints.
		/// </summary>
		int IBarClient.BarEvent(global::SysaVo.ChartFX.Base.BarEvent e, object obj)
		{
			switch (e)
			{
				case global::SysaVo.ChartFX.Base.BarEvent.UpdateTools:
					this.SetStyle(ControlStyles.DoubleBuffer, (bool)obj);
					return 0;

				case global::SysaVo.ChartFX.Base.BarEvent.AutoToolTip:
					// The auto-tooltip setting is kept in the ShowLabels bit of State.Dirty.
					if( (bool)obj )
						this.State.Dirty |= ChartOptions.ShowLabels;
					else
						this.State.Dirty &= ~ChartOptions.ShowLabels;
					return 0;

				case global::SysaVo.ChartFX.Base.BarEvent.UpdateRequest:
					this.Invalidate();
					return 0;

				// If the client answers with 0, this falls back to 1000.
				case global::SysaVo.ChartFX.Base.BarEvent.GetMinimumSize:
					int rc = this.Client.BarEvent(e, obj);

					if(rc != 0)
						return rc;

					return 1000;

				case global::SysaVo.ChartFX.Base.BarEvent.ResetMouseEventFlags:
					
					if(this.Ambient != null)
					{
						this.EventFlags = this.Ambient.EventFlags;
					}

					return 0;
			}

			return this.Client.BarEvent(e, obj);
		}

        /// <summary>
        /// The inset size is added to the requested extent. For example, cx = 100 with an inset
        /// width of 4 gives a DockedSize.Width and an Extent of 104. A vertical call sets Height
        /// and Offset in the same way.
        /// </summary>
        internal void SetExtent(int cx, bool bHorizontal)
		{
			// Going through the property also clears the ShowMarkers bit.
			this.AutoSize = false;

			Size inflate = this.State.GetInsetSize();

			if(bHorizontal)
			{
				this.State.DockedSize.Width = cx + inflate.Width;
				this.State.Extent = this.State.DockedSize.Width;
			}
			else
			{
				this.State.DockedSize.Height = cx + inflate.Height;
				this.State.Offset = this.State.DockedSize.Height;
			}
		}

		int IBarClient.Width
		{
			get { return base.Width; }
            // Resizes the bar, then has the frame lay out again so the new size takes effect.
            set
            {
				this.SetExtent(value, true);

				if(this.Frame != null)
				{
					this.Frame.RecalcLayout(null, LayoutFlag.None);
				}
			}
		}

		int IBarClient.Height
		{
			get { return base.Height; }
            set
            {
				this.SetExtent(value, false);

				if(this.Frame != null)
				{
					this.Frame.RecalcLayout(null, LayoutFlag.None);
				}
			}
		}		

		bool IBarClient.PaintClient(PaintBar pass, ref PaintInfo pi)
		{
			return false;
		}

		void IBarClient.GetCompactDisplay(IGraphicsEx gr, Docked docked, ref Rectangle rBar, ref Size szMin, ref Size szMax)
		{
		}

		Color IBarClient.BackColor
		{
			get { return Client.BackColor; }
			set { Client.BackColor = value; }
		}

		IFrame IBar.Frame
		{
			get { return this.Frame; }
		}

		IBarImpl IBarClient.Bar
		{
			get { return null; }
		}

		/// <summary>
		/// Reads the Visible flag, which SetVisibleCore keeps in step with the control.
		/// </summary>
		bool IBarClient.Visible
		{
			get { return (this.State.Flags & BarFlags.Visible) != 0; }
			set { this.Visible = value; }
		}

		#endregion	//IBarClient Members

		#region IBarImpl Members

		/// <summary>
		/// Reading or writing this only touches the capture bit. The setter does not change
		/// MouseHandler.
		/// </summary>
		bool IBarImpl.Capture
		{
			get 
			{
				return (this.State.Dirty & ChartOptions.ShowTooltips) != 0;
			}

			set
			{
				if(value)
				{
					this.State.Dirty |= ChartOptions.ShowTooltips;
				}
				else
				{
					this.State.Dirty &=~ChartOptions.ShowTooltips;
				}
			}
		}

		Font IBarImpl.MyFont
		{
			get { return this.Font; }
		}

		/// <summary>
		/// A forced call on an autosized bar sets the ShowGrid and ShowMarkers bits instead of
		/// sending UpdateLayout. The frame is laid out again in both cases, so Frame must be set.
		/// </summary>
		void IBarImpl.RecalcFrameLayout(bool bForced)
		{
			if(bForced && this.State.AutoSize)
			{
				this.State.Dirty |= ChartOptions.ShowGrid | ChartOptions.ShowMarkers;
			}
			else
			{
				this.Client.BarEvent(global::SysaVo.ChartFX.Base.BarEvent.UpdateLayout, 0);
			}

			this.Frame.RecalcLayout(null, LayoutFlag.None);
		}

		void IBarImpl.InvalidateRect(Rectangle rect)
		{
			this.Invalidate(rect);
		}

		void IBarImpl.ResetMouseEventArgs()
		{
			this.ResetMouseEventArgs();
		}

		/// <summary>
		/// The collection is created on first access and gets this bar as its display info.
		/// </summary>
		object IBarImpl.TitleCollection
		{
			get 
			{
				if(this.State.Titles == null)
				{
					this.State.Titles = new TitleCollection();
					DrawingUtils.SetDisplayInfoRecursive(this.State.Titles, this);
				}

				return this.State.Titles;
			}
		}

		/// <summary>
		/// Reads as 0 unless the UsePropExternalGap flag is set. The setter stores the value in
		/// every case.
		/// </summary>
		int IBarImpl.ExternalGap
		{
			get 
			{
				if((this.State.Flags & BarFlags.UsePropExternalGap) == 0)
					return 0;

				return this.State.ScreenGap;
			}

			set
			{
				this.State.ScreenGap = value;
			}
		}

		Size IBarImpl.InternalGap
		{
			get { return this.State.MinSize; }
			set { this.State.MinSize = value; }
		}


		object IBarImpl.Control
		{
			get { return this; }
		}

		Rectangle IBarImpl.PaintRectangle
		{
			get { return this.State.LastBounds; }
		}

#endregion	//IBarImpl Members

	#region Properties

		public global::SysaVo.ChartFX.Docked Docked
		{
			get { return this.State.Dock; }
			// The new dock side takes effect through a forced frame relayout when the bar is
			// already in a frame.
			set
			{
				this.State.SetDock(value);			

				if(this.Frame != null)
				{
					((IBarImpl)this).RecalcFrameLayout(true);
				}
			}
		}

		/// <summary>
		/// The ShowMarkers bit in State.Dirty mirrors this setting. Turning it on also makes the
		/// frame lay out again.
		/// </summary>
		public bool AutoSize
		{
			get { return this.State.AutoSize; }
			set 
			{
				this.State.AutoSize = value;
				if(value)
				{
					this.State.Dirty |= ChartOptions.ShowMarkers;
					if(this.Frame != null)
					{
						this.Frame.RecalcLayout(null, LayoutFlag.None);
					}
				}
                else this.State.Dirty &=~ChartOptions.ShowMarkers;				
			}
		}

		public bool DrawingArea
		{
			get { return this.State.HasMargins; }
			set 
			{
				this.State.HasMargins = value;
				this.Invalidate();
			}
		}

		public bool Compact
		{
			get { return this.State.Compact; }
			set
			{
				this.State.Compact = value;
				this.Invalidate();
			}
		}

		public ToolBorder ToolBorder
		{
			get { return this.State.Border2; }
			set
			{
				this.State.Border2 = value;
				this.Invalidate();
			}
		}

		public IAdornment BorderObject
		{
			get { return this.State.Adornment; }
			set { this.State.Adornment = value; }
		}

		/// <summary>
		/// This property and Flags read and write the same State.Flags value.
		/// </summary>
		public BarFlags RawFlags
		{
			get { return this.State.Flags; }
			set { this.State.Flags = value; }
		}

		public BarFlags Flags
		{
			get { return this.State.Flags; }
			set { this.State.Flags = value; }
		}

		public int ID
		{
			get { return this.State.Id; }
			set { this.State.Id = value; }
		}
		#endregion // Properties

#region Splitter

		/// <summary>
		/// Has effect only during a capture. It puts the client back as the mouse handler, which
		/// drops any SplitterDragger.
		/// </summary>
		private void EndCapture()
		{
			if( (State.Dirty & ChartOptions.ShowTooltips) != 0 )
			{
				MouseHandler = Client as IBarClientMouse;
				State.Dirty &=~ChartOptions.ShowTooltips;
			}
		}
		/// <summary>
		/// An empty client rectangle is returned as is, without shrinking.
		/// </summary>
		private Rectangle GetDisplayRectangle()
		{
			Rectangle rClient = this.ClientRectangle;
			
			if(rClient.Width == 0 || rClient.Height == 0)
			{
				return rClient;
			}					

			this.State.ShrinkBounds(ref rClient, false);

			return rClient;
		}
		/// <summary>
		/// On a Right dock, x is shifted by CompactRect.Width, and on a Bottom dock, y is shifted
		/// by CompactRect.Height. Other docks test near 0 on their axis. For example, with a Right
		/// dock and a width of 200, x = 198 becomes -2, which lies within the 4-pixel band and
		/// counts as a hit.
		/// </summary>
		private bool IsOverSplitter(int x, int y)
		{
			int inflate = 0;

			bool bVertical = ( this.State.Dock & Docked.Vertical ) != 0;

			if(bVertical)
			{
				if(this.State.Dock == global::SysaVo.ChartFX.Docked.Right)
				{
					inflate = this.State.CompactRect.Width;
				}
				x -= inflate;
			}
			else
			{
				if(this.State.Dock == global::SysaVo.ChartFX.Docked.Bottom)
				{
					inflate = this.State.CompactRect.Height;
				}
				y -= inflate;
			}

			if( Math.Abs(bVertical? x : y) < 4 )
			{
				return true;
			}                  
			
			return false;
		}

		/// <summary>
		/// Lays out the frame only when no bar layout is in progress and the frame is not ignoring
		/// layout.
		/// </summary>
		private void RecalcFrameIfIdle()
		{
			if(LayoutDepth == 0 && this.Frame != null && this.Frame.IgnoreLayout == 0)
			{
				this.Frame.RecalcLayout(null, LayoutFlag.None);
			}
		}
		protected override void OnVisibleChanged(EventArgs a)
		{
			this.RecalcFrameIfIdle();
		}

		/// <summary>
		/// The flag is updated and the client notified before the base call. Anything the base call
		/// triggers therefore already sees the new state.
		/// </summary>
		protected override void SetVisibleCore(bool visible)
		{
			if(visible)
				this.State.Flags |= BarFlags.Visible;
			else
				this.State.Flags &=~BarFlags.Visible;

			this.Client.BarEvent(global::SysaVo.ChartFX.Base.BarEvent.VisibleChanged, visible);

			base.SetVisibleCore (visible);
		}

		protected override void OnMouseEnter(EventArgs e)
		{
			if(this.MouseHandler != null)
			{
				this.MouseHandler.OnMouseEnter();
			}
		}

		protected override void OnMouseLeave(EventArgs e)
		{
			this.ToolTips.HideToolTip();

			if(this.MouseHandler != null)
			{
				this.MouseHandler.OnMouseLeave();
			}
		}

		protected override void OnMouseHover(EventArgs e)
		{
			if(this.MouseHandler != null)
			{
				this.MouseHandler.OnMouseHover();
			}
		}

		/// <summary>
		/// Stops and disposes the tooltip timer. Later mouse moves then start no tooltips.
		/// </summary>
		protected override void OnHandleDestroyed(EventArgs e)
		{
			this.ToolTips.StopToolTipTimer(e);
		}

		public override Rectangle DisplayRectangle
		{
			get
			{
				return this.GetDisplayRectangle();
			}
		}

		/// <summary>
		/// The dragger draws its marker as soon as it is created, and the capture bit routes later
		/// events to it.
		/// </summary>
		private void BeginSplitterDrag(MouseEventArgs me)
		{
			if( this.IsOverSplitter(me.X, me.Y) )
			{
				this.MouseHandler = new SplitterDragger(this, me.X, me.Y);

				this.State.Dirty |= ChartOptions.ShowTooltips;
			}
		}

		private bool UpdateSplitterCursor(MouseEventArgs me)
		{
			if( this.IsOverSplitter(me.X, me.Y) )
			{
				this.Cursor = ( this.State.Dock & Docked.Vertical ) != 0 ? Cursors.VSplit : Cursors.HSplit;
				return true;
			}
			else
			{
				this.Cursor = Cursors.Arrow;
			}

			return false;
		}

		/// <summary>
		/// Uses a compact hit test and returns null when nothing is hit. A miss on a bar part
		/// (where is None) is translated to parent coordinates and reported against the parent.
		/// Hits on a part are translated only when the Default bit is set in EventFlags. Any
		/// exception from the translation is ignored.
		/// </summary>
		private MouseEventArgsX CreateMouseEventArgsX(MouseEventArgs ev)
		{
			object subPart = null;
			HitType where = HitType.None;

			object oTest = ((IBarClient)this).HitTest(true, ev.X, ev.Y, ref subPart, ref where);

			if(oTest == null)
			{
				return null;
			}

			bool bTranslate;

			if(where == HitType.None)
			{
				bTranslate = true;
			}
			else
			{
				bTranslate = (this.EventFlags & EventKind.Default) != 0;
			}

			Control ctl = this;
			MouseEventArgs mev = ev;

			if(bTranslate)
			{
				try
				{
					ctl = this.Parent;
					mev = DrawingUtils.TranslateMouseEvent(this, ev);
				}
				catch
				{}
			}
			
			if(where == HitType.None)
			{
				return new MouseEventArgsX(mev, ctl, null, HitType.None);
			}

			return new MouseEventArgsX(mev, oTest, subPart, where);
		}

#endregion

		#region IRequiresDisplayInfo Members

		/// <summary>
		/// Stores the display info and passes it on recursively to the client.
		/// </summary>
		void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo di)
		{
			this.State.DisplayInfo = di;
			DrawingUtils.SetDisplayInfoRecursive(this.Client, di);
		}

		#endregion

		#region IDisplayInfo Members

		System.Drawing.Font IDisplayInfo.Font
		{
			get { return (this.State.DisplayInfo == null) ? null : this.State.DisplayInfo.Font; }
		}

		void IDisplayInfo.Repaint()
		{
			this.Invalidate();
		}

		void IDisplayInfo.UpdateMargin(SetPropFlag flag)
		{
			if(this.State.ApplyProperty(flag, this.Client))
			{
				this.Invalidate();
			}
		}

		/// <summary>
		/// This bar always reports zero internal and external margins.
		/// </summary>
		void IDisplayInfo.GetMargins(ref System.Drawing.Size szInternal, ref System.Drawing.Size szExternal)
		{
			szInternal.Width = szInternal.Height = 0;
			szExternal.Width = szExternal.Height = 0;
		}

		/// <summary>
		/// Needs State.DisplayInfo to have been set by SetDisplayInfo.
		/// </summary>
		System.Drawing.Color IDisplayInfo.GetElementColor(ElementColor color, System.Drawing.Color clr)
		{
			return this.State.DisplayInfo.GetElementColor(color, clr);
		}

		int IDisplayInfo.XScrToPrn(int nScrPix)
		{
			return this.State.DisplayInfo.XScrToPrn(nScrPix);
		}

		#endregion

		#region IBarImpl Members

		Graphics IBarImpl.CreateGraphics()
		{
			 return base.CreateGraphics();
		}

		#endregion

		#region IBarClient Members

		void IBarClient.Invalidate()
		{
			base.Invalidate();
		}

		#endregion

		#region Data Fields

		/// <summary>
		/// LayoutDepth counts nested layout and restore passes, and any value above 0 suppresses
		/// frame relayout. MouseHandler is either the client or an active SplitterDragger.
		/// </summary>
		internal int LayoutDepth;
		internal BarLayout State;
		internal IFrame Frame;

        internal IMouseHandler Ambient;

    	internal IBarClient Client;
        internal IBarClientMouse MouseHandler;
        internal Point LastBarLocation;

        internal ToolTipManager ToolTips;

        internal EventKind EventFlags;

		#endregion // Data Fields
	}

	#endregion // BarControl class

	#region DelayTimer class

	/// <summary>
	/// Stopping can also set the next interval, where -1 keeps the current one, and can dispose the
	/// timer.
	/// </summary>
	internal sealed class DelayTimer : System.Windows.Forms.Timer, ITimerControl
	{
		public DelayTimer(EventHandler handler, int nextInterval)
		{
			base.Interval = nextInterval;
			base.Tick += handler;
		}

		void ITimerControl.StopTimer(int nextInterval, bool disposing)
		{
			base.Stop();

			if(nextInterval != -1)
			{
				base.Interval = nextInterval;
			}

			if(disposing)
			{
				base.Dispose();
			}
		}

		void ITimerControl.StartTimer()
		{
			base.Start();
		}
	}

	#endregion // DelayTimer class

	#region ToolTipManager class

	/// <summary>
	/// Polls the host for tooltip text through a single timer, which is restarted on each mouse
	/// move and stopped on each tick.
	/// </summary>
	internal sealed class ToolTipManager : IDisposable
	{
		public ToolTipManager(Control ctrl)
		{
			this.Host = ctrl;
			this.Source = this.Host as IHitTester;

			this.ToolTip = new System.Windows.Forms.ToolTip();

			this.toolTipText = null;

			this.ToolTip.Active = true;

			this.ToolTip.ShowAlways = true;

			this.textJustSet = false;

			// The first tick fires after the ToolTip's InitialDelay.
			this.timer = new DelayTimer(new EventHandler(this.TimerHandler), this.ToolTip.InitialDelay);
		}

		public void Dispose()
		{
			this.ToolTip.Dispose();

			if(timer != null)
			{
				timer.Dispose();
				timer = null;
			}
		}

		/// <summary>
		/// textJustSet makes the next OnMouseMoved return without restarting the timer.
		/// </summary>
		public void SetToolTip(string text)
		{
			this.textJustSet = true;
			this.toolTipText = text;
			this.ToolTip.SetToolTip(this.Host, text);
		}

		private void TimerHandler(object sender, EventArgs e)
		{
			// The cursor is converted to host client coordinates. The current text goes in as an
			// in/out value, and the return value picks the next interval. The timer stays stopped
			// until the next mouse move, and the tooltip is set again only when the text's value
			// differs.
			Point ptMouse = Control.MousePosition;

			bool bHasChanged;
			string sText = this.toolTipText;

			ptMouse = this.Host.PointToClient(ptMouse);

			bHasChanged = this.Source.HitTest2(ptMouse, ref sText);

			if(this.timer != null)
				this.timer.StopTimer(bHasChanged ? this.ToolTip.ReshowDelay : this.ToolTip.InitialDelay, false);

			if(this.toolTipText != sText)
			{
				SetToolTip(sText);
			}
		}

		public void StopToolTipTimer(EventArgs e)
		{
			if(this.timer != null)
			{
				this.timer.StopTimer(-1, true);

				this.timer = null;
			}
		}

		public void OnMouseMoved()
		{
			// Skips one move after SetToolTip. After that, the timer starts only if the source
			// reports itself as active.
			if(this.textJustSet)
			{
				this.textJustSet = false;
				return;
			}

			if(this.Source.IsActive() && this.timer != null)
			{
				this.timer.StartTimer();
			}
		}

		/// <summary>
		/// If HostingControl does not implement IHitTester, Source becomes null.
		/// </summary>
		public void SetHost(Control ctrl, Object HostingControl)
		{
			this.Host = ctrl;
			this.Source = HostingControl as IHitTester;
		}

		/// <summary>
		/// Clearing the text makes the next tick treat whatever the source returns as a change.
		/// </summary>
		public void HideToolTip()
		{
			if(this.timer != null)
			{
				this.timer.StopTimer(this.ToolTip.InitialDelay, false);
			}

			this.toolTipText = null;
			this.ToolTip.Hide(this.Host);
		}

		internal Control Host;
		internal IHitTester Source;

		internal System.Windows.Forms.ToolTip ToolTip;

		private ITimerControl timer;			// winforms.Timer
		private string toolTipText;

		private bool			textJustSet;
	}

	#endregion // ToolTipManager class

	#region SplitterDragger class

	/// <summary>
	/// Draws a 4-pixel gray bar in screen coordinates with reversible painting, where drawing the
	/// same rectangle twice erases it. The bar follows the mouse along one axis and, on release,
	/// resizes DockedSize by the total movement.
	/// </summary>
	internal sealed class SplitterDragger : IBarClientMouse
	{
		private const int MinExtent = 10;

		public SplitterDragger(BarControl bar, int x, int y)
		{
			this.m_bar = bar;
			this.m_draggingBarDocked = this.m_bar.State.Dock;

			this.m_BarRectXLastScreen = this.m_bar.RectangleToScreen(this.m_bar.ClientRectangle);

			if( ( this.m_draggingBarDocked & Docked.Vertical ) != 0 )
			{
				if(this.m_draggingBarDocked == global::SysaVo.ChartFX.Docked.Right)
				{
					this.m_BarRectXLastScreen.X = this.m_BarRectXLastScreen.Right-4;
				}

				this.m_BarRectXLastScreen.Width = 4;
				this.m_BarMousePosXLast = x;
			}
			else
			{
				if(this.m_draggingBarDocked == global::SysaVo.ChartFX.Docked.Bottom)
				{
					this.m_BarRectXLastScreen.Y = this.m_BarRectXLastScreen.Bottom - 4;
				}

				this.m_BarRectXLastScreen.Height = 4;
				this.m_BarMousePosXLast = y;
			}

			this.m_BarMousePosStart = this.m_BarMousePosXLast;

			ControlPaint.FillReversibleRectangle(this.m_BarRectXLastScreen, Color.Gray);

			// Focusing can throw a SecurityException, which is ignored. The drag goes on without
			// focus.
			try
			{
				bar.Focus();
			}
			catch(SecurityException)
			{
			}
		}

		bool IBarClientMouse.OnMouseDown(MouseEventArgs ev)
		{	
			return false;
		}	
	
		bool IBarClientMouse.OnMouseMove(MouseEventArgs ev)
		{
			Point ptDelta = new Point(0,0);

			int x = ev.X;
			int y = ev.Y;

            // Only the coordinate for the dock's axis is tracked. When it has moved, the old bar
            // is erased, shifted by the delta and drawn again. This method always returns false.
            if( ( this.m_draggingBarDocked & Docked.Vertical ) != 0 )
			{				
				ptDelta.X = x - this.m_BarMousePosXLast;				
				this.m_BarMousePosXLast = x;

				m_bar.Cursor = Cursors.VSplit;
			}
			else
			{
				ptDelta.Y = y - this.m_BarMousePosXLast;
				this.m_BarMousePosXLast = y;

				m_bar.Cursor = Cursors.HSplit;
			}

			if(ptDelta.IsEmpty)
			{
				return false;
			}

			ControlPaint.FillReversibleRectangle(this.m_BarRectXLastScreen, Color.Gray);
			this.m_BarRectXLastScreen.Offset(ptDelta);
			ControlPaint.FillReversibleRectangle(this.m_BarRectXLastScreen, Color.Gray);

			return false;
		}	
	
		bool IBarClientMouse.OnMouseUp(MouseEventArgs ev)
		{
			// The marker is erased first. A release at the starting coordinate changes nothing.
			ControlPaint.FillReversibleRectangle(this.m_BarRectXLastScreen, Color.Gray);

			int x = ev.X;
			int y = ev.Y;

            if( ( this.m_draggingBarDocked & Docked.Vertical ) != 0 )
			{
				if(x == this.m_BarMousePosStart)
				{
					return false;
				}
				int delta = x - this.m_BarMousePosStart;

				// On a Left or Top dock, moving toward negative coordinates grows the bar. For
				// example, with a width of 120, a press at x = 2 and a release at x = -28 give
				// delta 30 and a width of 150. A release at x = 200 gives -78, which is clamped to
				// MinExtent, 10.
				if(this.m_draggingBarDocked == global::SysaVo.ChartFX.Docked.Left)
				{
					delta = -delta;
				}

				int d = this.m_bar.State.DockedSize.Width + delta;
				this.m_bar.State.DockedSize.Width = Math.Max(d, MinExtent);
			}
			else
			{
				if(y == this.m_BarMousePosStart)
				{
					return false;
				}
				int delta = y - this.m_BarMousePosStart;

				if(this.m_draggingBarDocked == global::SysaVo.ChartFX.Docked.Top)
				{
					delta = -delta;
				}

				int h = this.m_bar.State.DockedSize.Height + delta;
				this.m_bar.State.DockedSize.Height = Math.Max(h, MinExtent);
			}

			// A dragged size replaces autosizing. Frame must be set for the relayout that follows.
			this.m_bar.State.AutoSize = false;

			this.m_bar.Frame.RecalcLayout(null, LayoutFlag.None);

			return false;
		}	
	
		void IBarClientMouse.OnMouseLeave()	{}	
		void IBarClientMouse.OnMouseHover()	{}	
		void IBarClientMouse.OnMouseEnter()	{}	
		/// <summary>
		/// Erases the marker so that no gray bar stays on the screen.
		/// </summary>
		void IBarClientMouse.OnCancel()
		{
			ControlPaint.FillReversibleRectangle(this.m_BarRectXLastScreen, Color.Gray);
		}

		private BarControl m_bar;

		/// <summary>
		/// m_BarRectXLastScreen is the screen rectangle currently drawn. m_BarMousePosXLast holds
		/// the last coordinate on the drag axis, and m_BarMousePosStart the coordinate at the
		/// press.
		/// </summary>
		Rectangle m_BarRectXLastScreen;

		private Docked m_draggingBarDocked;

		private int m_BarMousePosXLast;
		private int m_BarMousePosStart;
	}

	#endregion // SplitterDragger class
}
