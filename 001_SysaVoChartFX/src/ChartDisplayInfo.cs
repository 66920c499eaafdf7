/*
 * Holds per-chart scale and display state for an owning Chart and answers its IDisplayInfo
 * queries. Margins are computed lazily: GetMargins runs ComputeAxisRange, OwnerChart.adc.K7 and
 * RecalcMargins only while PendingSetProp carries margin bits, and RecalcMargins clears those bits
 * afterwards. UpdateMargin and Repaint only forward flags to OwnerChart.OnSetProp. GetInfoString
 * expands a %-mask into text built from series, point and axis data. SetDrawOrder picks the series
 * and point walk directions used for drawing. PrintResolution, CachedMetric and WatermarkImage are
 * static and shared by every instance.
 */
using System;
using System.Text;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal sealed partial class ChartDisplayInfo: ScaleInfoBase, IDisplayInfo
	{
		// fields
		internal Chart OwnerChart;
		/// <summary>
		/// Margin sides still to recompute; starts as SetMarginsMask so the first GetMargins
		/// computes every side.
		/// </summary>
		internal SetPropFlag PendingSetProp;
		internal PaneCollection Panes;

		// Get/UpdateMargin
		RECT margins;

		internal static int CachedMetric;
		internal static Image WatermarkImage;
		/// <summary>
		/// Zero means not yet read; the first constructor fills it and CachedMetric through
		/// GetScreenDpi.
		/// </summary>
		internal static int PrintResolution = 0;

		internal ChartDisplayInfo( Chart chart )
		{
			OwnerChart = chart ;
			m_Container = chart ;
			m_nValidated = 0 ;
			m_nLogX = m_nLogY = 0 ;
			m_nScrollPos = 0 ;
			m_xyDist = 0 ;
			m_zMax = 0 ;
			m_nRemainder = 0 ;
			m_dwFlags = ScaleFlags.Validate | ScaleFlags.CalcScale | ScaleFlags.Decimate ;
			PendingSetProp = SetPropFlag.SetMarginsMask ;
			if( PrintResolution == 0 )
				DrawingUtils.GetScreenDpi( out PrintResolution, out CachedMetric ) ;
		}

		/////////////////////////////////////////////////////////////////////////////
		// Protected Interface
		/////////////////////////////////////////////////////////////////////////////

		internal void RenderPendingLayers( IGraphicsEx g, bool bShowValScale, ref Rectangle rcTops, int bShowPaneScale )
		{
			// PW runs only while Decimate is set; clearing the flag afterwards makes later calls
			// do nothing until something sets Decimate again.
			if( (m_dwFlags & ScaleFlags.Decimate) != 0 )
				PW( g, ref rcTops, bShowValScale ) ;

			if( (m_dwFlags & ScaleFlags.Decimate) != 0 )
				PW( g, ref rcTops, bShowValScale ) ;
			m_dwFlags &= ~ScaleFlags.Decimate;

		}

		/// <summary>
		/// The Printing flag makes XScrToPrn scale values and makes RecalcMargins use its own
		/// graphics object.
		/// </summary>
		internal void SetAutoMarginFlag( bool b )	
		{
			if( b )
				m_dwFlags |= ScaleFlags.Printing ;
			else
				m_dwFlags &= ~ScaleFlags.Printing ;

		}

		/// <summary>
		/// Without X point data the axis spans the point slots. With minValue 1 and PointCount 10
		/// it runs 0.5 to 10.5. With InvertAxis the minimum is forced to 1, giving the same
		/// 0.5..10.5, which is then swapped to 10.5..0.5.
		/// </summary>
		internal void ComputeAxisRange( )
		{
			Axis x = OwnerChart.adb ;
			bool bB = HasPointData ;
			if( !bB )
			{
				if( (x.style & AxisStyle.InvertAxis) != AxisStyle.None )
					x.scaledMin = 1 ;
				else
					x.scaledMin = x.minValue ;
				x.scaledMin -= 0.5 ;
				x.scaledMax = x.scaledMin + OwnerChart.abp.PointCount ;
				// With WaveProc or InvertAxis set, min and max are swapped, so the axis runs in
				// reverse.
				if( (x.style & (AxisStyle.WaveProc | AxisStyle.InvertAxis)) != AxisStyle.None )
				{
					double dbTmp = x.scaledMin ;
					x.scaledMin = x.scaledMax ;
					x.scaledMax = dbTmp ;
				}
			}
			else
			{
				x.scaledMin = x.minValue ;
				x.scaledMax = x.maxValue ;
			}
		}

		internal bool HasPointData
		{
			// True only when X values hold data and the active gallery is XY.
			get { return OwnerChart.abp.XValues2.HasData && (OwnerChart.ade.m_dwTypeProp & GalleryProp.IsXY) != 0 ; }
		}

		internal void UpdateHorizontalFlag( )
		{
		
				// && binds tighter than ||, so a Bar type alone sets horizontal; otherwise
				// BarShaped is needed together with OwnerChart.F0 returning false.
				m_bHorizontal = OwnerChart.ade.IsType( ChartType.Bar ) ||
						(OwnerChart.ade.m_dwTypeProp & GalleryProp.BarShaped) != 0 &&
						   ! OwnerChart.F0( null, MultiFlag.AroundAxis ) ;
			
		}

		internal void DrawWatermark( IGraphicsEx g, float fScale )
		{

			// Loaded once and cached in the static field for all instances.
			if( WatermarkImage == null )
			{
                WatermarkImage = (Image)DrawingUtils.GetResourceString("Watermark.png",true);
			}

			Image img = WatermarkImage ;
			if( img != null )
			{
				Rectangle r = m_rcChart ;
				DrawingUtils.DrawImageByMode( g, ref r, img, ImageMode.Center, OwnerChart.InsideColor, fScale ) ;

				Version v = DrawingUtils.GetAssemblyVersion();
				string sVer1 = string.Format( OwnerChart.acr ,"Chart FX {0}.{1}.{2}.{3}",v.Major,v.Minor,v.Build,v.Revision) ;
                v = Environment.Version;
				string sVer2 = string.Format( OwnerChart.acr ,"Framework {0}.{1}.{2}.{3}",v.Major,v.Minor,v.Build,v.Revision) ;
				r = m_rcControl ;
				// Text alpha is fScale*255, so fScale 1 gives opaque black and 0.5 gives alpha
				// 127.
				DrawText txt = new DrawText( DrawingUtils.ColorFromArgb( (int)(fScale*255), 0, 0, 0 ),
					StringAlignment.Far, StringAlignment.Far ) ;
				txt.DrawString( g, OwnerChart.Font, sVer2+" - "+sVer1, ref r ) ;
				txt.Dispose() ;

				string sSer = "Serial # "+OwnerChart.act.R4() ;
				txt = new DrawText( DrawingUtils.ColorFromArgb( (int)(fScale*255), 0, 0, 0 ),
					StringAlignment.Far, StringAlignment.Near ) ;
				txt.DrawString( g, OwnerChart.Font, sSer, ref r ) ;
				txt.Dispose() ;
			}
		}


		/// <summary>
		/// Checked in order NoData, Expired, Invalid, else generic error; only the last two set
		/// sEC, the flags as hexadecimal, e.g. 26 gives "1A".
		/// </summary>
		internal string GetLicenseStatus( ChartFeatures ec, out string sEC )
		{
			sEC = null ;
			int n = (int) ec ;
			if( (ec & ChartFeatures.ecNoData) != 0 )
				return "NoData" ;
			if( (ec & ChartFeatures.ecExpired) != 0 )
				return "LicExpired" ;
			if( (ec & ChartFeatures.ecInvalidLicense) != 0 )
			{
				sEC = n.ToString( "X", OwnerChart.acr ) ;
				return "LicInvalid" ;
			}
			else
			{
				sEC = n.ToString( "X", OwnerChart.acr ) ;
				return "LicError" ;
			}
		}

		internal Rectangle [] GetMarginRects( )
		{
			// The 15 matches the extra bottom inset RecalcMargins adds when bew is set.
			int nH = OwnerChart.bew != null ? 15 : 0 ;
			return DrawingUtils.SK( ref m_rcControl, ref m_rcChart, nH ) ;
		}


		/// <summary>
		/// First builds rTop as minimum insets: X for left, Y for top, Width for right, Height for
		/// bottom. Then, for each pending side, an explicit abr value wins, else a docked inset
		/// plus the minimum, else the default, and the result is never below the minimum. Example
		/// with rTop.X 40: abr.left 0 and docked 12 gives 52; docked 0 gives default 50; abr.left
		/// 20 gives 40.
		/// </summary>
		private void RecalcMargins( IGraphicsEx g )
		{
			bool bDisposeCtx = false ;
			// With no graphics, or while printing, a wrapper is created here and disposed at the
			// end.
			if( g == null || (m_dwFlags & ScaleFlags.Printing) != 0 )
			{
				g = DrawingUtils.CreateGraphicsWrapper( OwnerChart ) ;
				bDisposeCtx = true ;
			}

			Rectangle rTop = new Rectangle(0,0,0,0) ;
			int nTmp;

			bool bHasAxes = (OwnerChart.ade.m_dwTypeProp & GalleryProp.HasAxes) != 0 ;
			if( bHasAxes )
			{
				OwnerChart.adc.K8( PendingSetProp, ref rTop, g ) ;
				if( OwnerChart.Chart3D )
				{
					// The 3D depth, converted for printing and at least 8 when scrollable, widens
					// the left and bottom insets.
					int n = XScrToPrn( OwnerChart.abx ) ;
					if( OwnerChart.Scrollable )
						n = Math.Max( n, 8 ) ;
					rTop.X += n ;
					rTop.Height += n  ;

					if( !OwnerChart.View3D )
					{
						// Without View3D, a fraction of the depth also goes to top and right: n =
						// 20 adds 14 to each.
						nTmp = (int)(n * 0.7071) ;
						rTop.Y += nTmp ;
						rTop.Width += nTmp ;
					}
				}
			}
			if( OwnerChart.adj != null )
				OwnerChart.adj.LB( PendingSetProp, ref rTop, g ) ;
			if( OwnerChart.adk != null )
				OwnerChart.adk.RR( PendingSetProp, ref rTop, g ) ;

			Rectangle r ;
			RECT rc = OwnerChart.aea.dockedInsets ;
			RECT rcDef;
			if( bHasAxes )
				rcDef = new RECT( 50, 30, 30, 30 ) ;
			else
				rcDef = new RECT( 30, 30, 30, 30 ) ;

			if( (PendingSetProp & SetPropFlag.EdgeMarginLeft) != 0 )
			{
				r = rTop ;
				nTmp = OwnerChart.abr.left ;
				if( nTmp == 0 )
				{
					nTmp = rc.left ;
					if( nTmp == 0 )
						nTmp = rcDef.left ;
					else
						nTmp += r.X ;
				}
				margins.left = Math.Max( nTmp, r.X ) ;
			}

			if( (PendingSetProp & SetPropFlag.EdgeMarginTop) != 0 )
			{
				r = rTop ;
				nTmp = OwnerChart.abr.top ;
				if( nTmp == 0 )
				{
					nTmp = rc.top ;
					if( nTmp == 0 )
						nTmp = rcDef.top ;
					else
						nTmp += r.Y ;
				}
				margins.top = Math.Max( nTmp, r.Y ) ;
			}

			if( (PendingSetProp & SetPropFlag.EdgeMarginRight) != 0 )
			{
				r = rTop ;
				nTmp = OwnerChart.abr.right ;
				if( nTmp == 0 )
				{
					nTmp = rc.right ;
					if( nTmp == 0 )
						nTmp = rcDef.right ;
					else
						nTmp += r.Width ;
				}
				margins.right = Math.Max( nTmp, r.Width ) ;
			}

			if( (PendingSetProp & SetPropFlag.EdgeMarginBottom) != 0 )
			{
				r = rTop ;
				if( OwnerChart.bew != null )
					r.Height += 15 ;

				nTmp = OwnerChart.abr.bottom ;
				if( nTmp == 0 )
				{
					nTmp = rc.bottom ;
					if( nTmp == 0 )
						nTmp = rcDef.bottom ;
					else
						nTmp += r.Height ;
				}
				margins.bottom = Math.Max( nTmp, r.Height ) ;
			}
			if( bDisposeCtx )
				g.Dispose() ;
			// Clearing the bits stops GetMargins from recomputing until UpdateMargin sets them
			// again.
			PendingSetProp &= ~SetPropFlag.SetMarginsMask ;
		}

		internal bool IsChartType( ChartType ect )
		{
			return OwnerChart.ade.IsType( ect ) ;
		}

		internal void NotifySetProp( SetPropFlag uPropFlags )
		{
			OwnerChart.OnSetProp(uPropFlags);
		}

		/////////////////////////////////////////////////////////////////////////////
		// Public Interface
		/////////////////////////////////////////////////////////////////////////////

		private void SetDrawOrder( MarkerPaint pm, int nSerStart, int nSerEnd )
		{
			// Each direction starts forward (+1) and is flipped to -1 when the 3D probe points
			// show the opposite side. Series depth is reversed whenever depth exceeds 1 without
			// 3D.
			m_xyIncre = m_zIncre = 1 ;
			if( pm.m_b3DViewVal )
			{
				Point3D p ;
				if( m_bHorizontal )
				{
					if( pm.m_px3D.IsVisible( 0, -100, 0, out p ) )
						m_xyIncre = -1 ;
				}
				else if( pm.m_px3D.IsVisible( -100, 0, 0, out p ) )
					m_xyIncre = -1 ;

				// With several depth rows, series run backward when the point at z = 100 is
				// hidden; with one row and several side-by-side series, they follow the value
				// direction.
				if( m_nDepth > 1 && !pm.m_px3D.IsVisible( 0, 0, 100, out p ) )
					m_zIncre = -1 ;
				else if( m_nDepth == 1 && m_nSideBySide > 1 )
					m_zIncre = m_xyIncre ;
			}
			else if( m_nDepth > 1 )
				m_zIncre = -1 ;

			if( m_zIncre < 0 )
			{
				m_nFirstSer = nSerEnd ;
				m_nLastSer = nSerStart ;
			}
			else
			{
				m_nFirstSer = nSerStart ;
				m_nLastSer = nSerEnd ;
			}

			// WaveProc or InvertAxis reverses the X axis, so the value walk is flipped to keep the
			// drawing order back-to-front.
			if( (OwnerChart.adb.style & (AxisStyle.WaveProc | AxisStyle.InvertAxis)) != AxisStyle.None )
				m_xyIncre = (short) (-m_xyIncre) ;

			// A reversed walk over m_nNumMark 5 runs from 4 down to 0.
			if( m_xyIncre < 0 )
			{
				m_nFirstVal = m_nNumMark - 1 ;
				m_nLastVal = 0 ;
			}
			else
			{
				m_nFirstVal = 0 ;
				m_nLastVal = m_nNumMark - 1 ;
			}
		}

		/// <summary>
		/// Uses a default mask by type when none is given, then copies literal characters and
		/// expands each %code. A digit after a code picks a series within the group, so "%v2" reads
		/// series nISw+1. Repeated %l, %v, %x and %i read successive points, so "%v %v" at point 3
		/// shows points 3 and 4, wrapping at the point count. Fields that turn out empty also drop
		/// the spaces, dashes and newlines that follow them.
		/// </summary>
		public override string GetInfoString( PaintMarkBase pms, string mask,HitType hitType, int nSeriesInfo, int nPointInfo, GetInfoStringFlag flags, object tag )
		{
			StringBuilder sb ;
			int k, nSubSers;
			char c ;
			Axis xAxis;
			SeriesAttributes sa;
			Gallery ygal;
			GalleryProp yprop;
			double v, v2, dPct ;
			int nLS, nIS, nVS, nXS, nMaskLen, nSeries, nISw;
			bool bTypeInitData ;
			bool bMixedSettings ;
			string sFmt, s ;
			bool bMissing ;

			int iSeriesInfo = Math.Max( nSeriesInfo, 0 ) ;
			int iPointInfo = Math.Max( nPointInfo, 0 ) ;

			sb = new StringBuilder( 128 ) ;

			xAxis = OwnerChart.F3( pms, iSeriesInfo ) ;
			ValueFormat vf = xAxis.GetValueFormat( true ) ;

			sa = OwnerChart.F1( pms, iSeriesInfo, MultiFlag.AroundAxis ) ;
			ygal = sa.Gallery ;
			yprop = sa.ActiveGalleryProp ;
			
			SeriesData data = OwnerChart.abp ;
			int nStride = data.PointCount ;
			bTypeInitData = data.IniValues2.HasData && (yprop & GalleryProp.InitialNone) != 0 ;
			nISw = -1 ;
			bMixedSettings = OwnerChart.F0( pms, MultiFlag.AroundAxis ) ;
			System.Globalization.CultureInfo ci = OwnerChart.acr;
			sFmt = "N"+vf.decimalPlaces.ToString(ci) ;

			// default masks
			bool bHasX = OwnerChart.abp.XValues2.HasData ;
			if( mask == null )
			{
				if( (yprop & GalleryProp.HasVariations) != 0 )
				{
					HitType htXOnly = hitType ;
					if( bHasX )
						htXOnly |= HitType.XData ;
					if( bTypeInitData )
						htXOnly |= HitType.Tailed ;
					mask = (string)sa.GalleryType.GetAttr( (int)sa.Gallery,
						GalleryAttribute.ToolTipFormatEx, (int)htXOnly, null ) ;
				}
				else
				{
					string mn;
					if( (yprop & GalleryProp.Percentage) != 0 )
						mn = "Mask.Percentage" ;
					else if( ygal == Gallery.PointFigure || ygal == Gallery.OpenHL )
						mn = "Mask.OHLC" ;
					else if( ygal == Gallery.Candle )
						mn = "Mask.HLC" ;
					else if( bTypeInitData )
						mn = "Mask.Ini" ;
					else if( bHasX )
						mn = "Mask.XY" ;
					else if( hitType == HitType.Between )
						mn = "Mask.Between" ;
					else
						mn = "Mask.Default" ;
					mask = OwnerChart.F9(mn);
				}
			}

			// The gallery's SubSeries attribute, when present, sets the group size used by digit
			// selectors; otherwise the series count does.
			object objSubSers = sa.GalleryType.GetAttr( (int)sa.Gallery, GalleryAttribute.SubSeries, 0, null ) ;
			if( objSubSers != null )
				nSubSers = (int)objSubSers ;
			else
				nSubSers = sa.GetSeriesCount() ;
			// 1e108 marks the two sums as not yet computed, so each is computed at most once per
			// call.
			v = v2 = 1e108 ;

			nLS = nIS = nVS = nXS = 0 ;
			// loop through the mask character by character
			nMaskLen = mask.Length ;
			int nInitData = 0 ;
			k = 0 ;
			while( k < nMaskLen )
			{
				bMissing = false ;
				char cNext;
				if( mask[k] == '%' )
				{
					k++ ;
					if( k < nMaskLen )
						cNext = mask[k] ;
					else
						cNext = '\0' ;
					// bNext is true only for 0-9 and a-f; such codes have no case and are echoed
					// literally through the default branch.
					bool bNext = cNext >= '0' && cNext <= '9' ||
						cNext >= 'a' && cNext <= 'f' ;
					nSeries = -1 ;
					if( ! bNext && k+1 < nMaskLen )
					{
						char cTmp = mask[k+1] ;
						if( char.IsDigit( cTmp ) )
						{
							// The group start is computed once. With mixed settings, it walks back
							// while the previous series shares this gallery. Otherwise it rounds
							// down: series 7 with groups of 4 gives 4.
							if( nISw == -1 )
							{
								if( bMixedSettings )
								{
									nISw = iSeriesInfo ;
									while( nISw > 0 &&
										OwnerChart.F1( pms, nISw-1, MultiFlag.AroundAxis).Gallery == ygal )
											nISw-- ;
								}
								else
									nISw = iSeriesInfo / nSubSers * nSubSers ;
							}
							nSeries = cTmp - '1' ;
							k++ ;
							// A selector beyond the group leaves the while loop, so the text built
							// so far is returned.
							if( nSeries >= nSubSers )
								break ;
						} // if
					} // if
					switch( cNext )
					{
					case 's':
						if( OwnerChart.adu == null )
							bMissing = true  ;
						else
						{
							s = OwnerChart.adu[ nSeries >= 0 ? nISw + nSeries : iSeriesInfo ] ;
							if( s == null || s.Length == 0 )
								bMissing = true  ;
							else
								sb.Append( s ) ;
						}
						break ;
					case 'l':
						if( OwnerChart.adb.labels == null )
						{
							bMissing = true  ;
							nLS++ ;
						}
						else
						{
							if( nSeries < 0 )
							{
								nSeries = nLS++ ;
							}
							s = OwnerChart.adb.labels[ ( iPointInfo  + nSeries) % nStride ] ;
							if( s == null || s.Length == 0 )
								bMissing = true  ;
							else
								sb.Append( s ) ;
						}
						break ;
					case 'k':
						if( OwnerChart.adb.keyLabels != null )
						{
							s = OwnerChart.adb.keyLabels[ ( iPointInfo + nInitData) % nStride ] ;
							if( s == null || s.Length == 0 )
								bMissing = true  ;
							else
								sb.Append( s ) ;
						}
						nInitData++ ;
						break ;
					case 'x': // X VALUE
						if( ! bHasX )
							break ;
						sb.Append( OwnerChart.adb.GetValueFormat( true ).FormatNumber( ((IDataArray)data.XValues2)[iSeriesInfo, (iPointInfo+nXS)%nStride] ) ) ;
						nXS++;
						break ;
					case 'i':
						if ( ! bTypeInitData )
							break ;
						sb.Append( vf.FormatNumber(((IDataArray)data.IniValues2)[iSeriesInfo, (iPointInfo + nIS)%nStride]) ) ;
						nIS++;
						break ;
					case 'v': // VALUE
						if( nSeries >= 0 )
							sb.Append( vf.FormatNumber( ((IDataArray)data.Values2)[nISw+nSeries,iPointInfo] ) ) ;
						else
						{
							sb.Append( vf.FormatNumber( ((IDataArray)data.Values2)[iSeriesInfo,(iPointInfo+nVS)%nStride] ) ) ;
							nVS ++;
						}
						break ;
					case 'p': case 't': // PERCENT OF SERIES && PERCENT OF GROUP
						// Percent of the series' maximum sum: 25 of 200 gives 12.5, printed with
						// "N"+decimalPlaces, e.g. "12.50" for two places; a zero sum gives 0.
						if( v == 1e108 )
							v = data.MaxSeriesSum( iSeriesInfo ) ;
						if( cNext == 't' )
							sb.Append( vf.FormatNumber( v ) ) ;
						else
						{
							if( v != 0.0 )
								dPct = ((IDataArray)data.Values2)[ nSeries >= 0 ? nISw+nSeries : iSeriesInfo, iPointInfo] / v * 100.0  ;
							else
								dPct = 0.0 ;
							sb.Append( dPct.ToString( sFmt, ci ) ) ;
						}
						break ;
					case 'P': case 'T': // PERCENT OF STACK && PERCENT OF STACKED GROUP
						if( v2 == 1e108 )
							v2 = data.SumSeriesAtValue( iPointInfo ) ;
						if( cNext == 'T' )
							sb.Append( vf.FormatNumber( v2 ) ) ;
						else
						{
							if( v2 != 0.0 )
								dPct = ((IDataArray)data.Values2)[ nSeries >= 0 ? nISw+nSeries : iSeriesInfo, iPointInfo] / v2 * 100.0 ;
							else
								dPct = 0.0 ;
							sb.Append( dPct.ToString( sFmt, ci ) ) ;
						}
						break ;
					case 'S':
						// %S and %N print the raw arguments, which may be negative, while data
						// lookups use the clamped values.
						sb.Append( nSeriesInfo ) ;
						break ;
					case 'N':
						sb.Append( nPointInfo ) ;
						break ;
					case '%':
						sb.Append( '%' ) ;
						break ;
					case 'L':
						// Tag precedence: the tag argument, then the point's attributes, then the
						// point's attributes for series -1, then the series attributes; nothing is
						// appended when all are null.
						Object tempVar = tag ;
						if ( tempVar == null )
						{
							if ( OwnerChart.adh != null )
							{
								PointAttributes pntAttrs ;
								pntAttrs = OwnerChart.adh.I0( iSeriesInfo, iPointInfo ) ;
								if ( pntAttrs == null )
								{
									pntAttrs = OwnerChart.adh.I0( -1, iPointInfo ) ;
								}
								if ( pntAttrs != null )
								{
									tempVar = pntAttrs.Tag ;
								}
							}
							if ( tempVar == null && OwnerChart.adg != null )
							{
								SeriesAttributes seriesAttrs ;
								seriesAttrs = OwnerChart.adg.N3( iSeriesInfo ) ;
								if ( seriesAttrs != null )
								{
									tempVar = seriesAttrs.Tag ;
								}
							}
						}
						if ( tempVar == null )
						{
							break;
						}
						sb.Append( tempVar.ToString() ) ;
						break ;
					default:
						if( bNext )
						{
							sb.Append( '%' ) ;
							// Stepping back makes the next pass emit the code character as plain
							// text after the '%'.
							k-- ;
						}
						break ;
					} // switch
				} // if
				else
				{
					sb.Append( mask[k] ) ;
				} // if
				k++;
				if( bMissing )
				{
					for( ; k < nMaskLen ; k++ )
					{
						c = mask[k] ;
						if( c != '\n' && c != ' ' && c != '-' )
							break ;
					}
				} // if
			} // while
			return sb.ToString();
		}

		/////////////////////////////////////////////////////////////////////////////
		////	IDisplayInfo

		public override System.Drawing.Color GetSeriesColor( int series )
		{
			return OwnerChart.acd.SeriesColor( series ) ;
		}

		Font IDisplayInfo.Font { get { return OwnerChart.adt ; } }

		void IDisplayInfo.Repaint( )
		{
			NotifySetProp( SetPropFlag.Invalidate ) ;
		}

		void IDisplayInfo.UpdateMargin( SetPropFlag uPropFlags )
		{
			NotifySetProp( uPropFlags|SetPropFlag.CalcMargins|SetPropFlag.Invalidate ) ;
		}

		void IDisplayInfo.GetMargins( ref Size szHV, ref Size szHH )
		{
			// szHV receives left and top margins, szHH right and bottom.
			if( (PendingSetProp & SetPropFlag.SetMarginsMask) != 0 )
			{
				ComputeAxisRange();
				OwnerChart.adc.K7();
				RecalcMargins( (IGraphicsEx) null );
			}

			szHV.Width = margins.left ;
			szHV.Height = margins.top ;
			szHH.Width = margins.right ;
			szHH.Height = margins.bottom ;
		}

		Color IDisplayInfo.GetElementColor( ElementColor element, Color color )
		{
			return GetElementColor(element,color) ;
		}

		public override Color GetElementColor( ElementColor elem, Color color )
		{
			color = OwnerChart.acd.PB( elem, color ) ;
			// For Annotation charts the color collapses to white when its brightness exceeds 0.75,
			// and to black otherwise.
			if( OwnerChart.EX( ChartTypeEx.Annotation ) )
			{
				if( DrawingUtils.GetBrightness( color ) > 0.75 )
					return Color.White ;
				else
					return Color.Black ;
			}
			else
				return color ;
		}

		/////////////////////////////////////////////////////////////////////////////

		public int XScrToPrn( int n )
		{
			// When printing, scales by m_nLogX/PrintResolution: 10 with 600 and 96 is about 62.5
			// before MultiplyDivide's rounding.
			if( (m_dwFlags & ScaleFlags.Printing) != 0 && m_nLogX != 0 )
				return DrawingUtils.MultiplyDivide( n, m_nLogX, PrintResolution ) ;
			else
				return n ;
		}

		public void SetScrollPosition( int n )
		{
			if( n == m_nScrollPos )
				return ;
			// The stored position is forced to 0 with X data, while the value passed on to adz is
			// made non-negative.
			m_nScrollPos = m_bUseXData ? 0 : n ;
			if( n < 0 )
				n = -(n) ;

			if( OwnerChart.adz != null && OwnerChart.adz.beb )
			{
				OwnerChart.adz.ScrollPosition = n ;
			}

			if( OwnerChart.adw != null )
			{
				OwnerChart.adw.Invalidate();
			}
		} 

		public override string GetPostBackURL( string sArgs )
		{
			// Always null here.
			return null ;
		}
	} // ChartDisplayInfo
} // SysaVo.ChartFX
