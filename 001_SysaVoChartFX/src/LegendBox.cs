/*
 * Implements the standard legend, which lists either the chart's series or, when ShowValues is
 * set, the X-axis points, by overriding the LegendBoxBase hooks. ResetLayout picks the label lists
 * for the mode. GetItemOffset and GetItemIndex size the list and map a row and column to a series
 * or a point. ApplyHighlight, PaintMarker and HighlightItem drive drawing and highlighting through
 * a MarkerPaint. CreatePaintMark calls BeginPaint on the mark, and ReleasePaintMark ends and
 * restores it, so the two calls come in pairs.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Design;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// Represents a chart's legend box.
	/// </summary>
	[ToolboxItem( false )]
	sealed public partial class LegendBox : LegendBoxBase
	{
		/// <summary>
		/// When true, each entry is an X-axis point rather than a series; almost every override
		/// below branches on this flag.
		/// </summary>
		internal bool ShowValues;

		public LegendBox()
		{
		}

		public LegendBox( bool values )
		{
			ShowValues = values;
		}

		#region Overridables

		/// <summary>
		/// Only the values legend scrolls; the series legend reports no scrolling.
		/// </summary>
		internal override bool Scrolls
		{
			get
			{
				return ShowValues;
			}
		}

		internal override int ScrollPos
		{
			get
			{
				// The series legend has no scroll offset. In the inverted case below, 100 points,
				// m_nNumMark 10 and m_nScrollPos 5 give 100 - 10 + 5 = 95.
				if ( !ShowValues )	return 0;
				// On an inverted X axis the scroll position counts back from the last point to the
				// highest in view (as MarkerPaint reads it); the legend lists from the lowest.
				if ( DisplayInfo.OwnerChart.adb.Inverted )
					return DisplayInfo.OwnerChart.abp.PointCount - DisplayInfo.m_nNumMark + DisplayInfo.m_nScrollPos;
				return DisplayInfo.m_nScrollPos;
			}
		}

		internal override string LabelMask
		{
			get
			{
				// The resource key, and so the label format, depends only on the mode.
				return DisplayInfo.OwnerChart.GetResourceString(ShowValues ? "LegMask.Values" : "LegMask.Series");
			}
		}

		internal override bool DrawMarkers
		{
			get
			{
				// Markers show for a series legend, or for a values legend when bit 1 of
				// m_dwTypeProp is set or the chart type is Custom; in every case the ShowOverlays
				// flag turns them off.
				return ( !ShowValues || (((int)DisplayInfo.m_dwTypeProp & 1) != 0) || DisplayInfo.OwnerChart.GlobalAttributes.IsType(ChartType.Custom) ) && ((int)LegendFlags & (int)LegendBoxFlag.ShowOverlays ) == 0;
			}
		}
		
		internal override PaintMarkBase CreatePaintMark(SysaVo.ChartFX.Base.IGraphicsEx gx, bool bLegend)
		{
			// BeginPaint opens painting state that ReleasePaintMark closes with EndPaint and
			// Restore, so every mark created here must be released.
			MarkerPaint	pm = new MarkerPaint( (ChartCore)DisplayInfo.OwnerChart, bLegend, false );
			pm.m_gx = gx;
			pm.BeginPaint( false );
			return pm;
		}

		internal override void ReleasePaintMark(PaintMarkBase pm)
		{
			pm.EndPaint();
			pm.Restore();
		}
		
		internal override bool IsReversed( PaintMarkBase pm )
		{
			// A series legend on a stacked chart laid out in one column starts out reversed.
			bool bHide = !ShowValues && ( ( pm.m_attributesThis.m_nStacked != (byte)0 )  && ( ColumnCount == 1 ) );
			// The result is bHide XOR ShowIndividual. A stacked single-column series legend gives
			// true with the flag clear and false with it set. A values legend gives true only when
			// the flag is set.
			bHide = ( ( ( LegendFlags & LegendBoxFlag.ShowIndividual ) == 0 ) && bHide ) || ( !bHide && ( ( LegendFlags & LegendBoxFlag.ShowIndividual ) != 0 ) );
			return bHide;
		}

		internal override bool ShouldSkipLabel( PaintMarkBase pm, int nIndex, string sValue )
		{
			// don't show the invisible values
			return ( !ShowValues && pm.IsMulti( MultiFlag.Visible2 ) && !DisplayInfo.OwnerChart.GetAttributes( nIndex, MultiFlag.Visible2 ).Visible ) ||
				// don't show the empy labels
				( ( (int)LegendFlags & (int)LegendBoxFlag.UsePoints ) != 0 && sValue.Length == 0 );
		}

		internal override bool ApplyHighlight(MarkerPaint pm, int nIndex, HighlightModes modes)
		{
			if ( !ShowValues )
			{
				// In series mode the entry is the current series. The current value is -1 while
				// detecting, otherwise the highlighted point.
				pm.m_nCurSer = nIndex;
				pm.m_nCurVal = pm.m_bDetecting ? -1 : pm.m_nHighlightPoint;
				pm.SelectSeries( nIndex );
				if ( ( modes & HighlightModes.ShowNonHighlighted ) != 0 )
					pm.DimNonHighlighted( nIndex, -2, false );
				pm.SelectSeriesObject( nIndex );
			}
			else 
			{
				// In values mode the roles swap: the entry is the point, and the series comes from
				// the highlight.
				pm.m_nCurVal = nIndex;
				pm.m_nCurSer = pm.m_bDetecting ? -1 : pm.m_nHighlightSeries;
				// With no highlighted series (-1), the point's style is taken from series 0.
				int	nSeries = pm.m_nHighlightSeries != -1 ? pm.m_nHighlightSeries : 0;
				pm.SelectSeries( nSeries );
				pm.SelectPoint( nSeries, nIndex, false );
				pm.SelectPointObject( nIndex );
			}
			// The marker size is overridden with the legend's MarkerOffset before SelectObjects,
			// so the swatch uses the legend size rather than the series size.
			pm.m_attributesThis.m_nMarkerSize = (short)MarkerOffset;
			pm.SelectObjects( true );
			// Empty modes return false without consulting IsHighlighted.
			return modes != (HighlightModes)0 && pm.IsHighlighted( pm.m_nCurSer, pm.m_nCurVal, false );
		}

		internal override void PaintMarker(PaintMarkBase pm, int nValueIndex, int nSeries, int nSeriesIndex, HighlightModes modes, bool bShowing)
		{
			pm.DrawMarkerAsLegend( nValueIndex, nSeries, MarkerOffset, 0, true);
		}

		internal override void ResetLayout()
		{
			if ( ShowValues )
			{
				ItemLabels = DisplayInfo.OwnerChart.AxisX.labels;
				SecondaryLabels = DisplayInfo.OwnerChart.AxisX.keyLabels;
			}
			else
			{
				ItemLabels = DisplayInfo.OwnerChart.SeriesLabels;
				SecondaryLabels = DisplayInfo.OwnerChart.SeriesKeyLabels;
			}
			// A missing list is replaced by the shared default instance, so later code can read
			// Count and MaxCount without null checks.
			if ( ItemLabels == null )
				ItemLabels = LabelList.GetDefaultInstance();
			if ( SecondaryLabels == null )
				SecondaryLabels = LabelList.GetDefaultInstance();
		}
		
		internal override int GetItemOffset(out int nShown)
		{
			// Returns the total entry count and sets nShown to how many are drawn. Values mode
			// caps the count at m_nNumMark, and 0 labels falls back to m_nNumMark (3 labels and 10
			// marks give 3; 0 labels give 10). Series mode with no labels falls back to the series
			// count.
			int nLabels = ItemLabels.Count;
			if ( ShowValues )
			{
				nLabels = Math.Min( nLabels, DisplayInfo.m_nNumMark );
				if ( nLabels == 0 )
					nLabels = DisplayInfo.m_nNumMark;
			}
			else 
			{
				if ( nLabels == 0 )
					nLabels = DisplayInfo.OwnerChart.ValueStore.SeriesCount;
			}

			// UsePoints limits the shown entries to the label list's MaxCount.
			if ( ( LegendFlags & LegendBoxFlag.UsePoints ) != 0 )
				nShown = Math.Min( nLabels, ItemLabels.MaxCount );	
			else
				nShown = nLabels;

			// When per-series visibility is in use, the shown series are capped at the visible
			// series count.
			if ( !ShowValues && DisplayInfo.OwnerChart.GetFlag( null, MultiFlag.Visible2 ) )
				nShown = Math.Min( nShown, DisplayInfo.m_nVisibleSeries );	
			return nLabels;
		}

		internal override bool CanHighlight( HighlightModes modes, bool bVert )
		{
			// Vertical highlighting uses the mode-specific legend flag; horizontal accepts any of
			// the three legend text modes.
			if ( bVert )
			{
				if ( ShowValues )
					return ((int)modes & (int)HighlightModes.ShowLegendV) != 0;
				else
					return ((int)modes & (int)HighlightModes.ShowLegendS) != 0;
			}
			else
				return ((int)modes & (int)(HighlightModes.LegendSeriesText|HighlightModes.LegendPointText|HighlightModes.LegendSeriesPointText)) != 0;
			
		}

		internal override bool HighlightItem(int nSeries, int nPoint, HighlightEventArgs arg)
		{
			HighlightModes modes;
			// The mode follows which indices are -1; with both -1 there is nothing to highlight
			// and arg is left untouched.
			if ( nSeries == -1 )
			{
				if ( nPoint == -1 )
					return false;
				else
					modes = HighlightModes.LegendPointText;
			}
			else 
			{
				if ( nPoint == -1 )
					modes = HighlightModes.LegendSeriesText;
				else
					modes = HighlightModes.LegendSeriesPointText;
			}
			arg.Series = nSeries;
			arg.Point = nPoint;
			arg.Mode = modes;
			return true;
		}

		internal override int GetItemIndex( int nRow,  int nColumn, out int nSeries, out int nPoint)
		{
			if ( ShowValues )
			{
				// Row-major numbering: with 3 columns, row 2 and column 1 give 7. Values mode
				// returns it as a point; series mode returns it as a series, and the other out
				// value is -1.
				nPoint = nRow * ColumnCount + nColumn;
				nSeries = -1;
				return nPoint;
			}
			nPoint = -1;
			nSeries = nRow * ColumnCount + nColumn;
			return nSeries;
		}

		#endregion Overridables
	}
}
