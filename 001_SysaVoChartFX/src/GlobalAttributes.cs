/*
 * Holds chart-wide attributes, above all the active gallery: its enum value, variant index,
 * gallery object, optional extended object, property flags and required series count, which
 * ApplyGalleryType keeps in step. Gallery objects come from ResolveGalleryType, which checks the
 * current object, then a 20-slot per-chart cache that CacheGalleryType fills, and otherwise
 * creates a built-in object. SetSeriesGalleryCore checks a gallery change, applies it globally, to
 * a run of series or to one series, and then sends refresh flags to the chart. Serialize stores
 * these fields in a legacy or a normal layout and, on the pass with b false, rebuilds the gallery
 * objects.
 */
using System;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal sealed class GlobalAttributes : AttributesBase , IPersistable , IDisposable
	{
		// for internal use only, see api_sdk (prefix according to file of usage)
		public int RequiredSeries; // required series for current gallery;

		/// <summary>Bitmap with masks for deactivated attributes</summary>
		public MultiFlag MultiMask;
		
		/// <summary>default series attributes</summary>
		public SeriesAttributes DefaultSeries; 

		// for internal use only, see api_chartcore (prefix according to file of usage)
		public ChartCore Chart;

		/// <summary>
		/// FlagFor returns the entry at the code's integer value, so this order must match
		/// AttributeCode, and a code past the end throws IndexOutOfRangeException. A zero entry
		/// clears no bit when a caller masks MultiMask with it.
		/// </summary>
		private static MultiFlag[] attributeFlags = new MultiFlag[] 
		{	MultiFlag.TypeMask,					// %ATTR_TYPE
			MultiFlag.Volume,					// %ATTR_VOLUME
			MultiFlag.Line,						// %ATTR_LINE
			MultiFlag.Gallery,					// %ATTR_GALLERY
			MultiFlag.GalleryIndex,				// %ATTR_GALLERYINDEX
			MultiFlag.MarkerSize,				// %ATTR_MARKERSIZE
			MultiFlag.MarkerShape,				// %ATTR_MARKERSHAPE
			MultiFlag.AreaFillMode,				// %ATTR_AREAFILLMODE
			MultiFlag.LabelAngle,				// %ATTR_LABELANGLE
			MultiFlag.Picture,					// %ATTR_PICTURE
			MultiFlag.f_LabelAlign,				// %ATTR_LABELALIGN
			MultiFlag.f_CylSides,				// %ATTR_CYLSIDES
			MultiFlag.Scheme,					// %ATTR_SCHEME
			MultiFlag.ForeColorModified,		// %ATTR_COLOR
			MultiFlag.PointLabels,				// %ATTR_POINTLABEL
			MultiFlag.BorderEffect, 			// %ATTR_BORDEREFFECT
			MultiFlag.AngleStep,				// %ATTR_ANGLESTEP
			MultiFlag.SmoothFlags,				// %ATTR_SMOOTHFLAGS
			MultiFlag.PointLabelFont,			// %ATTR_LABELFONT
			MultiFlag.PointLabelColor,			// %ATTR_LABELCOLOR
			MultiFlag.GalleryObj,				// %ATTR_GALLERYOBJ
			MultiFlag.f_Fill,					// %ATTR_FILL
			MultiFlag.f_MLines,					// %ATTR_MLINES
			MultiFlag.f_LBorder,				// %ATTR_LBORDER
			MultiFlag.f_Grids,					// %ATTR_GRIDS
			MultiFlag.f_Multi,					// %ATTR_MULTI
			MultiFlag.f_SerLegBox,				// %ATTR_SERLEGBOX
			(MultiFlag) 134217728,
			(MultiFlag) 268435456,
			0,
			(MultiFlag) 1073741824,
			(MultiFlag) 1073741824,
			0,
			0,
			0
		};

		public static MultiFlag FlagFor( AttributeCode b ) 
		{ 
			return attributeFlags[(int) b]; 
		}

		internal GlobalAttributes( ChartCore chart )
			: base() 
		{
			// Chart must be set before ApplyGalleryType, because resolving a gallery reads and
			// fills the chart's cache.
			Chart = chart;
			// Starts as a Bar chart, which also fills m_dwTypeProp and RequiredSeries before
			// DefaultSeries is built.
			ApplyGalleryType ( Gallery.Bar, (int) Gallery.Bar, null, null, false );
			DefaultSeries = new SeriesAttributes( this, -1);
			m_axis = chart.ada;
		}

		// there's no destructor so there's no explicit finalize alias
		void IDisposable.Dispose()
		{
			DrawingUtils.DisposeFont ( ref m_fontLabel, false );
			if (m_pGalleryType != null) 
			{
				// The gallery object is disposed only if it implements IDisposable. The extended
				// reference is cleared as well, since it can point to the same object.
				IDisposable disp = m_pGalleryType as IDisposable;
				if (disp != null)
					disp.Dispose();
				m_pGalleryType = null;
				m_pGalleryTypeEx = null;
			}
		}

		/// <summary>
		/// Deactivates the old extended object, resolves e when it is null, stores the gallery
		/// fields, then activates the new extended object. With g true both Activate calls are
		/// skipped, for callers such as SetSeriesGalleryCore that activate around this call
		/// themselves.
		/// </summary>
		internal void ApplyGalleryType(Gallery b, int d, IGalleryType e, IGalleryTypeEx f, bool g)
		{
			if (!g && m_pGalleryTypeEx != null) 
			{ 
				m_pGalleryTypeEx.Activate(d, false, -1, Chart);
			}
			if (e == null) 
			{
				ResolveGalleryType ( b, out e, out f );
			}
			m_nGallery = b;
			m_nGalleryIndex = d;
			m_pGalleryTypeEx = f;
			m_pGalleryType = e;
			// Property flags and RequiredSeries are taken for the variant index d, not for the
			// enum value b.
			m_dwTypeProp = m_pGalleryType.GetProperties( d );
			RequiredSeries = m_pGalleryType.GetNumSeries( d );
			if (!g && m_pGalleryTypeEx != null) 
			{ 
				m_pGalleryTypeEx.Activate(d, true, -1, Chart);
			}
		}

		public override int GetReqSeries()
		{
			return m_pGalleryType.GetNumSeries (m_nGalleryIndex);
		}
		
		internal int GetSeriesCountAttribute()
		{
			// The NumPies attribute is used only when it comes back as a boxed int. Any other
			// result, null included, falls back to RequiredSeries.
			object o = m_pGalleryType.GetAttr (	m_nGalleryIndex, 
						GalleryAttribute.NumPies, 0, null );
			if (o is int)
				return ((int) o);
			return RequiredSeries;
		}

		void IPersistable.Serialize( bool b, IPersistBase d ) 
		{
			ChartType dw1, dw2;
			uint u1;
			// In the legacy layout the type mask is stored with display bits cleared, and each of
			// those bits is then read or written separately under its own name.
			if ( ( d.Flags & PersFlags.Legacy ) != 0 ) 
			{
				dw1 = ChartType.Std;
				dw2 = m_dwTypeMask;
				if (b)
				{	// we didn't save the good value so let's at least use a sensible value
					dw1 &= ~ ( ChartType.SerLegBox | ChartType.Border | ChartType.PointLabels | ChartType.DataEditor
						| ChartType.Ascending | ChartType.MultipleColors | ChartType.UserLegendBox
						| ChartType.LegendBox | ChartType.ToolBar | ChartType.Gallery3D );
					dw2 &= ~ ( ChartType.SerLegBox | ChartType.Border | ChartType.PointLabels | ChartType.DataEditor
						| ChartType.Ascending | ChartType.MultipleColors | ChartType.UserLegendBox
						| ChartType.LegendBox | ChartType.ToolBar | ChartType.Gallery3D );
				}
				dw2 = (ChartType) d.Serialize ( "TypeMask", dw2, dw1);
				// Only the pass with b false writes the stored mask back into the field.
				if (!b)
					m_dwTypeMask = dw2;
				u1 = (uint) m_dwTypeMask;
				u1 = DrawingUtils.SerializeFlag ( d, "Border", u1, (uint) ChartType.Border,				true,	false );
				u1 = DrawingUtils.SerializeFlag ( d, "PointLabels", u1, (uint) ChartType.PointLabels,		false,	true );
				u1 = DrawingUtils.SerializeFlag ( d, "Chart3D", u1, (uint) ChartType.Gallery3D,			false,	true );
				u1 = DrawingUtils.SerializeFlag ( d, "ToolBar", u1, (uint) ChartType.ToolBar,				false,	true );
				u1 = DrawingUtils.SerializeFlag ( d, "MenuBar", u1, (uint) ChartType.MenuBar,				false,	true );
				u1 = DrawingUtils.SerializeFlag ( d, "SerLegBox", u1, (uint) ChartType.SerLegBox,			false,	true );
				u1 = DrawingUtils.SerializeFlag ( d, "LegendBox", u1, (uint) ChartType.LegendBox,			false,	true );
				u1 = DrawingUtils.SerializeFlag ( d, "UserLegendBox", u1, (uint) ChartType.UserLegendBox,	false,	true );
				u1 = DrawingUtils.SerializeFlag ( d, "DataEditor", u1, (uint) ChartType.DataEditor,		false,	true );
				u1 = DrawingUtils.SerializeFlag ( d, "MultipleColors", u1, (uint) ChartType.MultipleColors, false, true);
				u1 = DrawingUtils.SerializeFlag ( d, "Cluster", u1, (uint) ChartType.Ascending,			false,	true );
				m_dwTypeMask = (ChartType) u1;
			}
			else
			{	// normal case
				m_dwTypeMask = (ChartType) d.Serialize ("TypeMask", m_dwTypeMask, ChartType.Std);
				// MultiMask is present only when bit 16 of FileMask is set.
				if ( ( d.FileMask & 16 ) != 0 ) 
				{
					MultiMask = (MultiFlag) d.Serialize ("MultiMask", MultiMask, (MultiFlag) 0);
				}
			}
			d.Serialize("Volume", ref m_nVolume, 75);
			d.Serialize("MarkerSize", ref m_nMarkerSize, 3);
			m_Border = (LineInfo) d.Serialize ("Line", m_Border, null, ObjFlags.Player);
			m_nBorderEffect = (BorderEffect) d.Serialize("BorderEffect", m_nBorderEffect, BorderEffect.Vertical);
			d.Serialize("LabelAngle", ref m_nLabelAngle, 0);
			m_nMarkerShape = (MarkerShape) d.Serialize ("MarkerShape", m_nMarkerShape, MarkerShape.Round);
			m_wLabelAlign = (DT) d.Serialize ("LabelAlign", m_wLabelAlign, DT.BottomCenter);
			d.Serialize("CylSides", ref m_nCylSides, 0);
			d.Serialize("Picture", ref m_image, 0);
			m_nScheme = (Scheme) d.Serialize("Scheme", m_nScheme, Scheme.None);
			m_link = DrawingUtils.ReadLink ( b, d, m_link, true, 0 );
			// The as-cast leaves the chart's copy null when the link is not a Link.
			Chart.acs = m_link as Link; // latest one, should be shared with all
			m_nStacked = (Stacked) d.Serialize("Stacked", m_nStacked, Stacked.None);
			Gallery e = m_nGallery;
			e = (Gallery) d.Serialize ("Gallery", m_nGallery, Gallery.Bar );
			// Galleries above Gantt keep their own index and object, and only the normal layout
			// persists them. For built-in galleries the enum value is the index. For example,
			// loading Line sets m_nGalleryIndex to (int)Gallery.Line, and a Line object is
			// resolved below.
			if (e > Gallery.Gantt) 
			{
				if ( ( d.Flags & PersFlags.Legacy ) == 0)
				{
					d.Serialize("GalleryIndex", ref m_nGalleryIndex, 0);
					m_pGalleryType = (IGalleryType) d.Serialize ("GalleryObj", m_pGalleryType, null, ObjFlags.Object);
				} 
			}
			else if (!b)
			{
				m_nGalleryIndex = (int) e;
				m_pGalleryType = null;
			}
			if (!b)
			{
				if ( e > Gallery.Gantt) 
					m_pGalleryTypeEx = m_pGalleryType as IGalleryTypeEx;
				else
				{
					m_pGalleryType = null;
					m_pGalleryTypeEx = null;
				}
				// Both here and for a non-legacy file without GalleryObj the object is null, so
				// ResolveGalleryType skips its first shortcut and uses the cache or a new object.
				// m_nGallery is set afterwards.
				if (m_pGalleryType == null) 
				{
					ResolveGalleryType (e, out m_pGalleryType, out m_pGalleryTypeEx );
				} // not "else if" because above code can modify our gtype
				m_nGallery = e;
				m_dwTypeProp = m_pGalleryType.GetProperties ( m_nGalleryIndex );
			}
			d.Serialize ("MarkerStep", ref m_nMarkerStep, 1);
			m_nSmoothFlags = (SmoothFlags) d.Serialize("SmoothFlags", m_nSmoothFlags, 
														SmoothFlags.ZValue | SmoothFlags.IgnoreWrap);
			// Start of labels
			m_fontLabel = (System.Drawing.Font) d.SerializeAsFont ("PointLabelFont", m_fontLabel, 0 );
			d.Serialize ("PointLabelColor", ref m_clrLabel, System.Drawing.Color.Empty);
		}

		// for internal use only, see api_galleryobj (prefix according to file of usage)
		internal void CacheGalleryType(Gallery b, IGalleryType d, bool e)
		{
			// Stores d at gallery value minus one, so only values 1 to 20 fit. Any other value
			// throws. With e true, d also becomes the current object, but m_nGallery and
			// m_dwTypeProp are left unchanged.
			if (Chart.adf == null) 
			{
				Chart.adf = new IGalleryType[20];
			}
			DrawingUtils.SetDisplayInfoRecursive ( d, Chart.acx );
			Chart.adf[((int) b) - 1] = d;
			if (e)
			{
				m_pGalleryType = d;
				m_pGalleryTypeEx = d as IGalleryTypeEx;
			}
		}

		internal void ResolveGalleryType(Gallery b, out IGalleryType d, out IGalleryTypeEx e)
		{
			e = null;
			// The current object is reused only when b is the current gallery.
			if (b == m_nGallery && m_pGalleryType != null) 
			{
				d = m_pGalleryType;
				e = m_pGalleryTypeEx;
				return;
			}
			if (Chart.adf != null) 
			{
				d = Chart.adf[((int) b) - 1];
				if (d != null) 
				{
					e = d as IGalleryTypeEx;
					return;
				}
			}
			// Several values share one class. For example, Line and Step each get a separate
			// GalleryObj.Line in their own cache slot. Values not listed fall back to Bar, and the
			// new object is cached but not made current.
			switch (b)
			{
				case Gallery.Bar:
					d = new GalleryObj.Bar();
					break;
			
				case Gallery.Line:
				case Gallery.Step:
					d = new GalleryObj.Line();
					break;

				case Gallery.Area:
					d = new GalleryObj.Area();
					break;

				case Gallery.Scatter:
					d = new GalleryObj.Scatter();
					break;
			
				case Gallery.Pie:
				case Gallery.Doughnut:
					d = new GalleryObj.Pie();
					break;
			
				case Gallery.Bubble:
					d = new GalleryObj.Bubble();
					break;
			
				case Gallery.Radar:
					d = new GalleryObj.Radar();
					break;

				case Gallery.HighLow:
				case Gallery.OpenHighLowClose:
				case Gallery.Candlestick:
					d = new GalleryObj.HiLow();
					break;
			
				case Gallery.Curve:
				case Gallery.CurveArea:
					d = new GalleryObj.Curve();
					break;
			
				case Gallery.Pareto:
					d = new GalleryObj.Pareto();
					break;
			
				case Gallery.Surface:
				case Gallery.Contour:
					d = new GalleryObj.Surface();
					break;

				case Gallery.Pyramid:
					d = new GalleryObj.Pyramid();
					break;

				default:
					d = new GalleryObj.Bar();
					break;
			}
			CacheGalleryType(b, d, false);
			e = d as IGalleryTypeEx;
		}

		internal bool SetSeriesGallery(int b, Gallery d, bool e, bool f)
		{
			// The series for index b is fetched here and handed to SetSeriesGalleryCore, where d
			// equal to -1 means a global change.
			SeriesAttributes g = Chart.F2 (b, 0);
			return SetSeriesGalleryCore ( g, b, d, e, f );
		}

		internal bool SetSeriesGalleryCore(SeriesAttributes b, int d, Gallery e, bool f, bool g)
		{
			Gallery nGallery;
			int nDiff, iMulti;
			IGalleryType pGalleryType = null;
			IGalleryTypeEx pGalleryTypeEx;
			GalleryProp dwTypeProp;
			int nGalleryIndex;
			bool bDoResize = false;
			// Other values are looked up with FindGalleryByIndex, which also returns the variant
			// index.
			if ((int) e <= (int) Gallery.Gantt) 
			{ 
				nGalleryIndex = (int) e;
			}
			else
			{
				pGalleryType = Chart.adr.FindGalleryByIndex ( (int) e, out nGalleryIndex );
			}
			iMulti = 1;

			if ( pGalleryType == null )
				ResolveGalleryType (e, out pGalleryType, out pGalleryTypeEx );
			else 
				pGalleryTypeEx = pGalleryType as IGalleryTypeEx;
			nDiff = pGalleryType.GetNumSeries ((int) e);
			dwTypeProp = pGalleryType.GetProperties( (int) e );
			// With f set, the change is refused when the extended object rejects the series'
			// current gallery, or when nDiff series are more than are available. A global change
			// is also refused when the series count is not a multiple of nDiff. Example: with
			// nDiff 2, five series fail because 5 % 2 is 1, while four series pass.
			if (f)
			{
				if (pGalleryTypeEx != null && !pGalleryTypeEx.CanActivate ((int) b.Gallery, d) ) 
				{
					return false;
				}
				if (d == -1) 
				{
					iMulti = Chart.abo.Series;
				}
				else 
				{
					iMulti = Chart.abp.Series;
				}
				if ((nDiff > iMulti) || (d == -1 && iMulti % nDiff != 0))
				{
					return false;
				}
				// The change becomes global when the gallery must always be global, when it needs
				// exactly all series while no extended object is active, or when its Stacked bit
				// differs from the global gallery's.
				if ( ( dwTypeProp & GalleryProp.AlwaysGlobal ) != default(GalleryProp)
					|| ( (nDiff == iMulti) && (m_pGalleryTypeEx == null) )
					|| ((dwTypeProp & GalleryProp.Stacked) != (m_dwTypeProp & GalleryProp.Stacked)) )
				{
					d = -1;
				}
			}
			nGallery = b.Gallery;
			IGalleryType pOldGalleryType = b.GalleryType;
			GalleryProp dwOldProp = pOldGalleryType.GetProperties ((int) nGallery);
			SetPropFlag dwRefreshFlags = SetPropFlag.AxisProp | SetPropFlag.MainProp
					| SetPropFlag.DataProp | SetPropFlag.GalleryProp | SetPropFlag.ChartRepaint;
			// Clearing f skips the per-series branch. A different axis-control bit pattern adds
			// axis and hit-test refreshes and a resize. The GalleryObj override is removed from
			// the mask and from every series before the new global gallery is applied.
			if (d == -1)
			{
				f = false;
				if ( ( dwOldProp & GalleryProp.AxisControlMask ) 
						!= (dwTypeProp & GalleryProp.AxisControlMask))
				{
					dwRefreshFlags |= SetPropFlag.get_axis | SetPropFlag.set_axis | SetPropFlag.SizeHitTest;
					bDoResize = true;
				}
				if (m_pGalleryTypeEx != null)
				{
					m_pGalleryTypeEx.Activate ( nGalleryIndex, false, -1, Chart);
				}
				MultiMask &= ~ MultiFlag.GalleryObj;
				if (Chart.adg != null) 
				{
					Chart.adg.ApplyAttributeToAll(AttributeCode.GalleryObj);
				}
				ApplyGalleryType (e, nGalleryIndex, pGalleryType, pGalleryTypeEx, true);
				if (m_pGalleryTypeEx != null)
				{
					m_pGalleryTypeEx.Activate ( nGalleryIndex, true, -1, Chart);
				}
			}
			// Walks back from series d over earlier series with the old gallery to find the start
			// i1 of its group. Example: the old gallery needs 3 series, d is 5, and series 4 and 3
			// match, so i1 becomes 3.
			if (f)
			{	// assign at multiple x points
				int series = pOldGalleryType.GetNumSeries ((int) nGallery);
				int i1 = d, i2 = 1;
				for ( ; i2 < series; i2++)
				{
					if (i2 > d || Chart.F2 (d - i2, MultiFlag.GalleryObj).Gallery != nGallery)
						break;
					i1--;
				}
				if ((i1 + nDiff) > iMulti)
					return(false);
				if (nDiff > series)
				{
					int i3 = i1;
					int index;
					for (index = 0; index < nDiff; index++)
					{
						if ((Chart.adg.GetSeriesOrDefault (i3)).Gallery != nGallery) 
						{
							return(false);
						}
						i3++;
					}
				}
				else
				{
					// Rounds nDiff down to a multiple of itself that fits the old group. For
					// example, a group of 3 series and nDiff 2 gives 2.
					nDiff = series - series % nDiff;
				}
				int i2a;
				for (i2a = 0; i2a < nDiff; i2a++)			// set Ys and selective attributes
				{
					Chart.F2 (i1, MultiFlag.GalleryObj).ApplyGallery (e, nGalleryIndex, pGalleryType, pGalleryTypeEx, null);
					i1++;
				}
				// Series left over in the old group are reset to Bar.
				for ( ; i2a < series; i2a++)				// reset remaining Ys
				{
					Chart.F2 (i1, MultiFlag.GalleryObj).ApplyGallery (Gallery.Bar, (int) Gallery.Bar, null, null, null);
					i1++;
				}
			}
			else if (d != -1)
			{	// assign at single x point
				b.ApplyGallery (e, nGalleryIndex, pGalleryType, pGalleryTypeEx, null);
			}
			// When the new gallery lacks Sup but the global gallery has it, and XValues2 holds
			// data, the global gallery is applied again, this time with activation.
			if (f && Chart.abp.XValues2.HasData && ((dwTypeProp & GalleryProp.Sup) == default(GalleryProp))
					&& ((m_dwTypeProp & GalleryProp.Sup) != default(GalleryProp)))
			{	// presume userlegend localization changed (normal to stacked or backwards)
				ApplyGalleryType (e, nGalleryIndex, pGalleryType, pGalleryTypeEx, false);
			}
			bool bHOld = Chart.acx.m_bHorizontal;
			Chart.acx.UpdateHorizontalFlag ();
			// A change of orientation also sends AxisProp through Chart.EH.
			if (bHOld != Chart.acx.m_bHorizontal)
				Chart.EH ( SetPropFlag.AxisProp );
			if ( g && Chart.IsDesignMode )
			{	// sales wants to suppress RefreshUI during Reset,
				// needed because SeriesCount resets Gallery=Bar at seriescount=1
				dwRefreshFlags &= ~ SetPropFlag.RefreshUI;
			}
			if (bDoResize)
				Chart.adc.K6 ();
			Chart.OnSetProp (dwRefreshFlags);
			return(true);
		}

		internal bool HasMultipleColors ()
		{
			// A pie-type gallery property or the MultipleColors mask bit turns on per-point
			// colors.
			return (((m_dwTypeProp & GalleryProp.Pie) != default(GalleryProp)) || ( ( m_dwTypeMask & ChartType.MultipleColors ) != default(ChartType) ));
		}

		internal System.Drawing.Color GetSeriesColor ( int b, int d)
		{
			// Example: for series 2 and point 5, a pie chart uses color 5, while a plain bar chart
			// uses color 2.
			return Chart.acd.SeriesColor ( HasMultipleColors() ? d : b );
		}
	}
}
