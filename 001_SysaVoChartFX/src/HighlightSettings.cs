/*
 * Tracks which chart series and point is highlighted under the mouse and tells listeners when that
 * changes. HighlightSettings holds the state: its mouse callbacks hit-test through an
 * IHighlightSource, while HighlightItem and ClearHighlight update series, point and mode and raise
 * Highlighted with change bits; a lock count suspends highlighting. HighlightToolSettings ties a
 * listener to such a manager, forwarding mouse events only while enabled and subscribing the
 * listener only while tracking and hovering. HighlightGridSettings adds colors and a font style,
 * which PreparePaint turns into a GridPaintCache that the caller releases with DisposeResources.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;
namespace SysaVo.ChartFX
{
	/// <summary>Controls how chart items are highlighted under the mouse.</summary>
	public sealed class HighlightSettings : IHighlightManager, IDisposable, IPersistable
	{
		/// <summary>
		/// The low seven bits of mode come from flags, so copying flags &amp; ModeMask carries
		/// Dimmed2 (16) and ForceRefresh (32) into the mode and the event args.
		/// </summary>
		private const int ModeMask = 127;
		/// <summary>
		/// The scope bits are 2, 4 and 8, and GetChangeModes reports ModeScopeChanged when they
		/// differ.
		/// </summary>
		private const int ModeScopeMask = 14;
		private const HighlightModes ModeActive = (HighlightModes)1;
		private const HighlightModes ModeSeries = (HighlightModes)2;
		private const HighlightModes ModeAllSeries = (HighlightModes)4;
		private const HighlightModes ModeLeave = (HighlightModes)256;
		private const HighlightModes ModePointChanged = (HighlightModes)512;
		private const HighlightModes ModeSeriesChanged = (HighlightModes)1024;
		private const HighlightModes ModeScopeChanged = (HighlightModes)2048;
		private const HighlightModes ModeRefresh = (HighlightModes)4096;
		private const HighlightModes ModeAttributesChanged = (HighlightModes)8192;
		/// <summary>
		/// PointChanged, SeriesChanged and AttributesChanged together (512 + 1024 + 8192);
		/// ModeScopeChanged is not included.
		/// </summary>
		private const HighlightModes ModeAllChanged = (HighlightModes)9728;
		/// <summary>
		/// Marks a hit test made only to find a link; OnMouseMove skips its series-leave path for
		/// probe results.
		/// </summary>
		private const HighlightModes ModeProbe = (HighlightModes)65536;
		private const HighlightSpeed DefaultSpeed = (HighlightSpeed)1;
		private const GalleryAttribute HighlightGalleryAttribute = (GalleryAttribute)7;

		private int series;
		private int point;
		private HighlightModes mode;
		private HighlightSpeed speed;
		private HighlightFlags flags;
		private IHighlightSource ignoredSource;
		private ChartCore chart;
		/// <summary>
		/// Net count from Lock. While it is above zero, Active stays cleared and Enabled changes
		/// only EnabledFlag.
		/// </summary>
		private int lockCount;
		private object attributes;
		/// <summary>
		/// Hover events since the last mouse move or leave, compared against speed.
		/// </summary>
		private HighlightSpeed hoverCount;
		private PointAttributes pointAttributes;
		/// <summary>
		/// Gallery highlight attributes cached by SolveHighlight, keyed by lastGallery and
		/// lastMode.
		/// </summary>
		private PointAttributes galleryAttributes;
		private Gallery lastGallery;
		private HighlightModes lastMode;

		internal event HighlightEventHandler InternalHighlighted;

		internal HighlightSettings(ChartCore chart)
		{
			speed = DefaultSpeed;
			flags = HighlightFlags.Default;
			this.chart = chart;
		}

		public void Dispose()
		{
		}

		void IPersistable.Serialize(bool bSerialize, IPersistBase persistence)
		{
			// Bit 2 of the persistence flags selects separate Enabled and Dimmed entries.
			// Otherwise the three Mask bits (EnabledFlag, Active, Dimmed2) are saved as one Flags
			// value defaulting to Default.
			if (((int)persistence.Flags & 2) != 0)
			{
				flags = (HighlightFlags)(int)DrawingUtils.SerializeFlag(persistence, "Enabled", (uint)flags, (uint)HighlightFlags.EnabledFlag, true, true);
				flags = (HighlightFlags)(int)DrawingUtils.SerializeFlag(persistence, "Dimmed", (uint)flags, (uint)HighlightFlags.Dimmed2, true, true);
			}
			else
			{
				flags = (HighlightFlags)persistence.Serialize("Flags", (Enum)(flags & HighlightFlags.Mask), (Enum)HighlightFlags.Default);
			}
			speed = (HighlightSpeed)persistence.Serialize("Speed", (Enum)speed, (Enum)DefaultSpeed);
			pointAttributes = (PointAttributes)persistence.Serialize("PointAttributes", pointAttributes, (string)null, default(ObjFlags));
		}

		void IHighlightManager.OnMouseMove(int x, int y, IHighlightSource source)
		{
			if ((flags & HighlightFlags.Active) == 0)
			{
				return;
			}
			// A reset requested by RequestMouseReset or by a consumed IgnoreNext is carried out
			// once, here.
			bool reset = false;
			if ((flags & HighlightFlags.ResetPending) != 0)
			{
				flags &= ~HighlightFlags.ResetPending;
				reset = true;
			}
			// Any movement restarts the hover count, so a new highlight needs speed further hover
			// events.
			hoverCount = 0;
			// Movement only updates or clears an existing highlight; a new one starts from
			// OnMouseHover.
			if ((mode & ModeActive) != 0)
			{
				HighlightEventArgs args = new HighlightEventArgs();
				if (!source.IsHighlight(new Point(x, y), args))
				{
					ClearHighlight(source);
					reset = true;
				}
				else
				{
					AdjustScope(args);
					HighlightModes changes = GetChangeModes(args);
					if (changes != 0)
					{
						// When both the hit and the current highlight have series scope and the
						// series differs, the old series highlight is ended instead of moved. The
						// mode resets to the flag bits, the event reports the old series and point
						// with ModeSeriesChanged, and the new series is not highlighted here.
						if ((args.Mode & ModeProbe) == 0 && args.Series != series && (args.Mode & ModeSeries) != 0 && (mode & ModeSeries) != 0)
						{
							mode = (HighlightModes)((int)flags & ModeMask);
							RaiseHighlighted(source, new HighlightEventArgs(changes | ModeSeriesChanged, series, point));
						}
						else
						{
							HighlightItem(source, args);
						}
						reset = true;
					}
				}
			}
			if (reset)
			{
				source.ResetMouse();
			}
		}

		void IHighlightManager.OnMouseHover(object sender, IHighlightSource source)
		{
			if ((flags & HighlightFlags.Active) == 0)
			{
				return;
			}
			hoverCount++;
			// With the default speed of 1 the first hover proceeds; with 3, the first two hovers
			// only call ResetMouse and the third hit-tests.
			if (hoverCount < speed)
			{
				source.ResetMouse();
				return;
			}
			// A pending IgnoreNext swallows this hover and makes the next OnMouseMove call
			// ResetMouse.
			if ((flags & HighlightFlags.IgnoreNext) != 0)
			{
				flags &= ~HighlightFlags.IgnoreNext;
				flags |= HighlightFlags.ResetPending;
				return;
			}
			// sender must be a Control, because the cursor position is converted to its client
			// coordinates.
			Point position = ((Control)sender).PointToClient(Control.MousePosition);
			HighlightEventArgs args = new HighlightEventArgs();
			if (!source.IsHighlight(position, args))
			{
				ClearHighlight(source);
				source.ResetMouse();
				return;
			}
			AdjustScope(args);
			HighlightItem(source, args);
		}

		void IHighlightManager.OnMouseLeave(IHighlightSource source)
		{
			if ((flags & HighlightFlags.Active) == 0)
			{
				return;
			}
			hoverCount = 0;
			ClearHighlight(source);
		}

		void IHighlightManager.OnMouseEnter(IHighlightSource source)
		{
			// While IgnoreNext is pending, the first source to enter is recorded if none is, and
			// entering any other source cancels IgnoreNext.
			if ((flags & HighlightFlags.IgnoreNext) != 0)
			{
				if (ignoredSource == null)
				{
					ignoredSource = source;
					return;
				}
				if (ignoredSource != source)
				{
					flags &= ~HighlightFlags.IgnoreNext;
					ignoredSource = null;
				}
			}
		}

		int IHighlightManager.Series
		{
			get
			{
				return series;
			}
		}

		int IHighlightManager.Point
		{
			get
			{
				return point;
			}
		}

		object IHighlightManager.Attributes
		{
			get
			{
				return attributes;
			}
		}

		HighlightModes IHighlightManager.Mode
		{
			get
			{
				return mode;
			}
		}

		void IHighlightManager.SolveHighlight(AttributesBase attributesBase)
		{
			// Gallery attributes are fetched again only when the gallery or mode differs from the
			// cached pair.
			if (lastGallery != attributesBase.m_nGallery || lastMode != mode)
			{
				lastMode = mode;
				lastGallery = attributesBase.m_nGallery;
				galleryAttributes = (PointAttributes)attributesBase.m_pGalleryType.GetAttr(attributesBase.m_nGalleryIndex, HighlightGalleryAttribute, (int)mode, (PaintMarkBase)null);
			}
			// Gallery attributes are applied first and the user's PointAttributes last.
			if (galleryAttributes != null)
			{
				galleryAttributes.ApplyToBase(attributesBase);
			}
			if (pointAttributes != null)
			{
				pointAttributes.ApplyToBase(attributesBase);
			}
		}

		void IHighlightManager.IgnoreNext(IHighlightSource source)
		{
			flags |= HighlightFlags.IgnoreNext;
			ignoredSource = source;
			if (source != null)
			{
				source.ResetMouse();
			}
		}

		IUIObject IHighlightManager.GetUIObject(HighlightEventArgs args)
		{
			return new PointHitTarget(chart, args.Series, args.Point);
		}

		int IHighlightManager.Lock(int count)
		{
			// Example: Lock(1) from 0 clears Active, and a second Lock(1) makes 2. Lock(-1) then
			// makes 1 with no change, and a final Lock(-1) back to 0 sets Active again only if
			// EnabledFlag is set.
			if (lockCount == 0 && count > 0)
			{
				flags &= ~HighlightFlags.Active;
			}
			lockCount += count;
			if (lockCount == 0 && count < 0)
			{
				if ((flags & HighlightFlags.EnabledFlag) != 0)
				{
					flags |= HighlightFlags.Active;
				}
				else
				{
					flags &= ~HighlightFlags.Active;
				}
			}
			return lockCount;
		}

		void IHighlightManager.GenerateEvent(HighlightEvent eventType, IUIObject obj)
		{
			// Only event type 0, the value HighlightToolSettings sends for link clicks, is
			// handled; its object is passed to the chart's OnProcessUrl.
			if (eventType != 0)
			{
				return;
			}
			chart.OnProcessUrl(obj);
		}

		event HighlightEventHandler IHighlightManager.Highlighted
		{
			add
			{
				InternalHighlighted += value;
			}
			remove
			{
				InternalHighlighted -= value;
			}
		}

		private void RaiseHighlighted(object sender, HighlightEventArgs args)
		{
			if (InternalHighlighted != null)
			{
				InternalHighlighted(sender, args);
			}
		}

		/// <summary>Gets or sets whether highlighting is enabled.</summary>
		public bool Enabled
		{
			get
			{
				return (flags & HighlightFlags.EnabledFlag) != 0;
			}
			set
			{
				// While locked only EnabledFlag changes, and Lock restores Active from it when the
				// count returns to zero.
				if (value)
				{
					flags |= HighlightFlags.EnabledFlag;
					if (lockCount == 0)
					{
						flags |= HighlightFlags.Active;
					}
				}
				else
				{
					flags &= ~HighlightFlags.EnabledFlag;
					if (lockCount == 0)
					{
						flags &= ~HighlightFlags.Active;
					}
				}
			}
		}

		/// <summary>Gets or sets whether items that are not highlighted are dimmed.</summary>
		public bool Dimmed
		{
			get
			{
				return (flags & HighlightFlags.Dimmed2) != 0;
			}
			set
			{
				if (value)
				{
					flags |= HighlightFlags.Dimmed2;
					return;
				}
				flags &= ~HighlightFlags.Dimmed2;
			}
		}

		/// <summary>Gets or sets how fast an item is highlighted.</summary>
		public HighlightSpeed Speed
		{
			get
			{
				return speed;
			}
			set
			{
				speed = value;
			}
		}

		/// <summary>Gets the attributes applied to highlighted points.</summary>
		public PointAttributes PointAttributes
		{
			get
			{
				// Created on first read, so after any read SolveHighlight and Serialize see a
				// non-null value.
				if (pointAttributes == null)
				{
					pointAttributes = new PointAttributes();
				}
				return pointAttributes;
			}
		}

		/// <summary>Highlights the item described by the arguments.</summary>
		public void HighlightItem(object sender, HighlightEventArgs args)
		{
			bool notify = false;
			HighlightModes changes = 0;
			// With no listeners, the new state is stored without comparison or events.
			if (InternalHighlighted != null)
			{
				if ((mode & ModeActive) != 0)
				{
					// Example: moving from series 0 point 2 to point 3 gives ModePointChanged
					// (512), so a ModeLeave | 512 event (768) is raised for (0, 2) before the
					// event for (0, 3).
					changes = GetChangeModes(args);
					if (changes != 0)
					{
						mode = (HighlightModes)((int)flags & ModeMask);
						RaiseHighlighted(sender, new HighlightEventArgs(ModeLeave | changes, series, point));
					}
				}
				else
				{
					// Nothing was highlighted, so every item-level change is reported.
					changes = ModeAllChanged;
				}
				if (changes != 0)
				{
					notify = true;
				}
				else
				{
					// Same item, scope and attributes means no state change and no event.
					return;
				}
			}
			series = args.Series;
			point = args.Point;
			attributes = args.Attributes;
			// With default flags, a hit whose mode is 0 becomes 1 | 16 = 17.
			mode = args.Mode | ModeActive;
			mode |= (HighlightModes)((int)flags & ModeMask);
			if (notify)
			{
				// The caller's args object is modified and sent as the event, carrying the new
				// mode plus the change bits.
				args.Mode = mode | changes;
				RaiseHighlighted(sender, args);
			}
		}

		/// <summary>Removes the current highlight.</summary>
		public void ClearHighlight(object sender)
		{
			// Only an active highlight raises an event. Series and point keep their old values,
			// which the event reports.
			if ((mode & ModeActive) != 0)
			{
				mode = (HighlightModes)((int)flags & ModeMask);
				if (InternalHighlighted != null)
				{
					RaiseHighlighted(sender, new HighlightEventArgs(ModeAllChanged, series, point));
				}
			}
		}

		internal HighlightModes GetChangeModes(HighlightEventArgs args)
		{
			HighlightModes changes = 0;
			if (args.Point != point)
			{
				changes |= ModePointChanged;
			}
			if (((int)args.Mode & ModeScopeMask) != ((int)mode & ModeScopeMask))
			{
				changes |= ModeScopeChanged;
			}
			if (args.Series != series)
			{
				changes |= ModeSeriesChanged;
			}
			// Attributes are compared by reference.
			if (args.Attributes != attributes)
			{
				changes |= ModeAttributesChanged;
			}
			return changes;
		}

		internal void RefreshHighlight()
		{
			// Clears bits 0 to 6 of mode, ModeActive and scope included, keeps the higher bits and
			// copies in the flag bits. The event carries ModeRefresh, series and point 0, and a
			// null sender.
			mode = (HighlightModes)((int)mode & ~ModeMask);
			mode |= (HighlightModes)((int)flags & ModeMask);
			RaiseHighlighted(null, new HighlightEventArgs(mode | ModeRefresh, 0, 0));
		}

		internal bool ForceRefresh
		{
			get
			{
				return (flags & HighlightFlags.ForceRefresh) != 0;
			}
			set
			{
				if (value)
				{
					flags |= HighlightFlags.ForceRefresh;
				}
				else
				{
					flags &= ~HighlightFlags.ForceRefresh;
				}
				// The refresh event is raised on every set, even when the value is unchanged.
				RefreshHighlight();
			}
		}

		internal void RequestMouseReset()
		{
			// Consumed by the next OnMouseMove while Active, which then calls ResetMouse.
			flags |= HighlightFlags.ResetPending;
		}

		private void AdjustScope(HighlightEventArgs args)
		{
			// Series -1 means all series and is checked first, so (-1, -1) gets only
			// ModeAllSeries.
			if (args.Series == -1)
			{
				args.Mode |= ModeAllSeries;
				return;
			}
			if (args.Point == -1)
			{
				args.Mode |= ModeSeries;
			}
		}

		[Flags]
		private enum HighlightFlags : int
		{
			Dimmed2 = 16,
			ForceRefresh = 32,
			Active = 256,
			IgnoreNext = 512,
			ResetPending = 1024,
			EnabledFlag = 2048,
			/// <summary>
			/// EnabledFlag | Active | Dimmed2 (2048 + 256 + 16). Default is the same, so
			/// highlighting starts enabled, active and dimmed.
			/// </summary>
			Mask = 2320,
			Default = 2320,
		}
	}

	/// <summary>Controls how a tool highlights the items of the chart.</summary>
	public partial class HighlightToolSettings : IPersistable
	{
		private const int ModeMask = 127;
		private const HighlightModes ModeProbe = (HighlightModes)65536;
		private const UIValue LinkValue = (UIValue)2;
		private const HighlightEvent ProcessUrlEvent = 0;

		/// <summary>
		/// Enabled2, Hovering and Clicking are persisted. The low seven bits mirror the manager's
		/// mode through SetModes, which is where Dirty (32) comes from.
		/// </summary>
		private HighlightToolFlags flags;
		private IHighlightManager manager;
		private IHighlightListener target;
		private HighlightEventHandler handler;
		internal bool isTracking;
		internal Control hostControl;

		internal HighlightToolSettings(IHighlightListener target)
		{
			InitializeFlags();
			this.target = target;
		}

		void IPersistable.Serialize(bool bSerialize, IPersistBase persistence)
		{
			SerializeFlags(bSerialize, persistence);
		}

		internal void SerializeFlags(bool bSerialize, IPersistBase persistence)
		{
			// Only Enabled2, Hovering and Clicking (Mask 1792) are written, and the default has
			// all three.
			flags = (HighlightToolFlags)persistence.Serialize("Flags", (Enum)(flags & HighlightToolFlags.Mask), (Enum)HighlightToolFlags.AllFlags);
		}

		private void InitializeFlags()
		{
			flags = HighlightToolFlags.AllFlags;
		}

		/// <summary>Gets or sets whether the tool highlights items.</summary>
		public bool Enabled
		{
			get
			{
				return (flags & HighlightToolFlags.Enabled2) != 0;
			}
			set
			{
				if (value)
				{
					// Enabled2 and Hovering change together, then UpdateHandler attaches or
					// detaches the listener.
					flags |= HighlightToolFlags.Enabled2 | HighlightToolFlags.Hovering;
				}
				else
				{
					flags &= ~(HighlightToolFlags.Enabled2 | HighlightToolFlags.Hovering);
				}
				UpdateHandler();
			}
		}

		internal IHighlightManager HighlightManager
		{
			get
			{
				return manager;
			}
			set
			{
				// The listener is removed from the old manager before the new one is stored;
				// setting null leaves it detached.
				DetachHandler();
				manager = value;
				if (manager != null)
				{
					SetModes(manager.Mode);
					UpdateHandler();
				}
			}
		}

		internal HighlightModes GetHighlightState(out int series, out int point)
		{
			HighlightModes mode = manager.Mode;
			// Reports nothing highlighted when Hovering is off, whatever the manager holds.
			// manager must be set.
			if (mode != 0 && (flags & HighlightToolFlags.Hovering) != 0)
			{
				series = manager.Series;
				point = manager.Point;
			}
			else
			{
				series = point = 0;
				mode = 0;
			}
			return mode;
		}

		internal void ForwardMouseMove(MouseEventArgs e, IHighlightSource source)
		{
			if ((flags & HighlightToolFlags.Enabled2) != 0)
			{
				manager.OnMouseMove(e.X, e.Y, source);
			}
			// The hand cursor over links needs both Dirty and Clicking. Dirty is clear by default
			// until SetModes copies bit 32 from the manager's mode.
			if ((flags & (HighlightToolFlags.Dirty | HighlightToolFlags.Clicking)) == (HighlightToolFlags.Dirty | HighlightToolFlags.Clicking))
			{
				hostControl.Cursor = GetLinkObjectAt(e.X, e.Y, source) != null ? Cursors.Hand : Cursors.Arrow;
			}
		}

		internal void ForwardMouseLeave(IHighlightSource source)
		{
			if ((flags & HighlightToolFlags.Enabled2) != 0)
			{
				manager.OnMouseLeave(source);
			}
		}

		internal void ForwardMouseEnter(IHighlightSource source)
		{
			if ((flags & HighlightToolFlags.Enabled2) != 0)
			{
				manager.OnMouseEnter(source);
			}
		}

		internal void ForwardMouseHover(IHighlightSource source)
		{
			if ((flags & HighlightToolFlags.Enabled2) != 0)
			{
				manager.OnMouseHover(hostControl, source);
			}
		}

		internal void ForwardMouseClick(MouseEventArgs e, IHighlightSource source)
		{
			// Same condition as the cursor update; a click on a link hands its object to the
			// manager's GenerateEvent.
			if ((flags & (HighlightToolFlags.Dirty | HighlightToolFlags.Clicking)) == (HighlightToolFlags.Dirty | HighlightToolFlags.Clicking))
			{
				IUIObject obj = GetLinkObjectAt(e.X, e.Y, source);
				if (obj != null)
				{
					manager.GenerateEvent(ProcessUrlEvent, obj);
				}
			}
		}

		internal void SetTracking(bool tracking)
		{
			isTracking = tracking;
			UpdateHandler();
		}

		internal void SetModes(HighlightModes modes)
		{
			flags = (HighlightToolFlags)((int)flags & ~ModeMask);
			// Keeps the bits above ModeMask and replaces the low seven with those of modes.
			flags = (HighlightToolFlags)((int)flags | (int)modes & ModeMask);
		}

		private IUIObject GetLinkObjectAt(int x, int y, IHighlightSource source)
		{
			HighlightEventArgs args = new HighlightEventArgs();
			// The hit test runs in probe mode, and only objects whose link has a non-null FinalUrl
			// are returned.
			args.Mode = ModeProbe;
			if (!source.IsHighlight(new Point(x, y), args))
			{
				return null;
			}
			IUIObject obj = manager.GetUIObject(args);
			if (obj != null)
			{
				ILink link = obj.GetValue(LinkValue) as ILink;
				if (link == null || link.FinalUrl == null)
				{
					obj = null;
				}
			}
			return obj;
		}

		private void DetachHandler()
		{
			if (handler != null)
			{
				if (manager != null)
				{
					manager.Highlighted -= handler;
				}
				handler = null;
			}
		}

		private void UpdateHandler()
		{
			// The listener is subscribed only while tracking and Hovering. The handler field
			// prevents a second subscription, and the mode bits are synced again on attach.
			if (isTracking && (flags & HighlightToolFlags.Hovering) != 0)
			{
				if (handler == null && manager != null)
				{
					handler = new HighlightEventHandler(target.OnHighlight);
					manager.Highlighted += handler;
					SetModes(manager.Mode);
				}
			}
			else
			{
				DetachHandler();
			}
		}

		internal void HighlightItemAt(int series, int point, HighlightModes mode)
		{
			if ((flags & HighlightToolFlags.Enabled2) != 0)
			{
				HighlightEventArgs args = new HighlightEventArgs(mode, series, point);
				// target is passed as the sender of the resulting events.
				manager.HighlightItem(target, args);
			}
		}

		internal void ClearHighlightTool()
		{
			if ((flags & HighlightToolFlags.Enabled2) != 0)
			{
				manager.ClearHighlight(target);
			}
		}

		internal void LockHighlight(int count)
		{
			if ((flags & HighlightToolFlags.Enabled2) != 0)
			{
				manager.Lock(count);
			}
		}

		[Flags]
		internal enum HighlightToolFlags : int
		{
			Dirty = 32,
			Enabled2 = 256,
			Hovering = 512,
			Clicking = 1024,
			Mask = 1792,
			AllFlags = 1792,
		}
	}

	/// <summary>Controls how the data grid highlights its cells.</summary>
	public sealed class HighlightGridSettings : HighlightToolSettings, IPersistable
	{
		private const ElementColor HighlightBackColor = (ElementColor)24;
		private const ElementColor HighlightBorderColor = (ElementColor)22;
		private const ElementColor HighlightTextColor = (ElementColor)23;

		private Color color;
		private Color borderColor;
		private Color textColor;
		private FontStyle fontStyle;
		private IDisplayInfo displayInfo;
		/// <summary>
		/// The low three bits hold DataCells and Immediate2 is 8, so Default (10) is Immediate2
		/// with DataCells 2.
		/// </summary>
		internal HighlightGridFlags gridFlags;

		internal HighlightGridSettings(IHighlightListener target) : base(target)
		{
			gridFlags = HighlightGridFlags.Default;
		}

		void IPersistable.Serialize(bool bSerialize, IPersistBase persistence)
		{
			// Writes the base tool flags first, then the grid flags, colors and font style.
			SerializeFlags(bSerialize, persistence);
			gridFlags = (HighlightGridFlags)persistence.Serialize("GridFlags", (Enum)gridFlags, (Enum)HighlightGridFlags.Default);
			persistence.Serialize("Color", ref color, Color.Empty);
			persistence.Serialize("BorderColor", ref borderColor, Color.Empty);
			persistence.Serialize("TextColor", ref textColor, Color.Empty);
			fontStyle = (FontStyle)persistence.Serialize("FontStyle", (Enum)fontStyle, (Enum)FontStyle.Regular);
		}

		/// <summary>Gets or sets the background color of highlighted cells.</summary>
		public Color Color
		{
			get
			{
				return color;
			}
			set
			{
				color = value;
			}
		}

		/// <summary>Gets or sets the border color of highlighted cells.</summary>
		public Color BorderColor
		{
			get
			{
				return borderColor;
			}
			set
			{
				borderColor = value;
			}
		}

		/// <summary>Gets or sets the text color of highlighted cells.</summary>
		public Color TextColor
		{
			get
			{
				return textColor;
			}
			set
			{
				textColor = value;
			}
		}

		/// <summary>Gets or sets the font style of highlighted cells.</summary>
		public FontStyle FontStyle
		{
			get
			{
				return fontStyle;
			}
			set
			{
				fontStyle = value;
			}
		}

		/// <summary>Gets or sets whether cells are highlighted immediately.</summary>
		public bool Immediate
		{
			get
			{
				return (gridFlags & HighlightGridFlags.Immediate2) != 0;
			}
			set
			{
				if (value)
				{
					gridFlags |= HighlightGridFlags.Immediate2;
					return;
				}
				gridFlags &= ~HighlightGridFlags.Immediate2;
			}
		}

		/// <summary>Gets or sets which data cells are highlighted.</summary>
		public HighlightData DataCells
		{
			get
			{
				return (HighlightData)((int)gridFlags & (int)HighlightGridFlags.DataCellsMask);
			}
			set
			{
				// The low three bits are cleared and value is ORed in.
				gridFlags &= ~HighlightGridFlags.DataCellsMask;
				gridFlags = (HighlightGridFlags)((int)gridFlags | (int)value);
			}
		}

		internal IDisplayInfo DisplayInfo
		{
			get
			{
				return displayInfo;
			}
			set
			{
				displayInfo = value;
			}
		}

		internal void PreparePaint(GridPaintCache cache)
		{
			// displayInfo must be set; each element color is looked up with this setting's own
			// color passed alongside.
			Color elementColor = displayInfo.GetElementColor(HighlightBackColor, color);
			// A new brush and pen are made on every call, held by the cache and released by
			// DisposeResources.
			cache.brush = new SolidBrush(elementColor);
			elementColor = displayInfo.GetElementColor(HighlightBorderColor, borderColor);
			cache.pen = new Pen(elementColor);
			cache.textColor = displayInfo.GetElementColor(HighlightTextColor, textColor);
			// A transparent text color is stored as Color.Empty.
			if (cache.textColor == Color.Transparent)
			{
				cache.textColor = Color.Empty;
			}
			// cache.font must already hold the base font. A styled copy replaces it, and ownsFont
			// marks that copy for disposal.
			if (fontStyle != FontStyle.Regular)
			{
				cache.font = new Font(cache.font, fontStyle);
				cache.ownsFont = true;
			}
		}

		[Flags]
		internal enum HighlightGridFlags : int
		{
			DataCellsMask = 7,
			Immediate2 = 8,
			Default = 10,
		}
	}

	/// <summary>
	/// Holds the drawing resources PreparePaint builds for one paint pass.
	/// </summary>
	internal sealed class GridPaintCache
	{
		public Brush brush;
		public Pen pen;
		public Font font;
		public Color textColor;
		public bool ownsFont;

		public void DisposeResources()
		{
			// Only a font created by PreparePaint is disposed, so a font assigned by the caller is
			// left alone.
			if (ownsFont)
			{
				font.Dispose();
			}
			if (brush != null)
			{
				brush.Dispose();
			}
			if (pen != null)
			{
				pen.Dispose();
			}
		}

		public GridPaintCache()
		{
		}
	}
}
