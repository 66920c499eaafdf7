/*
 * Defines the Windows Forms chart control on top of ChartWinForms. The public constructor
 * validates a license, then builds the container frame, the display info and the components.
 * Serialization goes through ISerializable. GetObjectData and the deserialization constructor wrap
 * the SerializationInfo in an InfoSerializer or InfoDeserializer and hand it to PersistChart.
 * SerializeOptions reads or writes only throwaway values, gated by file version. Each public event
 * keeps its handlers in a private delegate field, and the matching protected On* override invokes
 * that delegate with this control as sender.
 */
using System;
using System.ComponentModel;
using System.Security.Permissions;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Security;
using System.Windows.Forms;
using System.Xml.Serialization;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Extensions;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// The license attribute names the provider that LicenseManager.Validate uses in the public
	/// constructor; Gallery is the property a designer property grid selects first.
	/// </summary>
	[LicenseProvider(typeof(RegistryLicenseProvider))]
	[DefaultProperty("Gallery")]
	[Designer("SysaVo.ChartFX.Designer.ClientDesigner,ChartFX.Designer, Version=6.2.1342.0")]
	public class Chart: ChartWinForms, ISerializable, IContainerX
	{
		/// <summary>
		/// Alias for ChartPaintFlags.Default, kept as a compile-time constant inside the assembly.
		/// </summary>
		internal const ChartPaintFlags DefaultOptions = ChartPaintFlags.Default;

		/// <summary>
		/// Backing delegates for the custom event accessors below; each stays null until a handler
		/// is added, which is why every On* method tests for null before invoking.
		/// </summary>
		private WHEventHandler m_prePaint;
		private WHEventHandler m_postPaint;
		private AxisLabelEventHandler m_getAxisLabel;
		private PointLabelEventHandler m_getPointLabel;
		private PaintMarkerEventHandler m_prePaintMarker;
		private PaintMarkerEventHandler m_paintMarker;
		private MouseEventHandlerX m_doubleClick;
		private MouseEventHandlerX m_mouseDown;
		private MouseEventHandlerX m_mouseUp;
		private MouseEventHandlerX m_mouseMove;
		private AxisEventHandler m_userScroll;
		private CommandUIEventHandler m_internalCommand;
		private CommandUIEventHandler m_userCommand;
		private ChangedByUserEventHandler m_changedByUser;
		private GetTipEventHandler m_getTip;
		private PointLabelEventHandler m_dataChangedByUser;
		private ConditionalAttributesEventHandler m_conditionalAttributes;
		private System.EventHandler m_attributesChanged;

		#region Constructors

		//-----------------------------------------------------------------
		internal enum ChartMode
		{
			ModeNone = 16, 
			/// <summary>
			/// 0x3fff sets the lowest 14 bits, which is 16383.
			/// </summary>
			ModeAll = 0x3fff, 
			ModeLegacy = 35
		}

		//-----------------------------------------------------------------
		public Chart()
		{
			// Layout is suspended until ResumeLayout at the end, so creating components and
			// applying defaults does not trigger intermediate layout passes.
			this.SuspendLayout();
			// LicenseManager.Validate asks the provider from the LicenseProvider attribute for a
			// license and throws LicenseException if none can be granted, so construction stops
			// here without one; the result is cast to ChartLicense.
			m_lic = (ChartLicense)LicenseManager.Validate(typeof(Chart), this);
			// The frame is created before the display info and the components;
			// EnsureDefaultBackground and OnHandleCreated later read m_form's backAdornment and
			// frameFlags.
			m_form = new ContainerFrame(this);
			m_chi = new ChartDisplayInfo(this);
			// Components are created first so that ApplyDefaults, called next, has them in place
			// to configure.
			CreateComponents();
			ApplyDefaults();
			this.ResumeLayout();
		}

		//-----------------------------------------------------------------
		protected Chart(SerializationInfo info, StreamingContext context)
		{
			// Deserialization path: the raw SerializationInfo is wrapped so PersistChart can read
			// it through the same interface the save path writes with.
			InfoDeserializer serInfo = new InfoDeserializer(info, context);
			// As in the public constructor, m_chi is created before anything else touches the
			// chart.
			m_chi = new ChartDisplayInfo(this);
			// The first argument is false here and true in GetObjectData, so one routine serves
			// both the load and the save direction.
			PersistChart(false, serInfo, true);
		}

		//-----------------------------------------------------------------
		// The System.Runtime.Serialization.ISerializable implementation
		void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Explicit interface implementation, reachable only through an ISerializable reference
			// such as a formatter; it mirrors the deserialization constructor with the save flag
			// set.
			InfoSerializer serInfo = new InfoSerializer(info, context);
			PersistChart(true, serInfo, true);
		}

		#endregion

		//-----------------------------------------------------------------
		internal override void RefreshRenderer()
		{
			// Refreshing the renderer is delegated entirely to m_chobj.
			m_chobj.Refresh();
		}

		//-----------------------------------------------------------------
		protected override bool IsInputKey(Keys keyData)
		{
			// The base class decides first; anything it already treats as an input key is accepted
			// unchanged.
			bool choc = base.IsInputKey(keyData);

			if (!choc)
			{
				// The switch compares the whole keyData value, modifiers included. Plain Keys.Left
				// matches and returns true, so Windows Forms delivers it to the control's key
				// handling instead of using it to move focus. Keys.Left | Keys.Shift matches no
				// case and ends up false unless the base accepted it.
				switch (keyData) 
				{
					case Keys.Left:
					case Keys.Right:
					case Keys.Up:
					case Keys.Down:
					case Keys.PageUp:
					case Keys.PageDown:
					case Keys.Home:
					case Keys.End:
						return true;
				}
			}
			else
				return true;
			// Reached only when the base rejected the key and it is not one of the eight
			// navigation keys.
			return false;
		}

		//-----------------------------------------------------------------
		internal override void EnsureDefaultBackground()
		{
			// A default background is installed only when the frame has none, so a background that
			// is already set is never replaced here.
			if (m_form.backAdornment == null)
				SetBackground(new SysaVo.ChartFX.Borders.DefaultBackground(), true);
		}

		#region IContainerX
		//-----------------------------------------------------------------
		void IContainerX.NavigateToUrl(string str, string target, bool combine)
		{
		}
		#endregion

		//-----------------------------------------------------------------
		protected override void OnHandleCreated(EventArgs args)
		{
			// When the frame's flags lack RenderFlags.Shadow, the resize logic runs once as soon
			// as the window handle exists, before the base handler. With Shadow set, this extra
			// resize is skipped.
			if ((m_form.frameFlags & RenderFlags.Shadow) == 0)
				OnResize(args);
			base.OnHandleCreated(args);
		}

		//-----------------------------------------------------------------
		internal override void SerializeOptions(IPersistBase po, bool load)
		{
			// These locals only absorb the values being read or written, so this method persists
			// no real state. It keeps the set of option entries that exist for each file version.
			String dmy=null;
			bool dmyBool=false;
			int dmyInt=0;
			// ImgMap and PostBackURL are handled at every file version.
			po.Serialize("ImgMap",ref dmyInt,0);
			po.Serialize("PostBackURL",ref dmy,default(String));
			// Starting rule: ProxyUri is present from version 22 on.
			bool fv2021 = po.FileVersion>=22 ;
			// Files older than 21 carry three URL entries, and the ProxyUri rule becomes version
			// 17 or later. Traced: version 18 handles ImgMap, PostBackURL, URLTarget,
			// URLParamMask, URLOptions, ProxyUri, HtmlTag and Visible. Version 21 handles only
			// ImgMap, PostBackURL, HtmlTag and Visible, since it fails both the 22 test and the
			// under-21 branch. Version 12 handles ImgMap, PostBackURL and the three URL entries.
			if (po.FileVersion<21)
			{
				po.Serialize("URLTarget",ref dmy,default(String));
				po.Serialize("URLParamMask",ref dmy,default(String));
				po.Serialize("URLOptions",ref dmyInt,0);
				fv2021 = po.FileVersion>=17;
			}
			if (fv2021)
				po.Serialize("ProxyUri",ref dmy,default(String));
			// HtmlTag and Visible exist only from version 13; Visible's fallback is true where the
			// others use null or 0.
			if (po.FileVersion>=13)
			{
				po.Serialize("HtmlTag",ref dmy,default(String));
				po.Serialize("Visible",ref dmyBool,true);
			}
		}
		#region declaration events

		//-----------------------------------------------------------------
		/// <summary>
		/// The PrePaint event is raised before chart will be redrawn.
		/// </summary>
		/// <seealso cref="PostPaint">PostPaint Event</seealso>
		[Category("Event")]
		public event WHEventHandler PrePaint
		{
			// MethodImplOptions.Synchronized on an instance accessor locks the chart instance for
			// the call, so concurrent add and remove calls cannot lose a handler while combining
			// delegates. The same pattern repeats for every event below except Highlighted.
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_prePaint += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_prePaint -= value; }
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// The PostPaint event is raised after chart has completed its drawing.
		/// </summary>
		/// <seealso cref="PrePaint">PrePaint Event</seealso>
		[Category("Event")]
		public event WHEventHandler PostPaint
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_postPaint += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_postPaint -= value; }
		}

		//-----------------------------------------------------------------
		/// <include file='Documentation/help.xml' path='help/item[@name="GetAxisLabel"]'/>
		[Category("Event")]
		public event AxisLabelEventHandler GetAxisLabel
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_getAxisLabel += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_getAxisLabel -= value; }
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// The event will be raised when chart need to show values on DataPoint.
		/// </summary>
		[Category("Event")]
		public event PointLabelEventHandler GetPointLabel
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_getPointLabel += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_getPointLabel -= value; }
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// PrePaintMarker is raised when chart need to paint a marker on DataPoint.
		/// </summary>
		/// <seealso cref="PaintMarker">PaintMarker Event</seealso>
		[Category("Event")]
		public event PaintMarkerEventHandler PrePaintMarker
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_prePaintMarker += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_prePaintMarker -= value; }
		}
		//-----------------------------------------------------------------
		/// <summary>
		/// PaintMarker has been raised when chart has completed its drawing 
		/// DataPoint marker.
		/// </summary>
		/// <seealso cref="PrePaintMarker">PrePaintMarker Event</seealso>
		[Category("Event")]
		public event PaintMarkerEventHandler PaintMarker
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_paintMarker += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_paintMarker -= value; }
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// The ProcessUrl event is raised when the user clicks on an object containing 
		/// a URL property.
		/// </summary>
		[Category("Event")]
		public event ProcessUrlEventHandler ProcessUrl
		{
			// Backed by m_processUrl, which is declared further down next to OnProcessUrl.
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_processUrl += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_processUrl -= value; }
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// DoubleClick is raised when the user double-clicks on the control with 
		/// the mouse pointer.
		/// </summary>
		[Category("Event.Mouse")]
		public event MouseEventHandlerX DoubleClick
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_doubleClick += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_doubleClick -= value; }
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// MouseDown is raised when the user pressed the mouse pointer.
		/// </summary>
		[Category("Event.Mouse")]
		public event MouseEventHandlerX MouseDown
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_mouseDown += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_mouseDown -= value; }
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// MouseUp is raised when the user releases the mouse button.
		/// </summary>
		[Category("Event.Mouse")]
		public event MouseEventHandlerX MouseUp
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_mouseUp += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_mouseUp -= value; }
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// MouseMove is raised when the mouse pointer is moved over the control.
		/// </summary>
		[Category("Event.Mouse")]
		public event MouseEventHandlerX MouseMove
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_mouseMove += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_mouseMove -= value; }
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// UserScroll is raised when user makes changes on chart, like panning, zooming, scrolling.
		/// </summary>
		[Category("Event")]
		public event AxisEventHandler UserScroll
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_userScroll += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_userScroll -= value; }
		}

		//-----------------------------------------------------------------
		[Category("Event")]
		public event CommandUIEventHandler InternalCommand
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_internalCommand += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_internalCommand -= value; }
		}

		//-----------------------------------------------------------------
		[Category("Event")]
		public event CommandUIEventHandler UserCommand
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_userCommand += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_userCommand -= value; }
		}

		//-----------------------------------------------------------------
		[Category("Event")]
		public event ChangedByUserEventHandler ChangedByUser
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_changedByUser += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_changedByUser -= value; }
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// GetTip is raised when the chart needs a tooltip text.
		/// </summary>
		[Category("Event.Mouse")]
		public event GetTipEventHandler GetTip
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_getTip += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_getTip -= value; }
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// DataChangedByUser is raised when a data value is changed in chart
		/// by user.
		/// </summary>
		[Category("Event")]
		public event PointLabelEventHandler DataChangedByUser
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_dataChangedByUser += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_dataChangedByUser -= value; }
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// ConditionalAttributesCallback is raised when conditional attributes
		/// are evaluated.
		/// </summary>
		[Category("Event")]
		public event ConditionalAttributesEventHandler ConditionalAttributesCallback
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_conditionalAttributes += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_conditionalAttributes -= value; }
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// The Highlighted event is raised when user moves mouse over 
		/// an object that has been highlighted.
		/// </summary>
		[Category("Event")]
		public event HighlightEventHandler Highlighted
		{
			// No backing field here: subscriptions go straight to m_highlighter's Highlighted
			// event, without the Synchronized attribute. If m_highlighter is null when a handler
			// is added or removed, the access throws NullReferenceException.
			add { this.m_highlighter.Highlighted += value; }
			remove { this.m_highlighter.Highlighted -= value; }
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// AttributesChanged is raised when the chart attributes change.
		/// </summary>
		[Category("Event")]
		public event System.EventHandler AttributesChanged
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add { m_attributesChanged += value; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove { m_attributesChanged -= value; }
		}

		//-----------------------------------------------------------------
		protected internal override void OnPrePaint(WHEventArgs e)
		{
			// Raised with this chart as sender; when nobody subscribed, the call does nothing. The
			// same guard-then-invoke shape holds for every On* override below.
			if (m_prePaint != null)
				m_prePaint(this, e);
		}

		//-----------------------------------------------------------------
		protected internal override void OnPostPaint(WHEventArgs e)
		{
			if (m_postPaint != null)
				m_postPaint(this, e);
		}

		//-----------------------------------------------------------------
		protected internal override void OnGetAxisLabel(AxisLabelEventArgs e)
		{
			// Handlers receive the same AxisLabelEventArgs instance, so a value one handler sets
			// on it is visible to the next handler and to the caller after return.
			if (m_getAxisLabel != null)
				m_getAxisLabel(this, e);
		}

		//-----------------------------------------------------------------
		protected internal override void OnGetPointLabel(PointLabelEventArgs e)
		{
			// As with axis labels, changes handlers make to the shared PointLabelEventArgs reach
			// whatever code raised the event.
			if (m_getPointLabel != null)
				m_getPointLabel(this, e);
		}

		//-----------------------------------------------------------------
		protected internal override void OnPrePaintMarker(PaintMarkerEventArgs e)
		{
			// Called before a marker is painted, while OnPaintMarker below is called after; both
			// share the PaintMarkerEventHandler delegate type but use separate fields.
			if (m_prePaintMarker != null)
				m_prePaintMarker(this, e);
		}

		//-----------------------------------------------------------------
		protected internal override void OnPaintMarker(PaintMarkerEventArgs e)
		{
			if (m_paintMarker != null)
				m_paintMarker(this, e);
		}

		/// <summary>
		/// Declared with an explicit null initializer; the ProcessUrl event's accessors add to and
		/// remove from it.
		/// </summary>
		private ProcessUrlEventHandler m_processUrl = null;
		//-----------------------------------------------------------------
		protected internal override void OnProcessUrl(IUIObject uiObject)
		{
			// A ProcessUrlEventArgs wrapping the UI object is created only when at least one
			// handler exists, so no argument object is allocated otherwise.
			if (m_processUrl != null)
				m_processUrl(this, new ProcessUrlEventArgs(uiObject));
		}
		
		//-----------------------------------------------------------------
		/// <summary>
		/// OnDoubleClick raises when the user double-clicks on the control with 
		/// the mouse pointer.
		/// </summary>
		/// <param name="args">Information about current event.</param>
		/// <seealso cref="DoubleClick">DoubleClick Event</seealso>
		protected internal override void OnDoubleClick(MouseEventArgsX args)
		{
			// Receives the chart's own MouseEventArgsX rather than the Windows Forms
			// MouseEventArgs, and forwards it unchanged to DoubleClick subscribers.
			if (m_doubleClick != null)
				m_doubleClick(this, args);
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// OnMouseDown raises when the user pressed the mouse pointer.
		/// </summary>
		/// <param name="args">Information about current event.</param>
		/// <seealso cref="MouseDown">MouseDown Event</seealso>
		protected internal override void OnMouseDown(MouseEventArgsX args)
		{
			// Forwards the MouseEventArgsX unchanged to MouseDown subscribers.
			if (m_mouseDown != null)
				m_mouseDown(this, args);
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// OnMouseUp raises when the user releases the mouse button.
		/// </summary>
		/// <param name="args">Information about current event.</param>
		/// <seealso cref="MouseUp">MouseUp Event</seealso>
		protected internal override void OnMouseUp(MouseEventArgsX args)
		{
			// Forwards the MouseEventArgsX unchanged to MouseUp subscribers.
			if (m_mouseUp != null)
				m_mouseUp(this, args);
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// OnMouseMove raises when the mouse pointer is moved over the control.
		/// </summary>
		/// <param name="args">Information about current event.</param>
		/// <seealso cref="MouseMove">MouseMove Event</seealso>
		protected internal override void OnMouseMove(MouseEventArgsX args)
		{
			// Forwards the MouseEventArgsX unchanged to MouseMove subscribers.
			if (m_mouseMove != null)
				m_mouseMove(this, args);
		}

		//-----------------------------------------------------------------
		protected internal override void OnUserScroll(AxisEventArgs e)
		{
			// Handlers get the AxisEventArgs describing the axis change made by the user.
			if (m_userScroll != null)
				m_userScroll(this, e);
		}

		//-----------------------------------------------------------------
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1804:RemoveUnusedLocals")]
		protected internal override void OnInternalCommand(CommandUIEventArgs e)
		{
			// InternalCommand and UserCommand share CommandUIEventArgs but have separate
			// subscriber lists, so a handler on one does not see commands raised through the
			// other.
			if (m_internalCommand != null)
				m_internalCommand(this, e);
		}

		//-----------------------------------------------------------------
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1804:RemoveUnusedLocals")]
		protected internal override void OnUserCommand(CommandUIEventArgs e)
		{
			// Same forwarding as OnInternalCommand, on the UserCommand subscriber list.
			if (m_userCommand != null)
				m_userCommand(this, e);
		}
		//-----------------------------------------------------------------
		protected internal override void OnChangedByUser(ChangedByUserEventArgs e)
		{
			// Passes the ChangedByUserEventArgs straight to subscribers.
			if (m_changedByUser != null)
				m_changedByUser(this, e);

		}
		//-----------------------------------------------------------------
		protected internal override void OnDataChangedByUser(PointLabelEventArgs e)
		{
			// Uses the same PointLabelEventArgs type as GetPointLabel but its own handler field,
			// so label handlers are not called for user data edits.
			if (m_dataChangedByUser != null)
				m_dataChangedByUser(this, e);
		}

		//-----------------------------------------------------------------
		protected internal override void OnGetTip(GetTipEventArgs e)
		{
			// Tooltip text is supplied through the shared GetTipEventArgs; with no subscriber the
			// arguments come back as the caller built them.
			if (m_getTip != null)
				m_getTip(this, e);

		}

		//-----------------------------------------------------------------
		protected internal override void OnConditionalAttributes(ConditionalAttributesEventArgs e)
		{
			// Subscribers receive the ConditionalAttributesEventArgs instance itself and can act
			// on it before control returns to the caller.
			if (m_conditionalAttributes != null)
				m_conditionalAttributes(this, e);
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// OnAttributesChanged raises when the chart attributes change.
		/// </summary>
		/// <param name="e">Information about current event.</param>
		/// <seealso cref="AttributesChanged">AttributesChanged Event</seealso>
		protected internal override void OnAttributesChanged(System.EventArgs e)
		{
			// Plain System.EventArgs with this chart as sender; the same null guard as the other
			// On* methods applies.
			if (m_attributesChanged != null)
				m_attributesChanged(this, e);
		}
		#endregion
	}
}
