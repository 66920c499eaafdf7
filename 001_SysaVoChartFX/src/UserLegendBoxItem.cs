/*
 * Implements a user-defined legend. UserLegendBox owns a collection of UserLegendBoxItem entries
 * and two label lists, ItemLabels and SecondaryLabels, that all items index into by their
 * ItemIndex. Each item keeps its own PointAttributes for color, border, pattern and picture. The
 * collection creates missing items on index access and shifts the label lists on Insert and
 * RemoveAt to keep items and labels aligned. When drawing, ApplyHighlight stores the item for an
 * index, and PaintMarker then draws that stored item. In AutoContourLabels mode the items are
 * rebuilt from the Z axis and the Surface gallery's segment colors. Link holds an item's hyperlink
 * settings and can build a postback URL.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Design;
using SysaVo.ChartFX.GalleryObj;

namespace SysaVo.ChartFX
{
	#region UserLegendBoxItem

	/// <summary>
	/// Represents a single entry in a user legend box.
	/// </summary>
	/// <remarks>
	/// <para>
	/// UserLegendBoxItem objects are members of a
	/// <see cref="UserLegendBoxItemCollection">UserLegendBoxItemCollection</see> and
	/// are properties of a <see cref="UserLegendBox">UserLegendBox</see>.
	/// </para>
	/// </remarks>
	public sealed class UserLegendBoxItem : MarshalByRefObject, IPersistable, IDisposable
	{
		/// <summary>
		/// The drawing attributes that most public properties read and write through.
		/// </summary>
		internal PointAttributes	Style;
		private bool m_bShowLine;
		private LabelList				m_labels;
		private LabelList				m_keyLabels;
		/// <summary>
		/// The slot this item reads in m_labels and m_keyLabels; it must match the item's place in
		/// the collection for Label and KeyLabel to hit the right text.
		/// </summary>
		private int						m_nIndex;

		/// <summary>
		/// Initializes a new instance of the UserLegendBoxItem class.
		/// </summary>
		public UserLegendBoxItem()
		{
			Style = new PointAttributes();
			m_bShowLine = false;
		}

		internal UserLegendBoxItem( int nPos, LabelList label, LabelList labelKey, GlobalAttributes globalAttributes ) : this()
		{
			SetItem( nPos, label, labelKey, globalAttributes );
		}

		void IDisposable.Dispose( )
		{
		}


		/// <summary>
		/// Stores the label lists passed in by the box, rebinds the slot index and gives the style
		/// the chart's global attributes.
		/// </summary>
		internal void SetItem( int index, LabelList label, LabelList labelKey, GlobalAttributes globalAttributes )
		{
			m_nIndex = index;
			m_labels = label;
			m_keyLabels = labelKey;
			Style.GlobalAttributes = globalAttributes;
		}
		#region IPersistable

		void IPersistable.Serialize(bool saving, IPersistBase ps)
		{
			// Files before version 20 store the style as separate fields. Before version 5 the
			// border is a plain color; from version 5 it is a Line plus an effect. From version 12
			// the alternate color and pattern follow. Version 20 and later hand everything to
			// Style.SerializeAttributes.
			if ( ps.FileVersion < 20 )
			{
				Color color = Color.Empty, alt = Color.Empty;
				Line line = null;
				BorderEffect effect = 0;
				MarkerShape marker = 0;
				Image img = null;
				// Plaid is only the local's starting value; the serialized default for Pattern is
				// -1.
				HatchStyle pattern = HatchStyle.Plaid;

				ps.Serialize("Color", ref color, Color.Empty );
				Style.Color = color;

				if ( ps.FileVersion < 5 )
				{
					Color borderColor = Color.Empty;
					ps.Serialize("BorderColor", ref borderColor, Color.Empty );
					Style.BorderColor = borderColor;
				}
				else
				{
					line = (Line)ps.Serialize( "Border", line, "Line", ObjFlags.None );
					effect  = (BorderEffect)ps.Serialize( "BorderEffect", effect, BorderEffect.Dark);
					Style.BorderColor = line.lineInfo.Color;
					Style.BorderEffect = effect;
				}

				marker = (MarkerShape)ps.Serialize( "MarkerShape", marker, MarkerShape.Rect ); 
				Style.MarkerShape = marker;

				ps.Serialize( "Picture", ref img, ObjFlags.None );
				Style.Picture = img;

				if ( ps.FileVersion >= 12 )
				{
					ps.Serialize("AlternateColor", ref alt, Color.Empty );
					Style.AlternateColor = alt;
					pattern = (HatchStyle)ps.Serialize( "Pattern",pattern, (HatchStyle)(-1) );
					Style.Pattern = pattern;
				}
			}
			else
				Style.SerializeAttributes( saving, ps );
		}

		#endregion IPersistable

		#region Public properties

		/// <summary>
		/// Sets or gets the Color.
		/// </summary>
		/// <seealso cref="PointAttributes.Color">PointAttributes.Color</seealso>
		public Color Color
		{
			get
			{
				return Style.Color;
			}
			set
			{
				Style.Color = value;
			}
		}

		/// <summary>
		/// Sets or gets the marker shape.
		/// </summary>
		/// <seealso cref="PointAttributes.MarkerShape">PointAttributes.MarkerShape</seealso>
		public MarkerShape MarkerShape
		{
			get
			{
				return Style.MarkerShape;
			}
			set
			{
				Style.MarkerShape = value;
			}
		}

		/// <summary>
		/// Sets or gets the border color.
		/// </summary>
		public Color BorderColor
		{
			get
			{
				return Style.BorderColor;
			}
			set
			{
				Style.BorderColor = value;
			}
		}

		/// <summary>
		/// Sets or gets the width of the border.
		/// </summary>
		public short BorderWidth
		{
			get
			{
				return Style.LineWidth;
			}
			set
			{
				Style.LineWidth = value;
			}
		}

		/// <summary>
		/// Sets or gets the border effect.
		/// </summary>
		public BorderEffect BorderEffect
		{
			get
			{
				return Style.BorderEffect;
			}
			set
			{
				Style.BorderEffect = value;
			}
		}


		/// <summary>
		/// Sets or gets the label.
		/// </summary>
		public string Label
		{
			get
			{
				return m_labels[m_nIndex];
			}
			set
			{
				m_labels[m_nIndex] = value;
			}
		}

		/// <summary>
		/// Sets or gets key label.
		/// </summary>
		public string KeyLabel
		{
			get
			{
				return m_keyLabels[m_nIndex];
			}
			set
			{
				m_keyLabels[m_nIndex] = value;
			}
		}

		/// <summary>
		/// Sets or gets the picture.
		/// </summary>
		/// <remarks>
		/// <para>
		/// Setting the Picture property automatically sets the marker shape to Picture.
		/// </para>
		/// </remarks>
		public Image Picture
		{
			get
			{
				return Style.Picture;
			}
			set
			{
				Style.Picture = value;
				Style.MarkerShape = MarkerShape.Picture;
			}
		}

		/// <summary>
		/// Sets or gets the alternate color.
		/// </summary>
		public Color AlternateColor
		{
			get
			{
				return Style.AlternateColor;
			}
			set
			{
				Style.AlternateColor = value;
			}
		}

		/// <summary>
		/// Sets or gets the pattern.
		/// </summary>
		public HatchStyle Pattern
		{
			get
			{
				return Style.Pattern;
			}
			set
			{
				Style.Pattern = value;
				// Pattern -1 means no hatch, so the scheme becomes Solid; any other value selects
				// Hatch, which PaintMarker uses to choose a HatchBrush.
				if ( value == (HatchStyle)(-1) )
						Style.Scheme = Scheme.Solid;
				else
					Style.Scheme = Scheme.Hatch;
			}
		}
	
		/// <summary>
		/// Gets the hyperlink associated to the item.
		/// </summary>
		public Link Link
		{
			get
			{
				return Style.Link; 
			}
		}
		
		/// <summary>
		/// Sets or gets the attributes.
		/// </summary>
		public PointAttributes Attributes
		{
			get
			{
				return Style;
			}
			set
			{
				// A replacement style only receives the chart's global attributes when SetItem
				// runs again.
				Style = value;
			}
		}
		
		/// <summary>
		/// Sets or gets a value that specifies whether lines are to be rendered along with the markers. This feature
		/// is used along with custom markers.
		/// </summary>
		public bool ShowLine
		{
			get
			{
				return m_bShowLine;
			}
			set
			{
				m_bShowLine = value;
			}
		}
	    #endregion Public properties
		
		/// <summary>
		/// The collection maintains this on Insert and Remove, and the box's SetDisplayInfo resets
		/// it.
		/// </summary>
		internal int ItemIndex
		{
			get
			{
				return m_nIndex;
			}
			set
			{
				m_nIndex = value;
			}
		}

	
	}
	#endregion UserLegendBoxItem

	#region UserLegendBoxItemCollection

	sealed public class UserLegendBoxItemCollection : CollectionBase
	{
		/// <summary>
		/// Must be set before the indexer grows the list or Insert, Remove and RemoveAt run, since
		/// they all go through it.
		/// </summary>
		internal	UserLegendBox	Owner;

		public	UserLegendBoxItem	this[int nIndex]
		{
			get 
			{
				// Reading past the end grows the list: index 5 on a 2-item collection creates
				// items 2 through 5 through Owner.CreateItem.
				if ( Count <= nIndex )
					SetCount( nIndex );
				return (UserLegendBoxItem)this.List[nIndex];
			}
		}

		internal void	DisposeItems()
		{
			foreach ( UserLegendBoxItem item in List )
			{
				IDisposable d = item;
				if ( d != null )
					d.Dispose();
			}
		}
		private void	SetCount( int newVal )
		{
			// Creates positions from Count up to and including newVal.
			for ( int x = Count; x < newVal + 1; ++ x )
			{
				UserLegendBoxItem item = Owner.CreateItem( x );
				List.Add( item );
			}
		}
		#region Members

		public void CopyTo( UserLegendBoxItem[] items, int index )
		{
			this.List.CopyTo( items, index );
		}


		/// <summary>
		/// Adds a user legend box item.
		/// </summary>
		public void Add( UserLegendBoxItem item )
		{
			this.List.Add( item );
		}
		
		/// <summary>
		/// Inserts an item to the user legend box item collection.
		/// </summary>
		public void Insert( int index, UserLegendBoxItem item )
		{
			// open a label slot at index so the shared label lists stay aligned with the items
			if ( index < Owner.ItemLabels.Count )
				Owner.ItemLabels.Insert( index, String.Empty );
			if ( index < Owner.SecondaryLabels.Count )
				Owner.SecondaryLabels.Insert( index, String.Empty );
			this.List.Insert( index, item );
			// Later items move up one place, matching the label slots that shifted above.
			item.ItemIndex = index;
			// renumber our elements after item
			for ( int x = index + 1; x < Count; ++ x )
				++((UserLegendBoxItem)List[x]).ItemIndex;
		}

		/// <summary>
		/// Gets the item's index steping in the user legend item collection.
		/// </summary>
		public int IndexOf( UserLegendBoxItem item )
		{
			return this.List.IndexOf( item );
		}
		
		/// <summary>
		/// Verifies whether the given item is inside the user legend collection.
		/// </summary>
		public bool Contains( UserLegendBoxItem item )
		{
			return( List.Contains( item ) );
		}
		
		/// <summary>
		/// Removes a user legend box item from the user legend item collection.
		/// </summary>
		public void Remove( UserLegendBoxItem item )
		{
			// Removal uses the item's stored ItemIndex rather than a search. The loop reads
			// Owner.Item, whose getter also clears AutoMode and calls ResetLayout on each access.
			RemoveAt( item.ItemIndex );
			// renumber our elements after item
			for ( int x = item.ItemIndex; x < Owner.Item.Count; ++ x )
				--Owner.Item[x].ItemIndex;
			
		}

		public void RemoveAt( int index )
		{
			// Label slots are removed only where the lists reach that index.
			if ( index < Owner.ItemLabels.Count )
				Owner.ItemLabels.RemoveAt( index );
			if ( index < Owner.SecondaryLabels.Count )
				Owner.SecondaryLabels.RemoveAt( index );
			
			base.RemoveAt( index );
		}
		#endregion Members
	}
	#endregion UserLegendBoxItemCollection

	#region UserLegendBox
	/// <summary>
	/// Represents a user legend box.
	/// </summary>
	/// <remarks>
	/// <para>User legend boxes display a user defined list of legend items.
	/// </para>
	/// </remarks>
	[ ToolboxItem( false ) ]
	sealed public class UserLegendBox : LegendBoxBase, IPersistable,
		IRequiresDisplayInfo
	{
		private bool				m_bShowMarkers;
		private UserLegendBoxItemCollection	m_items;
        private bool                m_bContinuous;
		/// <summary>
		/// The contour step used for the last automatic build. ResetLayout rebuilds when the Z axis
		/// step magnitude differs from it, and SizeToFit zeroes it.
		/// </summary>
		internal double	AutoStep;
		private bool	m_bAutoContourLabels;
		/// <summary>
		/// When true, items and labels are not persisted and loading clears them; reading Item
		/// turns it off.
		/// </summary>
		internal bool	AutoMode;
		/// <summary>
		/// Set by ApplyHighlight and drawn by the PaintMarker call that follows.
		/// </summary>
		private UserLegendBoxItem m_currentItem;
		/// <summary>
		/// Set by MarkForRebuild to force a contour label rebuild even when the step is unchanged;
		/// cleared when the rebuild starts.
		/// </summary>
		private bool	m_bForceUpdate;

		internal UserLegendBox() : base()
		{
			m_bShowMarkers = true;
		}

		/// <summary>
		/// After loading or attaching, this rebinds each item to its position and to the current
		/// label lists. Deserialized items carry neither.
		/// </summary>
		void IRequiresDisplayInfo.SetDisplayInfo( IDisplayInfo cm )
		{
			DisplayInfo = (ChartDisplayInfo)cm;
			if ( ItemLabels != null )
				((IRequiresDisplayInfo)ItemLabels).SetDisplayInfo( DisplayInfo );
			if ( SecondaryLabels != null )
				((IRequiresDisplayInfo)SecondaryLabels).SetDisplayInfo( DisplayInfo );
			HighlightSettings.CurrentHighlight = DisplayInfo.OwnerChart.Highlight;
			if ( m_items != null )
			{
				m_items.Owner = this;
				int	i = 0;
				foreach ( UserLegendBoxItem item in m_items )
					item.SetItem( i++, ItemLabels, SecondaryLabels, DisplayInfo.OwnerChart.GlobalAttributes );
			}
		}

		#region IPersistable

		/// <summary>
		/// Serializes the UserLegendBox.
		/// </summary>
		void IPersistable.Serialize(bool saving, IPersistBase ps)
		{
			base.SerializeSettings( saving, ps );
			if ( !saving )
				ResetLayout();

			ps.Serialize("ShowMarkers", ref m_bShowMarkers, true );
			ps.Serialize("AutoContourLabels", ref m_bAutoContourLabels, false );

			// Continuous exists from version 16 and Auto from version 20; older files always load
			// as non-automatic.
			if ( ps.FileVersion >= 16 )
				ps.Serialize("Continuous", ref m_bContinuous, false );
			if ( ps.FileVersion >= 20 )
				ps.Serialize("Auto", ref AutoMode, false );
			else if ( !saving )
				AutoMode = false;

			if ( !AutoMode )
			{
				m_items = (UserLegendBoxItemCollection)ps.Serialize( 
					"Items", m_items, "UserLegendBoxItemCollection", ObjFlags.TypeOnly );
				// Label lists are persisted only alongside a non-null item collection.
				if ( m_items != null )
				{
					ItemLabels = (LabelList)ps.Serialize(
						"Labels", ItemLabels, "LabelList", ObjFlags.TypeOnly );
					SecondaryLabels = (LabelList)ps.Serialize( 
						"LabelsKey", SecondaryLabels, "LabelList", ObjFlags.TypeOnly );
				}
			}
			else if ( !saving )
			{
				m_items = null;
				ItemLabels = null;
				SecondaryLabels = null;
			}
			// Rebinds items to the freshly loaded lists when display info is already present.
			if ( !saving && DisplayInfo != null )
				((IRequiresDisplayInfo)this).SetDisplayInfo( DisplayInfo );

		}
		internal UserLegendBoxItem CreateItem(int nPos)
		{
			// Called by the collection indexer when it grows; the new item shares the box's
			// current label lists.
			return new UserLegendBoxItem( nPos, ItemLabels, SecondaryLabels, DisplayInfo.OwnerChart.GlobalAttributes );
		}
		#endregion IPersistable

		#region Overridables

		internal override void Dispose( bool disposing )
		{
			if ( m_items != null )
				m_items.DisposeItems();
			base.Dispose( disposing );
		}

		internal override bool Scrolls
		{
			get
			{
				return false;
			}
		}

		internal override int ScrollPos
		{
			get
			{
				return 0;
			}
		}

		internal override string LabelMask
		{
			get
			{
				return String.Empty;
			}
		}

		internal override bool DrawMarkers
		{
			get
			{
				return m_bShowMarkers;
			}
		}
		
		internal override PaintMarkBase CreatePaintMark(SysaVo.ChartFX.Base.IGraphicsEx gx, bool bLegend)
		{
			// Unlike the standard legend, no BeginPaint is called here, so ReleasePaintMark has
			// nothing to undo.
			MarkerPaint	pm = new MarkerPaint( (ChartCore)DisplayInfo.OwnerChart, bLegend, false );
			pm.m_gx = gx;
			return pm;
		}

		internal override void ReleasePaintMark(PaintMarkBase pm)
		{
		}
		
		internal override bool IsReversed( PaintMarkBase pm )
		{
			// The order depends only on the ShowIndividual flag.
			return ( ( LegendFlags & LegendBoxFlag.ShowIndividual ) != 0 );
		}

		internal override bool ShouldSkipLabel( PaintMarkBase pm, int nIndex, string sValue )
		{
			// don't show the empy labels
			return ( ( (int)LegendFlags & (int)LegendBoxFlag.UsePoints ) != 0 && sValue.Length == 0 );
		}

		internal override bool ApplyHighlight(MarkerPaint pm, int nIndex, HighlightModes modes)
		{
			pm.m_nCurSer = nIndex;
			// The item indexer creates the item if nIndex is past the end.
			m_currentItem = m_items[nIndex];
			pm.m_gx.CurrentObject = m_currentItem.Style;

			// Without the Legend mode nothing is highlighted. Otherwise the entry is highlighted
			// when its style equals, by ==, the attributes of the current highlight.
			if ( ( modes & HighlightModes.Legend ) == 0 )
				return false;
			else
				return m_currentItem.Style == HighlightSettings.CurrentHighlight.Attributes;
											  
		}

		internal override void PaintMarker(PaintMarkBase pm, int nValueIndex, int nSeries, int nSeriesIndex, HighlightModes modes, bool bShowing)
		{
			MarkerShape		ms;
			UserLegendBoxItem	item = m_currentItem;
			ms = item.MarkerShape;
			// An item with no marker and no line draws nothing.
			if ( ms == MarkerShape.None && !item.ShowLine )
				return;
			
			// Many is drawn as a rectangle.
			if ( ms == MarkerShape.Many )
				ms = MarkerShape.Rect;
			Color color = item.Color;

			Color borderColor;
			BorderEffect effectBorder = item.BorderEffect;
			// A border effect derives the border color from the fill color; otherwise the explicit
			// BorderColor is used.
			if ( effectBorder != BorderEffect.None )
				borderColor = DrawingUtils.GetBorderEffectColor( effectBorder, color );
			else
				borderColor = item.BorderColor;

			// While a legend highlight is active, entries not being shown are drawn in dimmed
			// colors.
			if ( ( ( modes & HighlightModes.Legend ) != 0 ) && !bShowing )
			{
				color = pm.DimmedColor( color );
				borderColor = pm.DimmedColor( borderColor );
			}

			Pen penBorder = new Pen( borderColor, item.BorderWidth);
			Brush br;
			if ( item.Style.Scheme == Scheme.Hatch )
				br = new HatchBrush( item.Pattern, color, item.AlternateColor );
			else
				br = new SolidBrush( color );

			// penLine is either penBorder or the shared Pens.White, so it is not disposed on its
			// own below.
			Pen penLine = effectBorder == BorderEffect.Raised ? System.Drawing.Pens.White : penBorder; 
			Pen penShowLine;
			if ( item.ShowLine )
				penShowLine = new Pen( item.Color );
			else
				penShowLine = null;

			// Continuous mode passes nSeriesIndex to the drawing call; otherwise 0 is passed.
			MarkerPaint.DrawMarkerWithLine( pm.m_gx, ms, nValueIndex, nSeries, MarkerOffset, m_bContinuous ? nSeriesIndex : 0, penShowLine, br, penBorder, penLine,null, false, item.Picture );
			
			penBorder.Dispose();
			if ( penShowLine != null )
				penShowLine.Dispose();
			br.Dispose();
		}

		internal override void ResetLayout()
		{
			// Lazily creates an empty collection and label lists; Clear relies on this to rebuild
			// them.
			if ( m_items == null )
			{
				m_items = new UserLegendBoxItemCollection();
				m_items.Owner = this;
				ItemLabels = new LabelList( DisplayInfo );
				SecondaryLabels = new LabelList( DisplayInfo );
			}
			if ( m_bAutoContourLabels )
			{
				// The Surface flag is added to TypeEx only while the labels are built, and the
				// saved value is restored afterwards.
				if ( Math.Abs( DisplayInfo.OwnerChart.AxisZ.stepBase ) != AutoStep || m_bForceUpdate )
				{
					ChartTypeEx tex = DisplayInfo.OwnerChart.TypeEx;
					DisplayInfo.OwnerChart.TypeEx |= ChartTypeEx.Surface;
					CreateAutomaticContourLabels();
					DisplayInfo.OwnerChart.TypeEx = tex;
				}
			}
		}

		internal override int GetItemOffset(out int nShown)
		{
			// Every item is shown; there is no scrolling or capping.
			nShown = m_items.Count;
			return nShown;
		}

		internal override bool CanHighlight( HighlightModes modes, bool bVert )
		{
			if ( bVert )
				return ( modes & HighlightModes.ShowUserLegend ) != 0;
			return ( modes & HighlightModes.Legend ) != 0;
		}

		internal override bool HighlightItem(int nSeries, int nPoint, HighlightEventArgs arg)
		{
			// Highlighting is by the item's attributes; nPoint is not used.
			arg.Attributes = m_items[nSeries].Attributes;
			arg.Mode = HighlightModes.Legend;
			return true;
		}

		internal override int GetItemIndex(int nRow, int nColumn, out int nSeries, out int nPoint)
		{
			// Entries are never mapped from row and column to a series or point.
			nSeries = nPoint = -1;
			return -1;
		}

		#endregion Overridables

		public override void SizeToFit()
		{
			// Zeroing the step makes the next ResetLayout rebuild contour labels whenever the Z
			// axis step is nonzero.
			AutoStep = 0;
			base.SizeToFit();
		}

        [DefaultValue(true),
         DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		 EldevexDescription("UserLegendBox.IsEmpty")]
		public bool IsEmpty
		{
			get
			{
				// Automatic contour labels count as non-empty whatever the item count; the setter
				// ignores its value.
				return !m_bAutoContourLabels && (this.m_items == null || this.m_items.Count == 0);
			}
			set
			{}
		}

		/// <summary>
		/// Defines whether the chart draws a solid marker to the left of each legend value.
		/// </summary>
        [DefaultValue(false),
         DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		 EldevexDescription("UserLegendBox.ShowMarkers")]
		public bool ShowMarkers
		{
			get
			{
				return m_bShowMarkers;
			}
			set
			{
				this.m_bShowMarkers = value;
			}
		}

		/// <summary>
		/// Returns the UserLegendBoxItemCollection object for this UserLegendBox.
		/// </summary>
		[EldevexDescription("UserLegendBox.Item"),
		 Browsable( false ),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public UserLegendBoxItemCollection Item
		{
			get
			{
				// Reading the collection switches off automatic mode and makes sure the collection
				// exists.
				AutoMode = false;
				ResetLayout();
				return m_items;
			}
		}
		

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),DefaultValue(false)]
		[EldevexDescription("UserLegendBox.Continuous")]
		public bool Continuous
		{
			get
			{
				return m_bContinuous;
			}
			set
			{
				m_bContinuous = value;
			}
		}


		/// <summary>
		/// automagically configure labels
		/// </summary>
		[ DefaultValue(false), EldevexDescription("UserLegendBox.AutoContourLabels") ]
		public bool AutoContourLabels
		{
			get
			{
				return m_bAutoContourLabels;
			}
			set
			{
				m_bAutoContourLabels = value;
				DisplayInfo.NotifySetProp( SetPropFlag.LegendBox );
			}
		}


		/// <summary>
		/// Drops the collection and both label lists; the next ResetLayout recreates them empty.
		/// </summary>
		public void Clear()
		{
			if ( m_items != null )
			{
				m_items.Clear();
				m_items = null;
			}
			if ( ItemLabels != null )
			{
				ItemLabels.Clear();
				ItemLabels = null;
			}
			if ( SecondaryLabels != null )
			{
				SecondaryLabels.Clear();
				SecondaryLabels = null;
			}

		}
		
		/// <summary>
		/// Rebuilds the items as value bands of the Z axis and turns on Continuous and
		/// ShowIndividual.
		/// </summary>
		private void CreateAutomaticContourLabels()
		{
			Axis	axis = DisplayInfo.OwnerChart.AxisZ;
			m_bForceUpdate = false;
			m_items.Clear();
			ItemLabels.Clear();
			SecondaryLabels.Clear();
			Continuous = true;
			this.Flags |= LegendBoxFlag.ShowIndividual;

			double	inc = Math.Abs( axis.minorStep );
			// Without a minor step, the band width is a tenth of the scaled range.
			if ( inc <= 0 )
				inc = Math.Abs( (axis.scaledMax - axis.scaledMin)/10.0 );

			AutoStep = inc;
			// On a reversed axis the step turns negative, so the band count stays positive.
			if ( axis.scaledMin > axis.scaledMax )
				inc = -inc;

			// Example: min 0, max 100 and minor step 0 give inc 10 and 10 bands labeled "  0 -
			// 10" through " 90 - 100", each padded to width 3.
			int	nE = (int)Math.Ceiling( (axis.scaledMax - axis.scaledMin)/inc );

			Surface	surface = GetSurface();
			surface.InitBlender( nE );

			ValueFormat	vf = axis.GetValueFormat(true);
			StringBuilder	sb = new StringBuilder();
			// make them all the same length
			int nL = Math.Max( vf.FormatNumber(axis.scaledMax).Length, vf.FormatNumber(axis.scaledMin).Length );
			double val = axis.scaledMin;
			for ( int x = 0; x < nE; ++ x )
			{
				sb.Length =0;
				string	sNum = vf.FormatNumber(val);
				sNum = sNum.PadLeft( nL, ' ' );

				sb.Append(sNum);
				sb.Append( " - " );
				sNum =vf.FormatNumber(val+inc);
				sNum = sNum.PadLeft( nL, ' ' );
				sb.Append(sNum);
				// The collection was just cleared, so the indexer creates item x here with the
				// current label lists.
				m_items[x].Label = sb.ToString();
				// Colors come from the Surface gallery's blender, set up above for nE segments.
				m_items[x].Color = surface.GetSegmentColor(x);
				val += inc;
			}
		}

		private Surface	GetSurface()
		{
			SysaVo.ChartFX.Base.IGalleryType	galleryType;
			SysaVo.ChartFX.Base.IGalleryTypeEx	galleryTypeEx;
			DisplayInfo.OwnerChart.GlobalAttributes.GetGalleryType( Gallery.Surface, out galleryType, out galleryTypeEx );
			return (Surface)galleryType;
		}

		internal void MarkForRebuild()
		{
			m_bForceUpdate = true;
			// Forces the automatic labels to be rebuilt on the next layout pass.
			SizeToFit();			
		}
	}
	#endregion UserLegendBox

	#region Link

	/// <summary>
	/// Configures the hyperlink behavior for HTML documents.
	/// </summary>
	public class Link : ILink, IPersistable
	{
		private string m_url;
	    
		/// <summary>
		/// FillMode bits in use here: Postback and UrlNeedsFormatting.
		/// </summary>
		internal FillMode		flags;
		private ChartDisplayInfo	m_scaleInfo;
		private IUIObject	m_IUIObject;

		private
			string	m_target;
		private
			bool	m_reload;


		/// <summary>
		/// Initializes a new instance of the Link class.
		/// </summary>
		public Link()
		{
		}

		internal Link( object owner, ChartDisplayInfo scaleInfo, bool postback)
		{
			Initialize( owner, scaleInfo );
			if ( postback )
				flags |=	 FillMode.Postback;
		}

		internal void Initialize( object oOwner,  ChartDisplayInfo scaleInfo)
		{
			m_IUIObject =  oOwner as IUIObject;
			m_scaleInfo = scaleInfo;
			OnChange();
		}

		/// <summary>
		/// Sets UrlNeedsFormatting when a '%' is followed by a non-digit. "a%sb" sets it; "a%20b"
		/// and a trailing '%' do not.
		/// </summary>
		internal void CheckEscapes(){
			flags &= ~FillMode.UrlNeedsFormatting;
			if ( m_url != null )
			{
				for ( int i = 0; i < m_url.Length; i++ ) 
				{
					if ( m_url[i] == '%' && i + 1 < m_url.Length && ! Char.IsDigit(m_url[i+1]) ) 
					{
						flags |= FillMode.UrlNeedsFormatting;
						break;
					}
				}
			}	 
		}
		#region IPersistable

		void IPersistable.Serialize(bool saving, IPersistBase ps)
		{
			ps.Serialize("Url", ref m_url, null);
			ps.Serialize("Target", ref m_target, null);
			ps.Serialize("Reload", ref m_reload, false );
			// With URL persistence only the postback bit is stored under its own name and the
			// escape bit is recomputed. Otherwise the whole flag value is stored unnamed.
			if ( ( ps.Flags & PersFlags.Urls ) != 0 )
			{
				uint dw = (uint)flags;
				dw = DrawingUtils.SerializeFlag(ps, "HandlePostbackEvent", dw, (uint)FillMode.Postback, false, false);
				flags = (FillMode)dw;
				CheckEscapes();
			}
			else
				flags = (FillMode)ps.Serialize( null, flags, (FillMode)0 );
		}
		#endregion IPersistable

		#region Public properties

		/// <summary>
		/// Sets or gets the URL.
		/// </summary>
		public string Url
		{
			get
			{
				return m_url;
			}
			set
			{
				// The escape flag is recomputed before the chart is told to refresh its links.
				m_url = value;
				CheckEscapes();
				OnChange();
			}
		}


		string ILink.Target
		{
			get
			{
				return m_target;
			}
			set
			{
				m_target = value;
			}
		}


		bool ILink.Reload
		{
			get
			{
				return m_reload;
			}
		}


		#endregion Public properties

		internal bool RequiresPostback
		{
			get
			{
				return false;
			}
			set
			{
			}
		}

		string ILink.FinalUrl 
		{
			get
			{
				// A postback URL is built only when the Postback flag, the owner and the display
				// info are all present and the owner returns an id; otherwise the plain URL is
				// returned.
				if ( (flags & FillMode.Postback) != 0 && m_IUIObject != null && m_scaleInfo != null )
				{
					string s = m_IUIObject.GetString( UIString.PostbackId );
					if ( s != null )
					{
						// Aspx looks for numbers to find the id, in case the ID has letters, we append the idn like it expects to get it right
						for ( int x = 0; x < s.Length; ++ x )
						{
							if ( Char.IsDigit( s[x] ) )
							{
								// Example: the id "Chart12" becomes "C,12" and is passed as
								// "C:C,12"; an id with no digits is left unchanged.
								s = String.Format( "{0},{1}", s[0] , s.Substring( x ) );
								break;
							}
						}
						return m_scaleInfo.GetPostBackURL( String.Format("C:{0}", s ) );
					}
				}
				return m_url;
			}
		}

		private void OnChange()
		{
			// Links are refreshed only when display info and a URL are both set.
			if ( m_scaleInfo != null && m_url != null )
				m_scaleInfo.OwnerChart.UpdateLinks( true );

		}
	}
	#endregion Link
}
