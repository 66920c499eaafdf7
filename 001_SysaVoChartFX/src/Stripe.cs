/*
 * A stripe is a colored band between two values of one axis, painted across the plot.
 * SetDisplayInfo attaches it to a chart: it binds the link and resolves AxisRef from AxisIndex, so
 * a stripe must be attached, or given AssignedAxis, before it is drawn. The property setters store
 * their value and ask the display info for a repaint when attached. DrawStripe clamps the range to
 * the axis limits, converts it to pixels and paints a wall across the plot. StripeCollection
 * paints the stripes in list order, and hit tests them by drawing each one again and asking the
 * painter after each.
 */
namespace SysaVo.ChartFX 
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Globalization;
	using System.Windows.Forms;
	using System.Drawing.Design;
	using SysaVo.ChartFX.Base;

	/// <summary>
	/// A new stripe is visible with From and To both 0, so it draws nothing until a range is set:
	/// DrawStripe skips a range whose two ends are equal.
	/// </summary>
	[TypeConverter("SysaVo.ChartFX.Designer.InstanceDescriptorConverter,ChartFX.Designer, Version=6.2.1342.0")]
	[ DefaultProperty("From") ]
	public sealed class Stripe : MarshalByRefObject, IPersistable, IRequiresDisplayInfo, IUIObject, IPositionable, IDisposable
	{
		/// <summary>
		/// The color as set. The Color getter may substitute the display info's stripe element
		/// color, and ShouldSerializeColor looks only at this field.
		/// </summary>
		internal System.Drawing.Color	BaseColor;
		/// <summary>
		/// From and To are not kept in order here. DrawStripe clamps each end on its own before
		/// converting them to pixels.
		/// </summary>
		internal double					FromValue;
		internal double					ToValue;
		/// <summary>
		/// Set by SetDisplayInfo, the Axis setter or AssignedAxis. DrawStripe dereferences it
		/// without a check.
		/// </summary>
		internal AxisBase				AxisRef;
		/// <summary>
		/// Index into the owner chart's axis list. It is persisted under "Axis" and cast to and
		/// from AxisItem by the Axis property.
		/// </summary>
		internal int					AxisIndex;
		private	 Link					m_link;
		private	 bool					m_bVisible;
		/// <summary>
		/// Handed in through IPositionable and used only to name the stripe in the TYPENAME string.
		/// </summary>
		private	 int					m_nPos;
		/// <summary>
		/// Series and point passed to DimIfNotHighlighted when a highlight mode is active.
		/// </summary>
		private	 int					m_nSeries;
		private	 int					m_nPoint;
		/// <summary>
		/// Null until SetDisplayInfo runs. NotifyChanged and the Color getter check it first.
		/// </summary>
		internal ChartDisplayInfo		DisplayInfo;

		// stripe initialization
		public Stripe()
		{
			FromValue=ToValue=0.0;
			m_bVisible=true;
			// Series starts at the same value Serialize gives as the default for the "Series" key.
			m_nSeries=m_nPoint=-3;
		}

		/// <summary>
		/// If a link already exists, it is bound to the new display info before the axis is looked
		/// up.
		/// </summary>
		void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo di)
		{
			DisplayInfo=(ChartDisplayInfo)di;
			if(m_link!=null)
				m_link.Initialize(this, DisplayInfo);
			// Serialize and the Axis setter may change only AxisIndex, so the axis reference is
			// looked up again on every attach.
			AxisRef=DisplayInfo.OwnerChart.m_rgAxis[AxisIndex];
		}

		/// <summary>
		/// Holds no resources of its own: the brush made in DrawStripe is disposed there.
		/// </summary>
		void IDisposable.Dispose()
		{
		}

 		/// <summary>
 		/// One method both reads and writes (bRead tells which), so the keys must stay in this
 		/// order. The postback flag read between the range and the axis goes to ReadLink, which
 		/// restores or writes the link. "Series" is only exchanged when the file version is 24 or
 		/// above; older files keep the value set by the constructor.
 		/// </summary>
 		void IPersistable.Serialize(bool bRead, IPersistBase pb)
		{
			pb.Serialize("Color",	ref BaseColor, Color.Empty);
			pb.Serialize("To",		ref ToValue, 0.0);
			pb.Serialize("From",	ref FromValue, 0.0);
			bool bNew=DrawingUtils.ReadPostbackFlag(bRead,pb);
			pb.Serialize("Axis",	ref AxisIndex, 0);
			m_link=(Link)DrawingUtils.ReadLink(bRead, pb, m_link, bNew, 9);
			if(pb.FileVersion>=24)
			{
				pb.Serialize("Series",	ref m_nSeries, -3);
			}
		}

		int IPositionable.Position
		{
			set	{ m_nPos=value; }
		}

		/// <summary>
		/// Only TYPENAME yields text, formatted with the owner chart's culture: position 2 gives
		/// "Stripe2". Any other request, NULL included, returns null.
		/// </summary>
		string IUIObject.GetString(UIString whichString)
		{
			switch(whichString)
			{
				case UIString.NULL:
					break;
				case UIString.TYPENAME:
					return string.Format(DisplayInfo.OwnerChart.m_ci, "Stripe{0}", m_nPos);
			}
			return null;
		}

		object IUIObject.GetValue(UIValue whichValue)
		{
			switch(whichValue)
			{
				case UIValue.LINK:
					return m_link;
				// Returns the effective color from the Color property, not BaseColor.
				case UIValue.COLOR:
					return Color;				
			}
			return null;
		}

		void IUIObject.OnCommandEvent(object sender, CommandsEventArgs e)
		{
			CommandID	cmdID=(CommandID)(e.nID);
			switch(cmdID)
			{
				case CommandID.fxPalette:
					// nID2 indexes the chart's palette, and the alpha of the current color is
					// kept. Other commands set bContinue so that handling goes on elsewhere.
					Color=Color.FromArgb(Color.A, DisplayInfo.OwnerChart.acd.Colors[System.Convert.ToInt32(e.nID2)]);
					break;
				default:
					e.bContinue=true;
					break;
			}
		}

		int IUIObject.GetCommandMenu(object sender, int e, int nPoint)
		{
			return (int)CommandMenu.Stripe;
		}

		HitType IUIObject.HitType
		{
			get { return HitType.STRIPE; }			
		}
		
		bool IUIObject.MouseTrack(int x, int y)
		{
			return false;
		}
		
		/// <summary>
		/// Serves both painting and hit testing. With paint true the output is tagged with this
		/// stripe as CurrentObject. With paint false it is drawn with no current object, and the
		/// earlier object is saved.
		/// </summary>
		internal void DrawStripe(MarkerPaint gi, bool paint)
		{
			if(!m_bVisible)
				return;
			IGraphicsEx		g=gi.m_gx;
			object	oldObject;
			if(paint)
			{
				oldObject=null;
				g.CurrentObject=this;
			}
			else
			{
				oldObject=g.CurrentObject;
				g.CurrentObject=null;
			}

			// OLAP charts paint every stripe light gray whatever its color. Highlighting may then
			// dim that color for this stripe's series and point.
			Color color=gi.IsTypeEx(ChartTypeEx.OLAP)? Color.LightGray : this.Color;
			if(gi.m_modeHighlight!=HighlightModes.NONE)
				color=gi.DimIfNotHighlighted(color, m_nSeries, m_nPoint, false);

			double	dblFrom=FromValue;
			double	dblTo=ToValue;
			double dMin;
			double dMax;
			// Both ends are clamped to the axis limits. With limits 0..100, a stripe of -10..40
			// draws 0..40. A stripe of 120..150 clamps to 100..100 and is skipped.
			AxisRef.GetMinMax(out dMin, out dMax, true);
			dblFrom=Math.Max(dMin, dblFrom);
			dblFrom=Math.Min(dMax, dblFrom);

			dblTo=Math.Max(dMin, dblTo);
			dblTo=Math.Min(dMax, dblTo);
			if(dblFrom!=dblTo) 
			{
				Brush			brush=new SolidBrush(color);
				gi.m_px3D.SelectColor(g, brush, color, BorderEffect.NONE);

				// To gives the first pixel and From the second, less one. On the tests' vertical Y
				// axis, higher values map to smaller pixels (100 to 20, 50 to 170), so To is the
				// smaller pixel there.
				int				nFrom=AxisRef.ValueToPixel(dblTo);
				int				nTo=AxisRef.ValueToPixel(dblFrom)-1;
				// A horizontal axis gets a vertical wall over its pixel span; a vertical axis gets
				// a horizontal one.
				if(AxisRef.IsHorizontal())
					gi.PaintVerticalWall(brush, nFrom, nTo);
				else
					gi.PaintHorizontalWall(brush, nFrom, nTo);
				brush.Dispose();
			}

			// After a paint pass the current object becomes null; after a non-paint pass the saved
			// object is put back.
			g.CurrentObject=oldObject;
		}

		/// <summary>
		/// The new range overwrites From and To for good. Unlike the From and To setters, it asks
		/// for no repaint.
		/// </summary>
		internal void DrawRange(MarkerPaint di, double nFrom, double nTo, bool paint)
		{
			FromValue=nFrom;
			ToValue=nTo;
			DrawStripe(di, paint);
		}

		internal AxisBase AssignedAxis
		{
			get
			{
				return AxisRef;
			}

			set
			{
				AxisRef=value;
			}
		}

		/// <summary>
		/// A detached stripe only keeps the change; an attached one asks its display info for a
		/// repaint.
		/// </summary>
		internal void NotifyChanged()
		{
			if(DisplayInfo!=null)
				DisplayInfo.NotifySetProp(SetPropFlag.REPAINT);
		}

		[DefaultValue(0.0)]
		public double From
		{
			get	{ return FromValue; }
			set	
			{
				FromValue=value;
				NotifyChanged();
			}
		}

		[DefaultValue(0.0)]
		public double To
		{
			get	{ return ToValue; }
			set
			{
				ToValue=value;
				NotifyChanged();
			}
		}

		public System.Drawing.Color Color
		{
			get	
			{ 
				if(DisplayInfo!=null)
					return DisplayInfo.GetElementColor(ElementColor.STRIPE, BaseColor);
				return BaseColor;
			}
			set	
			{
				BaseColor=value;
				NotifyChanged();
			}
		}

		/// <summary>
		/// Axis the stripe is drawn against.
		/// </summary>
		[DefaultValue(AxisItem.PRIMARY_Y)]
		public AxisItem Axis
		{
			get
			{
				return (AxisItem)AxisIndex;
			}
			set
			{
				// The index is always stored. Detached, the next SetDisplayInfo resolves it.
				// Attached, AxisRef changes and a repaint is asked only when Category returns an
				// axis; otherwise both stay as they were.
				AxisIndex=(int)value;
				
				if(DisplayInfo==null)
					return;
				AxisBase a=DisplayInfo.OwnerChart.m_rgAxis.Category((int)value);
				if(a!=null)
				{		
					AxisRef=a;
					NotifyChanged();
				}
			}
		}

		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		[Obsolete("Use Link.Url")]
		public string URL
		{
			get	{ return Link.Url; }
			set	{ Link.Url=value; }
		}

		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public Link Link
		{
			get 
			{
				// Made on first read with the current DisplayInfo, which may still be null.
				// SetDisplayInfo initializes the link again once the stripe is attached.
				if(m_link==null) 
					m_link=new Link(this, DisplayInfo, false);
				return m_link;
			}
		}

		[ Browsable(false)]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public bool Visible
		{
			get {return m_bVisible;}

			set
			{
				m_bVisible=value;
				NotifyChanged();
			}
		}
		/// <summary>
		/// Setting Series or Point asks for no repaint. They only feed the highlight dimming in
		/// DrawStripe.
		/// </summary>
		[ Browsable(false)]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public int Series
		{
			get {return m_nSeries;}
			set
			{
				m_nSeries=value;
			}
		}
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public int Point
		{
			get	{ return m_nPoint; }
			set	{ m_nPoint=value; }
		}

		public override string ToString()
		{
			// Shows the raw range in the current culture, not the chart's.
			return string.Format(CultureInfo.CurrentCulture, "From {0} To {1}", FromValue, ToValue);
		}

		[ EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeColor() 
		{ 
			// The designer writes Color only when BaseColor is set, so a color that comes only
			// from the display info is not written.
			return !BaseColor.IsEmpty;
		}
	}
	public sealed class StripeCollection : DisplayBaseCollection
	{
		protected override object NewItem()
		{
			return new Stripe();
		}

		
		internal void DrawStripes(MarkerPaint di)
		{
			// Later stripes paint over earlier ones where they overlap.
			foreach(Stripe stripe in List)
				stripe.DrawStripe(di, true);
		}
		
		/// <summary>
		/// Each stripe is drawn with paint true and the painter is asked at once whether its
		/// detection was struck. The first stripe in list order that matches is returned.
		/// </summary>
		internal IUIObject HitTestStripes(MarkerPaint di)
		{
			foreach(Stripe stripe in List) 
			{
				stripe.DrawStripe(di, true);
				if(di.DetectCheck())
					return stripe;
			} 
			return null;
		}
		
		public Stripe this[int n]
		{
			get 
			{
				EnsureCount(n);
				return (Stripe)List[n];
			}
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public	void AddRange(Stripe[] items)
		{
			AddItems(items);
		}
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void Add(Stripe stripe)
		{
			// Single adds go through AddRange, so both paths share AddItems.
			AddRange(new Stripe[] {stripe});
		}

		public void CopyTo(Stripe[] items, int index)
		{
			List.CopyTo(items, index);
		}

		public int IndexOf(Stripe stripe)
		{
			return base.IndexOf(stripe);
		}

		
		public void Insert(int index, Stripe stripe)
		{
			// Insert does not use AddItems, so it does the item setup and the display update
			// itself.
			List.Insert(index, stripe);
			InitializeItem(stripe, index);
			
			UpdateDisplay();
		}
	}
}
