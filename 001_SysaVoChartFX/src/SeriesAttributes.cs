namespace SysaVo.ChartFX
{
	using System;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.ComponentModel;
	using System.ComponentModel.Design;
	using System.Globalization;
	using System.Windows.Forms;
	using System.Windows.Forms.Design;
	using SysaVo.ChartFX.Base;


	///<summary>
	/// <para>Lets you set and retrieve attributes for a <see cref="Series"/>.</para>
	///</summary>
	[TypeConverter("SysaVo.ChartFX.Designer.InstanceDescriptorConverter,ChartFX.Designer, Version=6.2.1342.0")]
	public partial class SeriesAttributes : PointAttributes, IPersistable, IRequiresDisplayInfo, IPositionable
	{
		#region Constructors/Initializers

		/// <summary>
		/// Initializes a new instance of the <see cref="SeriesAttributes"/> class.
		/// </summary>
		public SeriesAttributes()
		{
			// A parameterless instance has no series yet; -1 makes ToString report "New Series"
			// and marks it as not tied to a point.
			SeriesIndex = -1;
			PointIndex = -1;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SeriesAttributes"/> class.
		/// </summary>
		/// <param name="chart"></param>
		/// <param name="index"></param>
		public SeriesAttributes(Chart chart, int index) 
		{
			// Shares the chart's global attributes so every unset property falls back to the
			// chart-wide default.
			GlobalAttributes = chart.ade;
			SeriesIndex = index;
			// A series entry never addresses a single point, so the point index stays -1.
			PointIndex= -1;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SeriesAttributes"/> class.
		/// </summary>
		/// <param name="globalAttributes"></param>
		/// <param name="nCurr"></param>
		internal SeriesAttributes(GlobalAttributes globalAttributes, int nCurr) : base(globalAttributes)
		{
			// The series index is the caller's current position; GlobalSeriesAttributes passes -1
			// to stand for all series.
			SeriesIndex = nCurr;
			PointIndex = -1;
		}

		#endregion Constructors/Initializers

		#region Fields

		private GalleryProp						seriesGalleryProp;
		private IGalleryType					seriesGalleryType;
		private IGalleryTypeEx					seriesGalleryTypeEx;
		private int                             seriesProperty;
		private int                             seriesCount;

		#endregion Fields
	
		#region IRequiresDisplayInfo, IPersistable members

        /// <summary>
        /// Runs when the entry is attached to a chart: legend, gallery and axis values stored while
        /// detached are pushed into the chart's shared state here.
        /// </summary>
        void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo b)
        {
            // Set parameter for attach of SeriesAttributes..
            ApplyDisplayInfo(b);
			if (AttributeTable != null)
			{
				object legend = AttributeTable[AttributeCode.eLegend];
				if (legend != null)
				{
					// A legend set while detached was parked in the attribute table; now that
					// GlobalAttributes exists it moves into the chart's legend list.
					Legend = (string)legend;
					// The legend must leave the table after moving, otherwise the table never
					// reads as empty.
					AttributeTable.Remove(AttributeCode.eLegend);	// remove or collection will not be empty!!!!
				}
				// if the series has a gallery type then we need to sync the GalleryProp
				// with this type.
				object xtype = GetAttribute(AttributeCode.eGallery);
				if (xtype != null)
				{//we must ApplyGallery this series to reflect the change
					// The gallery value doubles as the series property argument, so the cached
					// gallery type, properties and series count match the stored gallery.
					ApplyGallery((Gallery)xtype,(int)xtype,null,null, this);
				}
				// sync Axis ref counting
				object axis = GetAttribute(AttributeCode.eAxis);
				if (axis != null)
				{
					// Each series that names an axis adds one to that axis's labelCount; the YAxis
					// setter removes it again, so both sides must stay balanced.
					Axis tmpAxis = GlobalAttributes.auv.adc.KB((short)axis);
					if (tmpAxis != null)
						tmpAxis.labelCount ++;
				}
			}
		}

		int IPositionable.Position 
		{
			set
			{
				// Reordering the series collection renumbers the entry, which changes its legend
				// slot and default color.
				SeriesIndex = value;
			}
		}
        #endregion IRequiresDisplayInfo, IPersistable members

		/// <summary>
		/// Helper Gallery Props
		/// </summary>
		internal GalleryProp ActiveGalleryProp
		{
			get
			{
				// Per-series gallery props apply only once ApplyGallery has set a gallery type;
				// otherwise the chart-wide props are used.
				return seriesGalleryType != null ? seriesGalleryProp : GlobalAttributes.m_dwTypeProp;
			}
		}

		/// <summary>
		/// <para>
		/// Specifies an interface for setting the gallery
		/// type for each series
		/// </para>
		/// </summary>
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IGalleryType GalleryType
		{
			get	{ return seriesGalleryType != null ? seriesGalleryType : GlobalAttributes.m_pGalleryType; }
		}

		/// <summary>
		/// Helper to keep support for extended gallery painting
		/// </summary>
		internal IGalleryTypeEx ActiveGalleryTypeEx
		{
			get
			{
				return seriesGalleryTypeEx != null ? seriesGalleryTypeEx : GlobalAttributes.m_pGalleryTypeEx;
			}
		}

		internal int GalleryVariant
		{
			get { return seriesProperty; }
		}
		#region Interfaces

		void IPersistable.Serialize(bool b, IPersistBase d) { SerializeAttributes(b, d); }

		internal int GetSeriesCount()
		{
			// Without its own gallery type the series reports the chart-wide required series
			// count.
			return seriesGalleryType != null ? seriesCount : GlobalAttributes.GetReqSeries();
		}

		internal void ApplyGallery(Gallery g, int nSeriesProperty, IGalleryType pGalleryType, IGalleryTypeEx pGalleryTypeEx, SeriesAttributes a)
		{
			// With no gallery type passed in, the type and its extended form are looked up from
			// the gallery value.
			if (pGalleryType == null)
				GlobalAttributes.MX(g, out pGalleryType, out pGalleryTypeEx);

			SetAttribute(AttributeCode.eGallery, g);

			seriesGalleryTypeEx = pGalleryTypeEx;
			seriesGalleryType = pGalleryType;
			seriesProperty = nSeriesProperty;
			// Props and series count are derived from the same gallery type and property, so they
			// must be set after seriesGalleryType.
			seriesGalleryProp = seriesGalleryType.GetProperties(nSeriesProperty);
			seriesCount = seriesGalleryType.GetNumSeries(nSeriesProperty);
		}

		#endregion Interfaces

		#region Properties
		
		/// <summary>
		/// <para>
		/// Specifies the gallery type of the <see cref="Series"/>.
		/// </para>
		/// </summary>
		[NotifyParentProperty(true)]
		public Gallery Gallery
		{
			get
			{
				object v = GetAttribute(AttributeCode.eGallery);
				return v == null ? GlobalAttributes.m_nGallery : (Gallery)v;
			}
			set
			{
				if (GlobalAttributes != null)
				{
					// Attached series go through the chart so shared gallery state is updated, and
					// the custom paint flag makes the next paint show the change.
					GlobalAttributes.MZ(this, SeriesIndex, value, false, true);
					GlobalAttributes.auv.acj |= ChartPaintFlags.uCustom1;
				}
				else
					SetAttribute(AttributeCode.eGallery, value);
			}
		}


		/// <summary>
		/// <para>Returns the legend text of the series, or the
		/// string "Series #N" if the series has no legend.
		/// </para>
		/// </summary>
		public override String ToString()
		{
			// -1 means the entry is not yet part of a chart.
			if (SeriesIndex == -1)
			{
				return "New Series";
			}
			else
			{
				string s = this.Legend;
				if (s == null || s.Length == 0)
				{
					CultureInfo ci = GlobalAttributes == null ? null : GlobalAttributes.auv.acr;
					string format = GlobalAttributes == null ? "Series #{0}" : GlobalAttributes.auv.F9("LegMask.Series");
					// Series numbers are shown from one, so index 0 appears as "Series #1" with
					// the default format.
					return String.Format(ci, format, SeriesIndex + 1);
				}
				return s;
			}
		}

		///<summary>
		/// <para>
		/// Specifies on which side of the chart the data of the series
		/// appears.
		///</para>
		///</summary>
		[NotifyParentProperty(true), DefaultValue(YAxis.YAxis)]
		public YAxis YAxis
		{
			get
			{
				object yaxis = GetAttribute(AttributeCode.eAxis);
				return yaxis == null ? (YAxis)GlobalAttributes.m_axis.AxisPos : (YAxis)(short)yaxis;
			}
			set
			{
				if (GlobalAttributes != null)
				{
					// update ref counting..
					Axis oldAxis;
					object yaxis = GetAttribute(AttributeCode.eAxis);
					if (yaxis != null)
					{
						// Moving off an axis releases this series' count on the previous axis
						// before the new axis is counted.
						oldAxis = GlobalAttributes.auv.adc.KB((short)yaxis);
						if (oldAxis != null)
							oldAxis.labelCount--;
					}
					oldAxis = GlobalAttributes.auv.adc.KB((short)(int)value);
					if (oldAxis != null)
						oldAxis.labelCount ++;
				}
				// Axis 0 is stored as null, so the series falls back to the chart axis and is not
				// serialized.
				SetAttribute(AttributeCode.eAxis, value == 0 ? null : (object)(short)value);
				NotifySetProp(SetPropFlag.aw);
			}
		}


		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual string Legend
		{
			get
			{
				// Once attached, the legend lives in the chart's shared list by series index; while
				// detached it is kept in this entry's attribute table.
				if (GlobalAttributes == null)
					return AttributeTable == null ? null : (string)AttributeTable[AttributeCode.eLegend];
				return GlobalAttributes.auv.SerLeg[SeriesIndex];
			}
			set
			{
				if (GlobalAttributes != null)
					GlobalAttributes.auv.SerLeg[SeriesIndex] = value;
				else
					SetAttribute(AttributeCode.eLegend, value);
				NotifySetProp(SetPropFlag.ax);
			}
		}

		/// <summary>
		/// <para>
		/// Whether or not the values in the series should be drawn
		/// ontop of each other, or be drawn one after another.
		/// </para>
		/// </summary>
		[NotifyParentProperty(true)]
		public bool Stacked
		{
			get
			{
				object stacked = GetAttribute(AttributeCode.eStacked);
				// A series with no own value is stacked only when the chart-wide mode is exactly
				// Stacked.
				return stacked == null ? GlobalAttributes.m_nStacked != SysaVo.ChartFX.Stacked.Stacked ? false : true : (bool)stacked;
			}
			set
			{
				SetAttribute(AttributeCode.eStacked, value);
				NotifySetProp(SetPropFlag.av);
			}
		}

		/// <summary>
		/// <para>
		/// Specifies the step between the markers drawn for the series.
		/// </para>
		/// </summary>
		[NotifyParentProperty(true)]
		public short MarkerStep
		{
			get
			{
				object ms = GetAttribute(AttributeCode.eMarkerStep);
				return ms == null ? GlobalAttributes.m_nMarkerStep : (short)ms;
			}
			set
			{
				SetAttribute(AttributeCode.eMarkerStep, value);
				NotifySetProp(SetPropFlag.ai);
			}
		}

		/// <summary>
		/// <para>
		/// Specifies the smoothing flags for the values in the <see cref="Series"/>.
		/// </para>
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public SmoothFlags SmoothFlags
		{
			get
			{
				object nVal = GetAttribute(AttributeCode.eSmoothFlags);
				return nVal == null ? GlobalAttributes.m_nSmoothFlags : (SmoothFlags)nVal;
			}
			set
			{
				SetAttribute(AttributeCode.eSmoothFlags, value);
				NotifySetProp(SetPropFlag.al);
			}
		}

		/// <summary>
		/// <para>Whether or not the series is visible.</para>
		/// </summary>
		[NotifyParentProperty(true), DefaultValue(true)]
		public bool Visible
		{
			get
			{
				object visible = GetAttribute(AttributeCode.eVisible);
				return visible == null ? !GlobalAttributes.IsType(ChartType.eNoDraw) : (bool)visible;
			}
			set
			{
				// Only false is stored; true clears the entry so the series follows the chart's
				// no-draw flag again.
				SetAttribute(AttributeCode.eVisible, value ? null : (object)value);
				NotifySetProp(SetPropFlag.ar);
			}
		}

		/// <summary>
		/// <para>
		/// Specifies the foreground color of the Series. This value
		/// is used for various things, such as: the column color
		/// of a bar chart series, the line color
		/// of a linear chart series, the slice color of a pie 
		/// chart series, or the area color of an area chart series.
		/// </para>
		/// </summary>
		[NotifyParentProperty(true)]
		public override Color Color
		{
			get
			{
				object color = GetAttribute(AttributeCode.eColor);
				return color == null ? GlobalAttributes.auv.acx.GetSeriesColor(SeriesIndex) : (Color)color;
			}
			set
			{
				// Color.Empty clears the override and brings back the chart's palette color for
				// this index.
				SetAttribute(AttributeCode.eColor, !value.IsEmpty ? (object)value : null);
				NotifySetProp(SetPropFlag.al);
			}
		}
		#endregion Properties
		#region Methods

		/// <summary>
		/// <para>
		/// Draws a sample marker with the attributes of one item
		/// of the series.
		/// </para>
		/// </summary>
		/// <remarks>
		/// <para>
		/// This method can be used to draw your own legend, or anywhere.
		/// It is possible to programmatically modify the appearence of
		/// the marker by passing a set of custom attributes as a parameter.
		/// This lets you change the backcolor or other attributes.
		/// </para>
		/// <note type="example">
		/// Draws a sample series marker onto the chart at a specific location.
		/// <code>
		/// Point pt = new Point(25, 50);
		/// int radius = 16;
		/// chart1.Series[0].DrawMarker(g, pt, 0, radius, true);
		/// </code>
		/// </note>
		/// </remarks>
		/// <param name="g">The <see cref="Graphics"/> object used to draw into the chart.</param>
		/// <param name="pt">The <see cref="Point"/> at which to center the marker.</param>
		/// <param name="item">The index of the value to be used for this marker.</param>
		/// <param name="radius">The radius in pixels of the marker to draw.</param>
		/// <param name="drawLine">Wether to draw a line indicator with the marker.</param>
		public void DrawMarker(Graphics g, Point pt, int item, int radius, bool drawLine)
		{
			// Builds a standalone painter over the caller's Graphics so a marker can be drawn
			// outside the chart's own paint cycle.
			MarkerPaint cs = new MarkerPaint(GlobalAttributes.auv, false, true);
			cs.m_gx = new GraphicsEx(g);
			cs.BeginPaint(false);
			cs.m_nCurSer = SeriesIndex;
			cs.SelectSeries(SeriesIndex);
			// An item of -1 draws the series-level look without selecting any point's own
			// attributes.
			if (item != -1)
			{
				cs.m_nCurVal = item;
				// make sure to call this AFTER SelectSeries
				cs.SelectPoint(SeriesIndex, item, true);
			}

			// The radius replaces the marker size for this drawing only, and is truncated to
			// short.
			cs.m_attributesThis.m_nMarkerSize = (short)radius;

			cs.SelectObjects(true);
			cs.DrawMarkerAsLegend(pt.X, pt.Y, radius, 0, drawLine);
			// EndPaint pairs with BeginPaint and should run after drawing.
			cs.EndPaint();
		}
		/// <summary>
		/// <para>
		/// Returns whether or not to serialize the SmoothFlags of this member.
		/// This supports the serialization of this object in the designer.
		/// </para>
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeSmoothFlags()
		{
			// Serialized only when the series overrides the chart-wide value.
			return GetAttribute(AttributeCode.eSmoothFlags) != null;
		}
		/// <summary>
		/// <para>
		/// Returns whether or not to serialize the Gallery of this member.
		/// This supports the serialization of this object in the designer.
		/// </para>
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeGallery()
		{
			return GetAttribute(AttributeCode.eGallery) != null;
		}

		/// <summary>
		/// <para>
		/// Returns whether or not to serialize the MarkerStep of this member.
		/// This supports the serialization of this object in the designer.
		/// </para>
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeMarkerStep()
		{
			return GetAttribute(AttributeCode.eMarkerStep) != null;
		}

		/// <summary>
		/// <para>
		/// Returns whether or not to serialize the Stacked of this member.
		/// This supports the serialization of this object in the designer.
		/// </para>
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeStacked()
		{
			return GetAttribute(AttributeCode.eStacked) != null;
		}

		#endregion Methods
	}	// SeriesAttributes
}	// namespace SysaVo.ChartFX
