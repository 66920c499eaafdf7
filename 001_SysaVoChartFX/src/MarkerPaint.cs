/*
 * Drives the painting of a chart's data markers and much of the chart frame around them. The main
 * constructor copies state from the chart: scale info, series data, palette, 3D renderer and
 * highlight settings. It then builds base attributes and adjusts their type mask from the
 * gallery's properties. BeginPaint fixes the series and point bounds and the walk direction, and
 * PaintAllMarkers repeats BeginLoop, SelectObjects, PaintCurrentMarker and EndLoop until m_nValues
 * reaches zero. Those steps share the cursors, the stack accumulators and m_attributesThis. Legend
 * cells, axes, grids, walls, labels and a 1x1 bitmap used for hit detection are drawn from the
 * same state, and Restore puts back the axis style the constructor may change.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal sealed partial class MarkerPaint : PaintMarkBase
	{
		/// <summary>
		/// Copy of the Y axis style taken before the constructor may add NoAxis for a pie or
		/// doughnut; Restore writes it back to the axis.
		/// </summary>
		public AxisStyle savedAxisStyle;
		/// <summary>
		/// Per-series attribute set; LoadSeriesState and SelectSeriesAttributes replace it with a
		/// fresh clone of baseAttributes for each series.
		/// </summary>
		public AttributesBase seriesAttributes;
		/// <summary>
		/// Clone of the chart's attributes with the type mask adjusted for this gallery; per-series
		/// and per-point attribute sets are cloned from it.
		/// </summary>
		public AttributesBase baseAttributes;
		public ChartCore chart;
		private ColorPalette palette;
		/// <summary>
		/// The fore color, back color and pattern that the current fill brush was built from.
		/// SelectObjects compares against them to decide whether a new brush is needed, and
		/// BeginPaint resets them so that the first point always builds one.
		/// </summary>
		private Color lastForeColor;
		private Color lastBackColor;
		private short lastPattern;
		public bool hasStackedPass;
		/// <summary>
		/// Whether the last series or point selected was highlighted, so that leaving the highlight
		/// re-clones clean attributes instead of keeping the highlighted ones.
		/// </summary>
		private bool highlightActive;
		/// <summary>
		/// Range of series that counts as highlighted in cluster or series mode. A count of zero
		/// means the range has not been computed yet, and EnsureHighlightSeriesRange fills it in on
		/// first use.
		/// </summary>
		internal int highlightSeriesStart;
		internal int highlightSeriesCount;
		private object highlightAttributes;
		/// <summary>
		/// Renderer set aside by SaveAndResetPerspective while a No3D gallery paints flat;
		/// RestorePerspective puts it back when the field is non-null.
		/// </summary>
		private I3DX savedPerspective;
		private PaneCollection panes;
		private Pane currentPane;
		/// <summary>
		/// Number of panes, or zero without a pane collection; LoadSeriesState uses it as the
		/// modulus when it maps an axis's pane number to a pane.
		/// </summary>
		private int paneCount;
		/// <summary>
		/// Flags from the chart's attributes describing multiple galleries and per-series changes;
		/// BeginLoop copies them into m_dwMultiMask at the start of every iteration.
		/// </summary>
		private MultiFlag multiFlags;
		public PaintBar paintBar;
		/// <summary>
		/// Counts every call to CreateFillBrush.
		/// </summary>
		internal int brushCount;

		/// <summary>
		/// Builds a painter around a graphics object only; none of the chart-derived state is set,
		/// so only members that need nothing beyond m_gx can be used.
		/// </summary>
		internal MarkerPaint(IGraphicsEx gx)
		{
			m_gx = gx;

			paintBar = PaintBar.Background;
		}
		internal MarkerPaint(ChartCore chart, bool bIsDetecting, bool bPrepare3D) 
		{
			paintBar = PaintBar.Background;

			this.chart = chart;
			m_scaleInfo = chart.acx;
			SeriesData dataPoints = chart.abp;
			m_data = dataPoints;
			palette = chart.acd;

			m_bDetecting = bIsDetecting;
			m_px3D = chart.abz;

			// Marks the painter to place points by their X data instead of by point index;
			// GetMarkerPos reads this flag.
			if (m_scaleInfo.m_bUseXData)
				m_flags |= PaintMarkFlags.UseXData;

			m_cultureInfo = chart.acr;
			panes = chart.acx.ayg;
			// With no pane collection the count stays at zero, and every loop over
			// PaneRectEnumerator then yields the whole chart rectangle once.
			paneCount = panes != null ? panes.Count : 0;

			m_nDepth = m_scaleInfo.m_nDepth;
			m_nSideBySide = m_scaleInfo.m_nSideBySide;

			m_highlightManager = chart.Highlight;
			// Highlighting is only set up for painting; during hit detection the mode is forced to
			// none so that no dimming or highlight attributes change what is tested.
			if (!bIsDetecting)
			{
				m_modeHighlight = m_highlightManager.Mode;
				if ((m_modeHighlight & HighlightModes.ModeEnabled) != 0)
				{
					m_nHighlightSeries = m_highlightManager.Series;
					// The highlighted point is mapped through GetValueIndex, the same mapping
					// SelectPoint applies, so that IsHighlighted compares indexes of the same
					// kind.
					m_nHighlightPoint = dataPoints.GetValueIndex(m_highlightManager.Point);

					highlightAttributes = m_highlightManager.Attributes;
				}
				else
					m_modeHighlight = HighlightModes.ModeNone;
			}
			else
				m_modeHighlight = HighlightModes.ModeNone;

			// Everything below runs only while m_nValidated, after this increment, equals 1.
			++m_nValidated;
			if (m_nValidated > 1)
				return;

			m_nStackedVal = chart.ade.m_nStacked;
			m_nDepthVal = chart.abs;
			m_b3DViewVal = m_px3D.Show3DView;
			m_dwTypeExVal = chart.abt;
			multiFlags = chart.ade.aut;

			// A clone is taken so that the mask changes below and the printer-scaled marker size
			// do not alter the chart's own attributes.
			baseAttributes = chart.ade.GetClone();

			// With highlighting on, base, series and current attributes are three separate clones,
			// so dimming or highlighting m_attributesThis leaves the base untouched. Without
			// highlighting all three refer to one object, and a change to m_attributesThis also
			// changes baseAttributes and seriesAttributes.
			if (m_modeHighlight != HighlightModes.ModeNone)
			{
				multiFlags |= MultiFlag.ForeColorModified;

				// The label color is resolved once here so that later clones start with the
				// element color in place.
				baseAttributes.m_clrLabel = m_scaleInfo.GetElementColor(ElementColor.SerieLabels, baseAttributes.m_clrLabel);

				seriesAttributes = baseAttributes.GetClone();
				m_attributesThis = baseAttributes.GetClone();
			}
			else
				m_attributesThis = seriesAttributes = baseAttributes;

			m_dwMultiMask = multiFlags;
			// The marker size is converted to printer units in place. This only happens here
			// because m_nValidated allows this code to run once.
			m_attributesThis.m_nMarkerSize = (short)ScaleToPrinter(m_attributesThis.m_nMarkerSize);
			m_axis = m_attributesThis.m_axis;

			m_axisX = chart.adb;
			m_nSerie = dataPoints.SeriesCount;
			m_nPoint = dataPoints.PointCount;

			savedAxisStyle = chart.ada.style;

			// Sets m_dwTypeProp, the connected flag and the accumulation mode; the mask
			// adjustments below read the new m_dwTypeProp.
			SetGalleryProps(chart.ade.m_dwTypeProp);

			if ((m_dwTypeProp & GalleryProp.Connector) == 0)
				baseAttributes.m_dwTypeMask &= ~ChartType.Connector;

			if ((m_dwTypeProp & GalleryProp.No3D) != 0)
				baseAttributes.m_dwTypeMask &= ~ChartType.Z;

			// The renderer is cloned before 3D view is switched off, so the chart's own renderer
			// keeps its setting.
			if ((m_dwTypeProp & GalleryProp.No3DView) != 0)
			{
				if (m_b3DViewVal) 
				{
					m_px3D = m_px3D.Clone();
					m_px3D.Show3DView = m_b3DViewVal = false;
				}
			}

			bool bMulti = IsMulti(MultiFlag.Multiple);

			// NoSideBySide removes side-by-side outright. Bar galleries get it only when the chart
			// is neither stacked nor multi-stacked, and only for a single gallery or one that is
			// not a multi-cluster. For example, a bar chart with Stacked.None and one gallery gets
			// SideBySide, and the same chart stacked does not.
			if ((m_dwTypeProp & GalleryProp.NoSideBySide) != 0)
				baseAttributes.m_dwTypeMask &= ~ChartType.SideBySide;
			else if ((m_dwTypeProp & GalleryProp.Bar) != 0)
			{
				if (!bMulti || (m_dwTypeProp & GalleryProp.MultiCluster) == 0)
				{
					if (m_nStackedVal == Stacked.None && !m_scaleInfo.m_bMultiStacked)
						baseAttributes.m_dwTypeMask |= ChartType.SideBySide;
				}
			}
			// A surface's series stand one behind another, a cluster each (ChartDisplayInfo
			// counts them into the depth).
			else if ((m_dwTypeProp & GalleryProp.MultiCluster) != 0)
				baseAttributes.m_dwTypeMask |= ChartType.SideBySide;

			// The adjustments below apply only when one gallery is in use, because with several
			// galleries each series carries its own settings.
			if (!bMulti) 
			{
				if ((m_dwTypeProp & GalleryProp.SupportStacked) == 0)
					m_nStackedVal = Stacked.None;

				if ((m_dwTypeProp & GalleryProp.ForceConnector) != 0)
					baseAttributes.m_dwTypeMask |= ChartType.Connector;

				// A pie or doughnut is always drawn as a 3D view seen straight on: 90 degrees on X, no
				// perspective. Its depth follows the aspect ratio, e.g. a 400x200 control gives
				// 100*400/200 = 200.
				if (chart.ade.m_nGallery == Gallery.Pie || chart.ade.m_nGallery == Gallery.Doughnut)
				{
					// The chart's own 3D setting decides whether the pie has a side wall.
					if ((baseAttributes.m_dwTypeMask & ChartType.Z) != 0)
						baseAttributes.m_dwTypeMask |= ChartType.Pie3D;
					m_px3D = m_px3D.Clone();
					m_px3D.Show3D = true;
					m_px3D.AngleX = 90;
					m_px3D.AngleY = 0;
					m_px3D.Perspective = 0;
					m_px3D.Show3DView = m_b3DViewVal = true;

					baseAttributes.m_dwTypeMask |= ChartType.Z;
					if (m_scaleInfo.m_rcControl.Height != 0)
						m_nDepthVal = DrawingUtils.MultiplyDivide(100, m_scaleInfo.m_rcControl.Width, m_scaleInfo.m_rcControl.Height);

					// The pie takes up the plot without axes; Restore puts savedAxisStyle back
					// after painting.
					chart.ada.style |= AxisStyle.NoAxis;
				}
			}

			// Without Z every chart paints flat: 3D view is cleared and a default renderer
			// replaces the chart's one, so projections act as plain 2D placement.
			if ((baseAttributes.m_dwTypeMask & ChartType.Z) == 0)
			{
				m_b3DViewVal = false;
				m_px3D = Chart3DRenderer.CreateDefault();
			}
			
			// The final stacking and mask go into m_attributesThis; without highlighting this is
			// the same object as baseAttributes.
			m_attributesThis.m_nStacked = m_nStackedVal;
			m_attributesThis.m_dwTypeMask = baseAttributes.m_dwTypeMask;

			// During detection shadows are dropped and fill-style changes ignored. The legend
			// flags make ApplyTwoToneColors paint black on white, make BackColor and AreaColor
			// white and make DrawMarkerShape draw in black, which is what DetectCheck tests the
			// detection pixel against.
			if (bIsDetecting) 
			{
				if (m_px3D.Shadow != Shadow.None)
				{
					m_px3D = m_px3D.Clone();
					m_px3D.Shadow = Shadow.None;
				}
				m_dwMultiMask &= ~MultiFlag.FillStyleModified;
				m_dwTypeExVal |= ChartTypeEx.Legend | ChartTypeEx.LegendData | ChartTypeEx.SuppressLighting;
			}

			if (bPrepare3D)
				ApplyPerspectiveLayout();
		}

		/// <summary>
		/// Undoes the axis-style change made by the constructor; call it once painting with this
		/// painter is over.
		/// </summary>
		public override void Restore() 
		{
			chart.ada.style = savedAxisStyle;
		}

		/// <summary>
		/// Resizes and selects the 3D view with the depth range widened on both sides by the scaled
		/// axis offset. For example, an offset of 5 gives a z range from -5 to m_zMax + 5, and the
		/// chart rectangle passed to SelectView is extended 5 down and 5 left. Does nothing unless
		/// the chart is 3D.
		/// </summary>
		internal void ApplyPerspectiveLayout() 
		{
			if (IsType(ChartType.Z))
			{
				int axisOffset = ScaleToPrinter(chart.abx);
				m_px3D.Resize(ref m_scaleInfo.m_rcControl, -axisOffset, m_scaleInfo.m_zMax + axisOffset, 1);

				RECT rcChart = m_scaleInfo.m_rcChart;
				rcChart.bottom += axisOffset;
				rcChart.left -= axisOffset;
				m_px3D.SelectView(ref m_scaleInfo.m_rcControl, ref rcChart, -axisOffset, m_scaleInfo.m_zMax + axisOffset);
			}
		}

		/// <summary>
		/// Prepares the cursors for a paint or detection pass and returns false when there is
		/// nothing to draw. With bAxis false it only sets the full series and mark ranges with
		/// steps of 1 and returns true, without computing m_nValues, the pixel ranges or the
		/// clipping brush.
		/// </summary>
		public override bool BeginPaint(bool bAxis) 
		{
			m_bAxis = bAxis;

			m_rcChart = (Rectangle)m_scaleInfo.m_rcChart;

			m_bFirst = true;
			m_nOldSer = m_nOldVal = -1;
			hasStackedPass = false;
			m_provider = new BrushPenProvider(this);

			if (!bAxis)
			{
				m_nFirstSer = m_scaleInfo.m_nFirstSer;
				m_nLastSer = m_scaleInfo.m_nLastSer;
				m_nFirstVal = 0;
				m_nLastVal = m_scaleInfo.m_nNumMark - 1;
				m_xyIncre = 1;
				m_zIncre = 1;

				return true;
			}

			if (m_scaleInfo.m_nNumMark == 0 || m_scaleInfo.m_nVisibleSeries == 0)
				return false;

			// Number of points that fit on screen from the scroll position. For example, 10 marks,
			// 25 points and scroll 20 give min(10, 25 - 20) = 5. On an inverted X axis the scroll
			// is subtracted with the opposite sign, giving min(10, 45) = 10.
			int nValues = Math.Min(m_scaleInfo.m_nNumMark, m_nPoint - (chart.adb.Inverted ? -m_scaleInfo.m_nScrollPos : m_scaleInfo.m_nScrollPos));
			m_nFirstSer = m_scaleInfo.m_nFirstSer;
			m_nLastSer = m_scaleInfo.m_nLastSer;
			// The first and last indexes are clamped to the points on screen and then shifted by
			// the scroll. For example, first 0 and last 9 with nValues 5 and scroll 20 give 20 and
			// 24.
			m_nFirstVal = Math.Min(m_scaleInfo.m_nFirstVal, nValues - 1) + m_scaleInfo.m_nScrollPos;
			m_nLastVal = Math.Min(m_scaleInfo.m_nLastVal, nValues - 1) + m_scaleInfo.m_nScrollPos;

			// On an inverted X axis the range is shifted toward the end of the data by the points
			// that are not on screen.
			if (chart.adb.Inverted)
			{
				m_nFirstVal += m_nPoint - nValues;
				m_nLastVal += m_nPoint - nValues;
			}

			m_xyIncre = m_scaleInfo.m_xyIncre;
			m_zIncre = m_scaleInfo.m_zIncre;

			// Detection walks the points in the reverse of the painting order. It also reverses
			// the series unless the chart is stacked or multi-stacked; in that case the series
			// order is kept and hasStackedPass records it.
			if (m_bDetecting) 
			{
				DrawingUtils.SwapInts(ref m_nFirstVal, ref m_nLastVal);
				m_xyIncre = -m_xyIncre;
				if (m_attributesThis.m_nStacked == Stacked.None && !m_scaleInfo.m_bMultiStacked) 
				{
					m_zIncre = -m_zIncre;
					DrawingUtils.SwapInts(ref m_nFirstSer, ref m_nLastSer);
				} 
				else
					hasStackedPass = true;
			}

			// The cluster and side counters start at whichever end the series walk begins from: 0
			// when walking forward, the last slot when walking backward.
			m_nCluster = m_zIncre > 0 ? 0 : m_nDepth - 1;
			m_nSide = m_zIncre > 0 ? 0 : m_nSideBySide - 1;
			
			// Countdown of the series left in the current gallery group; AdvanceCluster moves to
			// the next cluster only when it reaches zero.
			m_nThisCluster = chart.F1(this, m_nFirstSer, MultiFlag.Multiple).GetSeriesCount();
			
			// Each pane's stored cluster and side counters are reset for the walk direction;
			// LoadSeriesState loads them when a series in that pane comes up.
			if (panes != null)
			{
				foreach (Pane pane in panes)
				{
					pane.RightSpan = m_zIncre > 0 ? 0 : pane.HeaderSpan - 1;
					pane.LeftSpan = m_zIncre > 0 ? 0 : pane.FooterSpan - 1;
				}
			}

			m_nCurSer = m_nFirstSer;
			m_nCurVal = m_nFirstVal;
			m_xyValue = m_xyIndex = -1;

			m_brushClipped = new SolidBrush(Color.Gray);

			// Total number of loop iterations: one per point on screen for each visible series.
			// For example, 5 points and 3 visible series give 15, and EndLoop subtracts one per
			// iteration.
			m_nValues = nValues * m_scaleInfo.m_nVisibleSeries;
			chart.adb.GetRange(out m_dxMin, out m_dxMax);

			// Empty colors and pattern -1 match no real attribute, so SelectObjects builds a brush
			// for the first point.
			lastForeColor = Color.Empty;
			lastBackColor = Color.Empty;
			lastPattern = -1;

			m_xyMin = m_scaleInfo.m_xyMin;
			m_xyMax = m_scaleInfo.m_xyMax;
			m_xyXMin = m_scaleInfo.m_xyXMin;
			m_xyXMax = m_scaleInfo.m_xyXMax;

			// If nValues > 0 then there is at least one element to print
			return m_nValues > 0;
		}

		/// <summary>
		/// Releases what the pass created: the provider's last brush and pen, the clipping brush
		/// and, when painting, the fill brush, marker font, pens and label renderers. The detection
		/// bitmap and its graphics are disposed in both modes, because DimmedColor can create them
		/// while painting.
		/// </summary>
		public override void EndPaint() 
		{
			// the brushes and pens the provider made for the last series
			if (m_provider != null)
			{
				m_provider.PopBrush(false);
				m_provider.PopPen(false);
			}

			if (m_brushClipped != null)
			{
				m_brushClipped.Dispose();
				m_brushClipped = null;
			}

			if (!m_bDetecting)
			{
				if (m_brushFill != null)
					m_brushFill.Dispose();

				if (m_fontPoint != null)
					m_fontPoint.Dispose();

				if (m_penBorder != null)
					m_penBorder.Dispose();

				if (m_penMarker != null)
					m_penMarker.Dispose();

				if (m_udtLabels != null)
					m_udtLabels.Dispose();

				if (m_udtLabelsInvert != null)
					m_udtLabelsInvert.Dispose();
			}
			
			if (m_bitmapDetect != null)
				m_bitmapDetect.Dispose();

			if (m_gxUtil != null)
				m_gxUtil.Dispose();
		}

		/// <summary>
		/// Dims the back, fore, label and border colors of the current attributes when the point is
		/// not highlighted, and returns true when it dimmed them.
		/// </summary>
		public override bool DimNonHighlighted(int nSeries, int nPoint, bool bNext) 
		{
			bool bHighlight = IsHighlighted(nSeries, nPoint, bNext);

			if (!bHighlight) 
			{
				m_attributesThis.m_clrBack = DimmedColor(m_attributesThis.m_clrBack);
				m_attributesThis.m_clrFore = DimmedColor(m_attributesThis.m_clrFore);
				m_attributesThis.m_clrLabel = DimmedColor(m_attributesThis.m_clrLabel);
				m_attributesThis.m_Border.Color = DimmedColor(m_attributesThis.m_Border.Color);
			}

			return !bHighlight;
		}

		public override IUIObject GetDefaultUIObject()
		{
			return new PointHitTarget(chart, m_nCurSer, m_nCurVal);
		}
		
		/// <summary>
		/// Returns the color dimmed only when dim-non-highlighted mode is on and the given series
		/// and point are not highlighted; otherwise it returns the color unchanged.
		/// </summary>
		internal Color DimIfNotHighlighted(Color clr, int nSer, int nPoint, bool bNext) 
		{
			if ((m_modeHighlight & HighlightModes.ModeDimNonHighlight) != 0 && !IsHighlighted(nSer, nPoint, bNext))
				clr = DimmedColor(clr);

			return clr;
		}

		/// <summary>
		/// Dims a color by giving it alpha 96 for multi-instance galleries and 32 otherwise.
		/// Picture galleries need an opaque color, so the translucent color is painted over a white
		/// pixel and the result is read back; for example, pure blue at alpha 32 comes back as
		/// about (223, 223, 255).
		/// </summary>
		public override Color DimmedColor(Color clr) 
		{
			GalleryProp dwTypeProp = chart.ade.m_dwTypeProp;
			Color dimmedColor = DrawingUtils.ColorWithAlpha((dwTypeProp & GalleryProp.MultiInstance) != 0 ? 96 : 32, clr);

			if ((dwTypeProp & GalleryProp.Picture) != 0)
			{
				// The 1x1 bitmap is created on first use and then kept; EndPaint disposes it
				// together with its graphics wrapper.
				if (m_bitmapDetect == null)
				{
					// make bitmap to perform the blinding
					m_bitmapDetect = new Bitmap(1, 1);
					Graphics gr = Graphics.FromImage(m_bitmapDetect);
					m_gxUtil = new GraphicsEx(gr);
				}

				// The pixel is reset to white before every fill so that earlier dimmed colors do
				// not build up.
				m_bitmapDetect.SetPixel(0, 0, Color.White);
				Brush brush = new SolidBrush(dimmedColor);
				m_gxUtil.FillRectangle(brush, 0, 0, 4, 4);
				brush.Dispose();
						
				dimmedColor = m_bitmapDetect.GetPixel(0, 0);
			}

			return dimmedColor;
		}

		/// <summary>
		/// Finds the run of series that the highlighted series belongs to. It does nothing once a
		/// count is known, because a non-zero highlightSeriesCount marks the range as computed.
		/// </summary>
		internal void EnsureHighlightSeriesRange() 
		{
			if (highlightSeriesCount != 0)
				return;

			// With several galleries, the series are walked one gallery group at a time. Each
			// group's size is its cluster attribute when that is an int, or else its series count,
			// and the search stops at the group containing m_nHighlightSeries. For example, groups
			// of 2 and 3 with series 3 highlighted give start 2 and count 3. If no group contains
			// it, start stays -1 with count 1, which matches no series.
			if ((multiFlags & MultiFlag.Multiple) != 0 && chart.adg != null) 
			{
				int added = 0;
				highlightSeriesCount = 1;
				highlightSeriesStart = -1;
				int numSeries = 0;
				while (added < chart.abp.SeriesCount) 
				{
					SeriesAttributes attr = chart.adg[added];
					IGalleryType galleryType = attr.GalleryType;
					int index = attr.GalleryVariant;

					object obj = galleryType.GetAttr(index, GalleryAttribute.Cluster, 0, this);
					if (obj is int )
						numSeries = (int)obj;
					else
						numSeries = galleryType.GetNumSeries(index);

					if ( added + numSeries > m_nHighlightSeries ) 
					{
						highlightSeriesCount = numSeries;
						highlightSeriesStart = added;
						break;
					}
					added += numSeries;
				}
			} 
			else 
			{
				// With one gallery the group size comes from the chart attributes. For example, a
				// size of 3 with series 7 highlighted gives cluster 7 / 3 = 2 and start 6, so
				// series 6 to 8 match.
				highlightSeriesCount = chart.ade.MV();
				if (highlightSeriesCount == 1)
					highlightSeriesStart = m_nHighlightSeries;
				else
				{
					int nCluster = m_nHighlightSeries / highlightSeriesCount;
					highlightSeriesStart = nCluster * highlightSeriesCount;
				}
			}
		}

		/// <summary>
		/// Decides whether a series and point are highlighted under the current mode; -2 for either
		/// index matches anything. In attribute mode the answer is true only when the highlight's
		/// attribute object is the current attribute set or the one it came from.
		/// </summary>
		public override bool IsHighlighted(int nSeries, int nPoint, bool bNext) 
		{
			if ((m_modeHighlight & HighlightModes.ModeAttribute) != 0)  
			{
				return highlightAttributes == m_attributesThis || highlightAttributes == m_attributesThis.m_source;
			}

			bool bHighlight = true;

			if ((m_modeHighlight & (HighlightModes.ModePoint | HighlightModes.ModeSerie)) != 0) 
			{
				// For connected galleries asking about the segment that leads to the next point,
				// the point also matches when the next point is the highlighted one. For example,
				// with point 5 highlighted, point 4 with bNext true matches.
				bHighlight &= (nPoint == -2 || nPoint == m_nHighlightPoint || (m_bConnected && bNext && (nPoint + 1) == m_nHighlightPoint));
			}

			// In cluster and series modes the series must fall within the range computed by
			// EnsureHighlightSeriesRange, half-open at start + count.
			if ((m_modeHighlight & (HighlightModes.ModeCluster | HighlightModes.ModeSerie)) != 0) 
			{
				if (highlightSeriesCount == 0)
					EnsureHighlightSeriesRange();

				bHighlight &= (nSeries == -2 || (nSeries >= highlightSeriesStart && nSeries < highlightSeriesStart + highlightSeriesCount));
			}

			return bHighlight;
		}

		/// <summary>
		/// Prepares one iteration: on a new series it loads attributes and scale, then selects the
		/// point's attributes, decides whether the marker is shown and, on an axis pass, works out
		/// pixel positions for the point and for the base of its stack.
		/// </summary>
		public override void BeginLoop() 
		{
			m_dwMultiMask = multiFlags;
			double fValue;
			int nSeriesIdx = m_nCurSer;

			// A gallery that is not multi-instance loads new series state only when the series
			// changes. The clipping state and the hidden-point counter restart there so that they
			// do not carry over between series.
			if ((m_dwTypeProp & GalleryProp.MultiInstance) == 0) 
			{
				if (m_nCurSer != m_nOldSer) 
				{
					m_nClipped = m_nOldClipped = Outside.None;
					m_nHidden = 0;
					LoadSeriesState(nSeriesIdx);

					if ((m_dwTypeProp & GalleryProp.UsesAttributes) != 0)
					{
						// Galleries that use attributes can report another series index to take
						// attributes from; in that case the state is loaded again for that index
						// before the scale is set up.
						int newIdx = (int)m_attributesThis.m_pGalleryType.GetAttr(m_attributesThis.m_nGalleryIndex, GalleryAttribute.Index, 0, this);
						if (newIdx != nSeriesIdx)
						{
							nSeriesIdx = newIdx;
							LoadSeriesState(nSeriesIdx);
						}
					}
					InitSeriesScale(nSeriesIdx);

					if ((m_nAccumulate & ACCUMFLAG.TOTAL_SERIE) != 0) 
					{
						m_dAcumMin = m_dAcumMax = 0;
						m_dTotalSeries = chart.abp.MaxSeriesSum(m_nCurSer); // precalc total for the serie
					}
				}
			} 
			else
			{
				// A multi-instance gallery keeps its attributes across series and only restarts
				// its accumulators and series total.
				if (m_nCurSer != m_nOldSer) 
				{
					m_dAcumMin = m_dAcumMax = 0;
					if ((m_nAccumulate & ACCUMFLAG.TOTAL_SERIE) != 0) 
						m_dTotalSeries = chart.abp.MaxSeriesSum(m_nCurSer); // precalc total for the serie
				}
			}

			// On the first point of a connected series, attributes are selected only when
			// highlighting is on. Other connected points walking forward select the previous
			// point; everything else selects the current point.
			if (m_bConnected && m_nCurVal == m_nFirstVal)
			{
				if ((m_modeHighlight & HighlightModes.ModeEnabled) != 0)
					SelectPoint(nSeriesIdx, m_nCurVal, true);
			}
			else
				SelectPoint(nSeriesIdx, m_bConnected && m_xyIncre > 0 ? m_nCurVal-1 : m_nCurVal, true);

			// Paint markers at multiples of nMarkerStep steps
			m_nOriginalMarkerShape = m_attributesThis.m_nMarkerShape;
			// A negative step counts from the other end of each run. For example, step -3 makes
			// nPos = current + 2, so connected series show markers at points 1, 4 and 7, and
			// unconnected ones at 0, 3 and 6.
			int nPos = m_nCurVal;
			int nSkip = 0;
			if (m_attributesThis.m_nMarkerStep < 0)
			{
				nSkip = -m_attributesThis.m_nMarkerStep;
				nPos += (nSkip - 1);
			}
			else
				nSkip = Math.Max(m_attributesThis.m_nMarkerStep, (short)1);

			// With step 3 a connected series keeps markers at 0, 3 and 6, and an unconnected one,
			// testing nPos + 1, keeps them at 2, 5 and 8. Connected series also hide the marker
			// while the previous point was clipped. EndLoop restores the shape saved above.
			if (m_bConnected) {
				// when step is > 1, we display markers only at multiples of step, and at the two edges
				if (m_nClipped != Outside.None || nPos % nSkip != 0)
					m_attributesThis.m_nMarkerShape = MarkerShape.None;
			} else {
				// when step is > 1, we display markers only at multiples of step
				if ((nPos + 1) % nSkip != 0)
					m_attributesThis.m_nMarkerShape = MarkerShape.None;
			}

			m_nIndex = chart.abp.GetDataIndex(m_nCurSer, m_nCurVal);
			m_bPaint = true;

			// A pass without axes needs only the point's value; the pixel positions and the stack
			// base are skipped.
			if (!m_bAxis) {
				ComputeMarkerValue();

				return;
			}

			m_xyDist = m_scaleInfo.m_xyDist;

			// When the axis size is not a multiple of the size of the previous region (m_xyDist), the region size must change 
			if (m_scaleInfo.m_nRemainder != 0 && (int) (m_nCurVal * chart.adb.pixelFactor) + m_scaleInfo.m_xyDist != (int) ((m_nCurVal + 1) * chart.adb.pixelFactor + 0.5))
				++m_xyDist;

			// For example, a slot of 20 pixels and volume 80 give a width of 16.
			m_xyWidth = m_xyDist * m_attributesThis.m_nVolume / 100;

			// Stack sums start again for each new point, so the series stacked at one category add
			// up on their own. For percent stacking the category total is divided by 100 unless
			// the labels-format flag is set.
			if (m_nCurVal != m_nOldVal) 
			{
				m_dAcumMin = m_dAcumMax = 0;
				if ((m_nAccumulate & ACCUMFLAG.TOTAL_VALUE) != 0) 
				{
					m_dTotalValue = chart.abp.SumSeriesAtValue(m_nCurVal);
					if (!chart.ada.LabelsFormat.bfg)
						m_dTotalValue /= 100;
				}
			}

			// We have several cases:
			// or y is given
			if (chart.abp.IniValues2.HasData && (m_dwTypeProp & GalleryProp.DoubleY) != 0)
				fValue = chart.abp.IniValues2[m_nIndex];
			// or the y value is the actual value we will use
			else if (chart.abp.Values2[m_nIndex] >= 0)
				fValue = (m_dAcumMax != 0) ? m_dAcumMax : m_fZero;
				// or the value is negative in which case we calculate the value according to the axis type
			else
				fValue = (m_dAcumMin != 0) ? m_dAcumMin : m_fZero - m_dAcumMin;

			ComputeMarkerValue();

			// The base is clamped to the axis range so that m_xyZero stays inside the plot.
			if (fValue > m_dMax)
				fValue = m_dMax;
			else if (fValue < m_dMin)
				fValue = m_dMin;

			m_xyZero = m_axis.ValueToPixel(fValue);
			m_xyIndex = GetMarkerPos(m_nIndex, m_nCurSer, m_nCurVal, out m_dXValue);
			
			// A hidden point in a connected series sets the counter to 2, which keeps the next
			// point unpainted as well. For example, a hidden point k sets 2, point k+1 drops it to
			// 1 and is not painted, and point k+2 drops it to 0 and is painted again.
			if (m_nHidden != 0)
				m_nHidden--;

			if (chart.abp.IsHiddenValue(m_nIndex))
			{
				m_xyValue = m_xyMin; // Uses min but it is the same result.
				if (m_bConnected && m_nHidden == 0) {
					// This allows the line to the next visible marker to be at zero
					m_nHidden = 2;
				} else
					m_nHidden++;
			}
			else
				m_xyValue = m_axis.ValueToPixel(m_dValue);

			m_bPaint = m_bPaint && (m_nHidden == 0);
			// Centers the marker depth within its cluster's slot. For example, cluster 2, slot
			// depth 30 and width 20 give 60 + 5 = 65.
			m_p3DMarker.z = m_nCluster * m_zDist + (m_zDist - m_zWidth) / 2;
		}

		/// <summary>
		/// Moves the series and point cursors after the gallery has painted one element.
		/// nChangeSeries and nChangePoint come from the gallery's Paint call and say which cursor
		/// to advance. Each call uses up one of m_nValues and restores the marker shape that
		/// BeginLoop may have set to none.
		/// </summary>
		public override void EndLoop(int nChangeSeries, int nChangePoint) 
		{
			m_nOldSer = m_nCurSer;
			m_nOldVal = m_nCurVal;

			if (nChangeSeries != 0) 
			{
				bool nextloop;
				bool bReverseDirection = false;
				bool bUsesAttributes;
				Gallery thisGallery;
				int iTempCluster = m_nCluster;

				do 
				{
					int previousSerie = m_nCurSer;
					bUsesAttributes = false;

					// Past the last series the walk wraps to the first series and moves one point
					// on; the cluster, side and group countdown start again from the direction's
					// end. At the last point the point index stays where it is.
					if (m_nCurSer == m_nLastSer) 
					{
						m_nCurSer = m_nFirstSer;
						if (m_nCurVal != m_nLastVal)
						{
							bReverseDirection = true;
							m_nCluster = m_zIncre > 0 ? 0 : m_nDepth - 1;
							m_nSide = m_zIncre > 0 ? 0 : m_nSideBySide - 1;
							m_nCurVal += m_xyIncre;
							m_nThisCluster = chart.F1(this, m_nCurSer, MultiFlag.Multiple).GetSeriesCount();
						}
						// else keep m_nCurVal
					} 
					else 
					{
						bUsesAttributes = true;
						m_nCurSer += m_zIncre;
					}

					// Check if the series is visible
					bool isVisible = chart.F1(this, m_nCurSer, MultiFlag.Visible).Visible;
					thisGallery = chart.F1(this, m_nCurSer, MultiFlag.Multiple).Gallery;

					// With per-series visibility, hidden series are skipped by going round the
					// loop again.
					if (!isVisible && IsMulti(MultiFlag.Visible)) 
					{
						// Series is not visible so keep looking
						nextloop = false;
					} 
					else 
					{
						// AdvanceCluster is called only for a step to a following series, not for
						// a wrap to the first series, whose cluster was already reset above.
						if (bUsesAttributes)
							AdvanceCluster(previousSerie);

						// with more than one attribute collection we are done when the gallery and the cluster did not change
						nextloop = !IsMulti(MultiFlag.Multiple) || (m_attributesThis.m_nGallery == thisGallery && iTempCluster == m_nCluster);

						// If we have jumped from the last to the 1st or viceversa
						// we need to skip another element as in the last to 1st case
						// the first element will be displayed two times
						if (!nextloop && !bReverseDirection && m_nCurVal == m_nLastVal) 
						{
							m_nCurVal = m_nFirstVal;
							break;
						}
					}
				} while (!nextloop);
			}

			if (nChangePoint != 0) 
			{
				// At the end of the points the walk moves to the next series that is visible, or
				// to the last series, and starts again from the first point.
				if (m_nCurVal == m_nLastVal) 
				{
					if (m_nCurSer != m_nLastSer) 
					{
						m_nCurVal = m_nFirstVal;

						// Don't count invisible series
						int tmpCurSer = m_nCurSer;
						do 
						{
							m_nCurSer += m_zIncre;
						} while (m_nCurSer != m_nLastSer && IsMulti(MultiFlag.Visible) && !chart.F1(this, m_nCurSer, MultiFlag.Visible).Visible);

						AdvanceCluster(tmpCurSer);
					}
				} 
				else 
					m_nCurVal += m_xyIncre;
			}

			m_nValues--;
			m_attributesThis.m_nMarkerShape = m_nOriginalMarkerShape;
		}

		/// <summary>
		/// Moves the cluster and side counters when one gallery group of series is finished.
		/// m_nThisCluster counts the group down and nothing happens until it reaches zero; the
		/// countdown is then reloaded from the new series' group size.
		/// </summary>
		void AdvanceCluster(int nSeriesIdx) 
		{
			if (--m_nThisCluster != 0)
				return;

			bool bStackedNSBS;

			SeriesAttributes attr = chart.F1(this, nSeriesIdx, MultiFlag.Multiple);
			Gallery lastGallery = attr.Gallery;
			GalleryProp lastGalleryType = attr.ActiveGalleryProp;

			SeriesAttributes thisAttr = chart.F1(this, m_nCurSer, MultiFlag.Multiple);
			Gallery thisGallery = thisAttr.Gallery;
			GalleryProp thisGalleryType = thisAttr.ActiveGalleryProp;

			// In multi-stacked charts the next series shares the cluster, and its accumulated
			// stack, only when both series are stacked, their galleries support stacking and the
			// gallery is the same. Otherwise the cluster changes. Without multi-stacking any
			// stacking keeps the cluster.
			if (m_scaleInfo.m_bMultiStacked) {
				bool fThisStacked = chart.F1(this, m_nCurSer, MultiFlag.Stacked).Stacked && (thisGalleryType & GalleryProp.SupportStacked) != 0;

				if (m_zIncre < 0) {
					bool fLastStacked = chart.F1(this, nSeriesIdx, MultiFlag.Stacked).Stacked && (lastGalleryType & GalleryProp.SupportStacked) != 0;

					// Cluster won't change if last or this is not stacked. But cluster will change if
					// we have not the same gallery
					bStackedNSBS = !fLastStacked || (thisGalleryType & GalleryProp.SupportStacked) == 0 || !(lastGallery == thisGallery);
				} else {
					// Cluster won't change if last or this is not stacked. But cluster will change if
					// we have not the same gallery
					bStackedNSBS = !fThisStacked || (lastGalleryType & GalleryProp.SupportStacked) == 0 || !(lastGallery == thisGallery);
				}
			} else {
				bool fThisStacked = m_attributesThis.m_nStacked != Stacked.None;
				bStackedNSBS = !fThisStacked;
			}

			// Don't touch if we are not going to change cluster
			if (bStackedNSBS) 
			{
				m_dAcumMin = m_dAcumMax = 0;
			}

			m_nThisCluster = thisAttr.GetSeriesCount();

			// Side-by-side charts step both the cluster and the side counters and wrap them at
			// their counts. For example, depth 3 walking forward goes 0, 1, 2 and back to 0. Other
			// charts step only the side counter, for single galleries or galleries that override
			// side-by-side.
			if (bStackedNSBS) {
				if (IsType(ChartType.SideBySide))
				{
					// bars stand one behind another (m_nDepth clusters) or side by side
					// (m_nSideBySide), as the layout counted them; the other count is 1
					m_nCluster += m_zIncre;
					if (m_nCluster == m_nDepth || m_nCluster < 0)
					{
						m_nCluster = m_zIncre > 0 ? 0 : m_nDepth - 1;
					}
					m_nSide += m_zIncre;
					if (m_nSide == m_nSideBySide || m_nSide < 0)
					{
						m_nSide = m_zIncre > 0 ? 0 : m_nSideBySide - 1;
					}
				}
				else if (!IsMulti(MultiFlag.Multiple) || (lastGalleryType & GalleryProp.SideBySideOverride) != 0)
				{
					m_nSide += m_zIncre;
					if (m_nSide == m_nSideBySide)
					{
						m_nSide = m_zIncre > 0 ? 0 : m_nSideBySide - 1;
					}
				}
			}
		}

		/// <summary>
		/// Builds the clipping region from a rectangle grown by the 3D depth shift, upward and to
		/// the right, and disposes the region it replaces.
		/// </summary>
		void SetClipRegion(Rectangle rect) 
		{
			rect.Width += m_scaleInfo.m_zDesp;
			rect.Height += m_scaleInfo.m_zDesp;
			rect.Y -= m_scaleInfo.m_zDesp;
			if (m_regionClip != null)
				m_regionClip.Dispose();
			m_regionClip = new Region(rect);
		}

		/// <summary>
		/// Paints every marker of the pass set up by BeginPaint. The graphics' current clip is kept
		/// for the length of the loop and then put back, and the clip regions are disposed
		/// afterwards. Without panes the clip region covers the chart rectangle; with panes
		/// LoadSeriesState sets one per pane.
		/// </summary>
		internal void PaintAllMarkers() 
		{
			int index = 0;
			int nReqCluster = 1;

			m_bDetecting = false;
			m_regionFull = m_gx.Clip;
			if (panes == null)
				SetClipRegion(new Rectangle(m_rcChart.X, m_rcChart.Y, m_rcChart.Width, m_rcChart.Height));

			while (m_nValues != 0) 
			{
				BeginLoop();
				SelectObjects(true);

				PaintCurrentMarker(out index, out nReqCluster); // .. paint marker...

				EndLoop(index, nReqCluster);
			}

			m_gx.Clip = m_regionFull;

			if (m_regionFull != null)
				m_regionFull.Dispose();

			m_regionClip.Dispose();
			m_regionClip = null;
			m_regionFull = null;
			m_px3D.SelectMarker(m_gx, -1, -1);
		}

		/// <summary>
		/// Paints the element at the cursor. It first works out whether the value lies outside the
		/// axis range, then finds where a bar or connecting segment crosses the plot edge, then
		/// paints at those crossing points and at the point itself. Point labels are drawn for
		/// unconnected galleries, and the paint events are raised when PaintOverride is set.
		/// </summary>
		internal void PaintCurrentMarker(out int iChg, out int nReqCluster) 
		{
			int xy;
			int z;
			Outside nOut = Outside.None;
			double dxValue, dTemp;
			IntPoint[] pSkyLine = new IntPoint[3];
			int nSkyLineCnt = 0;

			m_px3D.SelectMarker(m_gx, m_nCurSer, m_nCurVal);

			bool bHidden = chart.abp.IsHiddenValue(m_nIndex);

			// When log get to MinDouble = 0.0
			double fMinDouble = 0;
			// Normalized percent values get a small tolerance so that a stack adding up to exactly
			// the axis limit is not treated as outside it.
			fMinDouble = (m_nAccumulate & ACCUMFLAG.ACUM_ALL_SERIES) != 0 ? 0.0001 : 0.0;

			if (!bHidden) 
			{
				// This value it is clipped?
				if (m_dValue + fMinDouble < m_dMin)
					nOut |= (m_dFactor < 0) ? Outside.Max : Outside.Min;
				if (m_dValue > m_dMax + fMinDouble)
					nOut |= (m_dFactor < 0) ? Outside.Min : Outside.Max;

				if (m_scaleInfo.m_bUseXData) 
				{
					dxValue = chart.abp.XValues2[m_nIndex];
					if (dxValue < m_dxMin)
						nOut |= chart.adb.pixelFactor < 0 ? Outside.XMax : Outside.XMin;
					if (dxValue > m_dxMax)
						nOut |= chart.adb.pixelFactor < 0 ? Outside.XMin : Outside.XMax;
				}

				// Clipping runs from the previous point's pixels to this point's against the plot
				// pixel range. The previous-to-current segment is clipped as a connector only for
				// unstacked, non-area connected series that have a previous point and whose
				// previous point was not hidden.
				if ((m_dwTypeProp & GalleryProp.DisableSilhoutteBars) == 0) 
				{

					RECT rect0 = new RECT(m_xyXMin, m_xyMin, m_xyXMax, m_xyMax);
					RECT rect1 = new RECT(m_xyLastIndex, m_xyLastValue, m_xyIndex, m_xyValue);
					bool fConnector = m_bConnected && m_nCurVal != m_nFirstVal && m_attributesThis.m_nStacked == Stacked.None && !m_scaleInfo.m_bMultiStacked && (m_dwTypeProp & GalleryProp.AreaVisual) == 0 && m_nOldHidden < 2;
					ClipMarkerPolyline(ref rect0, ref rect1, m_scaleInfo.m_iXsig, m_scaleInfo.m_iSig, fConnector, m_scaleInfo.m_bUseXData, nOut, m_nClipped, ref pSkyLine, ref nSkyLineCnt);
				}
			}

			// The unclipped pixels are saved here; they become the next point's start and are
			// restored into m_xyIndex and m_xyValue once the clipped painting is done.
			m_xyLastValue = m_xyValue;
			m_xyLastIndex = m_xyIndex;
			m_nOldClipped = m_nClipped;

			// swap to value start point to handle graph's starting lines
			int nFirstVal = m_nFirstVal;

			// Check first point to handle graph's starting lines only
			if (nSkyLineCnt > 1) 
			{
				dTemp = m_dValue;
				m_dValue = double.MaxValue; // Avoid hiding line in "bar stacked" values

				int nLastVal = m_nLastVal;
				m_nLastVal += m_nLastVal > m_nFirstVal ? 1 : -1;
				bool bPaint = m_bPaint;

				m_bPaint = m_bPaint && (m_nClipped & (Outside.XMin | Outside.XMax)) == 0;
				m_xyIndex = pSkyLine[0].X;
				m_xyValue = pSkyLine[0].Y;

				GetPointPos();
				PaintGalleryMarker(out xy, out z);

				m_nFirstVal += (m_nLastVal > m_nFirstVal ? -1 : +1);
				m_bPaint = bPaint;
				m_nOldClipped = Outside.Min;
				m_nOldHidden = m_nHidden;

				if (nSkyLineCnt > 2) 
				{
					m_nClipped = Outside.None;
					m_xyIndex = pSkyLine[1].X;
					m_xyValue = pSkyLine[1].Y;
					GetPointPos();
					PaintGalleryMarker(out xy, out z);
				}

				m_dValue = dTemp;
				m_nLastVal = nLastVal;
			}

			// The element is painted at the last clipped point. When clipping gave no points while
			// the value is outside the range, the element is not painted at all.
			if (nSkyLineCnt != 0) 
			{
				m_xyIndex = pSkyLine[nSkyLineCnt - 1].X;
				m_xyValue = pSkyLine[nSkyLineCnt - 1].Y;
			} 
			else if (nOut != Outside.None && (m_dwTypeProp & GalleryProp.DisableSilhoutteBars) == 0)
			{
				m_bPaint = false;
			}

			m_nClipped = nOut;
			
			// *PAINT OVERRIDE POINT
			bool bPaintEvents = IsType(ChartType.PaintOverride) && !m_bDetecting && !bHidden;
			if (bPaintEvents)
			{
				PaintMarkerEventArgs pme = new PaintMarkerEventArgs(m_gx.Graphics, m_nCurSer, m_nCurVal, new Point(0,0));
				chart.OnPrePaintMarker(pme);
				
				if (pme.HandledFlag)
					m_bPaint = false;
			}

			// SIGSEGV CORRECTION: MUST BE CALLED ALWAYS!
			GetPointPos();			// get 3d coor. for marker

			PaintGalleryMarker(out iChg, out nReqCluster);

			m_nFirstVal = nFirstVal;
			m_nOldHidden = m_nHidden;
			m_xyIndex = m_xyLastIndex;
			m_xyValue = m_xyLastValue;

			// The label is placed at the projected point for the unclipped position restored
			// above.
			Point p2D = m_px3D.Proyect(ref m_p3DMarker);
			if (!m_bConnected && !bHidden) 
			{
				ShowPointLabel(ref p2D, false);
			}

			if (bPaintEvents)
				chart.OnPaintMarker(new PaintMarkerEventArgs(m_gx.Graphics, m_nCurSer, m_nCurVal, new Point(p2D.X, p2D.Y)));
		}

		/// <summary>
		/// Delegates the painting to the current gallery type, which reports through its out values
		/// how EndLoop should advance. Clearing m_bFirst tells later elements that they are not the
		/// first.
		/// </summary>
		internal void PaintGalleryMarker(out int iChg, out int iCluster) 
		{
			/* Special: paint gallery */
			m_attributesThis.m_pGalleryType.Paint(m_attributesThis.m_nGalleryIndex, this, out iChg, out iCluster);

			m_bFirst = false;
		}

		/// <summary>
		/// Draws the value label for the current point, or for the previous point when
		/// bDelayedLabel is set. Nothing is drawn while the relevant point is clipped, during
		/// detection, or when labels are off. The cursor is temporarily set back to the previous
		/// point and is always restored before returning.
		/// </summary>
		public override void ShowPointLabel(ref Point p2D, bool bDelayedLabel) 
		{
			if (!IsType(ChartType.Label) || (bDelayedLabel && m_nOldClipped != Outside.None || (!bDelayedLabel && m_nClipped != Outside.None || m_bDetecting)))
				return;

			if (!m_bConnected)
			{
				// Centered labels on double-Y galleries sit halfway between the marker and the
				// base line, along the value direction.
				if ((m_dwTypeProp & GalleryProp.DoubleY) != 0 && (m_attributesThis.m_wLabelAlign & DT.VCenter) != 0 && (m_attributesThis.m_wLabelAlign & DT.Center) != 0)
				{
					Point3D p3D = new Point3D();
					Point p;
					p3D.z = m_p3DMarker.z;
					if (m_scaleInfo.m_bHorizontal)
					{
						p3D.y = m_p3DMarker.y;
						p3D.x = m_xyZero;
						p = m_px3D.Proyect(ref p3D);
						p.X = (p2D.X + p.X) / 2;
					}
					else
					{
						p3D.x = m_p3DMarker.x;
						p3D.y = m_xyZero;
						p = m_px3D.Proyect(ref p3D);
						p.Y = (p2D.Y + p.Y) / 2;
					}
					p2D.X = p.X;
					p2D.Y = p.Y;
				}
			}

			int xLabel = m_xLabelOffset + m_xLabelUserOffset;
			int yLabel = m_yLabelOffset + m_yLabelUserOffset;

			int curVal = m_nCurVal;

			int nIndex;
			if (bDelayedLabel)
			{
				int nCurVal = m_nCurVal - m_xyIncre;
				nIndex = chart.abp.GetDataIndex(m_nCurSer, nCurVal);
				m_nCurVal = nCurVal;
			}
			else nIndex = m_nIndex;
			
			double dValue = chart.abp.Values2[nIndex];
			// Values equal to 1e108 get no label; the cursor is restored before returning.
			if (dValue == 1e108)
			{
				m_nCurVal = curVal;
				return;
			}
			
			// Negative values on a zero-based axis use a second label renderer whose alignment is
			// mirrored, so the label sits on the outer side of the bar. It is built once and
			// reused, and EndPaint disposes it.
			if (dValue < 0 && m_fZero == 0)
			{
				// invertimos el alineamiento del mensaje de datos
				if (m_udtLabelsInvert == null)
				{
					DT dt = m_wLabelAlign;
					int rotation = m_attributesThis.m_nLabelAngle*10;
					// The mirrored direction depends on orientation and rotation. Horizontal
					// unrotated labels, and vertical rotated ones, swap left and right; the other
					// cases swap top and bottom. Centered alignments are left as they are.
					if ((m_scaleInfo.m_bHorizontal && (rotation == 0)) || (!m_scaleInfo.m_bHorizontal && (rotation != 0)))
					{
						if ((m_wLabelAlign & DT.Center)== 0)
						{
							dt &= ~(DT.Left|DT.Center|DT.Right);
							if ((m_wLabelAlign & DT.Right) != 0)
							{
								dt |= DT.Left;
							}
							else
							{
								dt |= DT.Right;
							}
						}
					}
					else // (!horizontal && rotation==0) || (horizontal && rotation != 0)
					{
						if ((m_attributesThis.m_wLabelAlign & DT.VCenter)== 0)
						{
							dt &= ~(DT.Top|DT.VCenter|DT.Bottom);
							if ((m_wLabelAlign & DT.Bottom) != 0)
							{
								dt |= DT.Top;
							}
							else
							{
								dt |= DT.Bottom;
							}
						}
					}
					m_udtLabelsInvert = DrawText.FromDT(m_attributesThis.m_clrLabel, DT.WRP|DT.SINGLELINE|dt, rotation, rotation);
				}

				// On horizontal charts the horizontal offset is subtracted for negative values,
				// mirroring the offset along with the alignment.
				if (m_scaleInfo.m_bHorizontal)
				{
					p2D.Y += yLabel;
					p2D.X -= xLabel;
				}
				else
				{
					p2D.Y += yLabel;
					p2D.X += xLabel;
				}

				m_attributesThis.m_axis.ShowPointLabel(this, dValue, ref p2D, m_udtLabelsInvert);
			}
			else
			{
				p2D.Y += yLabel;
				p2D.X += xLabel;

				m_attributesThis.m_axis.ShowPointLabel(this, dValue, ref p2D, m_udtLabels);
			}
			m_nCurVal = curVal;
		}

		/// <summary>
		/// Returns the pixel position along the X axis for a point, and the axis value it used
		/// through dataValue. X data is used when the flag is set; otherwise the point index is
		/// offset by the axis minimum. XMid galleries add 0.5, so point 3 with minimum 0 maps to
		/// 3.5.
		/// </summary>
		public override int GetMarkerPos(int dataIndex, int series, int point, out double dataValue) 
		{
			Axis axisX = chart.adb;
			if ((m_flags & PaintMarkFlags.UseXData) != 0)
			{
				dataValue = chart.abp.XValues2[dataIndex];
			}
			else 
			{
				// an inverted axis runs from scaledMin, its highest category, down to scaledMax: a
				// point's slot starts (on the left) at its higher edge
				if ((axisX.style & (AxisStyle.ReverseStack | AxisStyle.Inverted)) != 0)
				{
					dataValue = axisX.scaledMax + point + 1;
					if ((m_dwTypeProp & GalleryProp.XMid) != 0)
						dataValue = dataValue - 0.5;
				}
				else
				{
					dataValue = point + axisX.scaledMin;
					if ((m_dwTypeProp & GalleryProp.XMid) != 0)
						dataValue = dataValue + 0.5;
				}
			}

			return axisX.ValueToPixel(dataValue);
		}

		/// <summary>
		/// Finds where the segment from the previous point (left, top) to this point (right,
		/// bottom) leaves the plot rectangle r0, and fills pInfo with those crossing points
		/// followed by the end point, all clamped into r0. Coordinates are multiplied by the axis
		/// signs first so that smaller is always toward the minimum, and multiplied back at the
		/// end.
		/// </summary>
		internal void ClipMarkerPolyline(ref RECT r0, ref RECT r1, int iXsig, int iYsig, bool bConnector, bool bNoEqX, Outside nOut, Outside nOldClipped, ref IntPoint[] pInfo, ref int nInfoCnt) 
		{
			r0.left *= iXsig;
			r0.top *= iYsig;
			r0.right *= iXsig;
			r0.bottom *= iYsig;

			r1.left *= iXsig;
			r1.top *= iYsig;
			r1.right *= iXsig;
			r1.bottom *= iYsig;

			// For connectors there is nothing to cut when both points are off the same X side, or
			// when the clipping state did not change and neither point is off the value range. The
			// early return also skips adding the end point, so nInfoCnt stays 0 and
			// PaintCurrentMarker paints nothing for a point outside the range.
			if (bConnector) 
			{
				Outside nBoth = nOut | nOldClipped;
				if ((nBoth & (Outside.XMin | Outside.XMax)) != 0 && (nOut & (Outside.XMin | Outside.XMax)) == (nOldClipped & (Outside.XMin | Outside.XMax)))
					return;

				if (nOut == nOldClipped && (nBoth & (Outside.Min | Outside.Max)) == 0)
					return;

				int ymin = Math.Min(r1.top, r1.bottom);
				int ymax = Math.Max(r1.top, r1.bottom);
				RECT rect2 = new RECT();
				rect2.left = Math.Max(r0.left, Math.Min(r1.left, r1.right));
				rect2.top = Math.Max(r0.top, ymin);
				rect2.right = Math.Min(r0.right, Math.Max(r1.left, r1.right)) + 1;
				rect2.bottom = Math.Min(r0.bottom, ymax) + 1;

				if (!rect2.IsEmpty()) 
				{
					if ((nBoth & Outside.Min) != 0) 
					{
						ClipSkylineY(ref r1, ref rect2, ref pInfo, ref nInfoCnt, r0.top);
					}
					if ((nBoth & Outside.Max) != 0) 
					{
						ClipSkylineY(ref r1, ref rect2, ref pInfo, ref nInfoCnt, r0.bottom);
					}
				}
				
				// With X data the segment can also leave through the left or right edge. The full
				// vertical span is restored before those crossings are looked for.
				if (bNoEqX) {
					if ((nBoth & (Outside.Min | Outside.Max)) != 0) 
					{
						rect2.top = ymin;
						rect2.bottom = ymax + 1;
					}
					if ((nBoth & Outside.XMin) != 0) 
					{
						ClipSkylineX(ref r1, ref rect2, ref pInfo, ref nInfoCnt, r0.left);
					}
					if ((nBoth & Outside.XMax) != 0) 
					{
						ClipSkylineX(ref r1, ref rect2, ref pInfo, ref nInfoCnt, r0.right);
					}
				}
			}
			// Two crossings are put in order, the one nearer the segment's start first.
			if (nInfoCnt == 2 && Math.Abs(pInfo[0].X - r1.left) > Math.Abs(pInfo[1].X - r1.left)) 
			{
				DrawingUtils.SwapInts(ref pInfo[0].X, ref pInfo[1].X);
				DrawingUtils.SwapInts(ref pInfo[0].Y, ref pInfo[1].Y);
			}

			// Compute pSkyLine from points info
			pInfo[nInfoCnt].X = r1.right;
			pInfo[nInfoCnt].Y = r1.bottom;
			nInfoCnt++;

			for (int i = 0; i < nInfoCnt; i++) 
			{ // protect points
				if (pInfo[i].X < r0.left)
					pInfo[i].X = r0.left;
				else if (pInfo[i].X > r0.right)
					pInfo[i].X = r0.right;

				if (pInfo[i].Y < r0.top)
					pInfo[i].Y = r0.top;
				else if (pInfo[i].Y > r0.bottom)
					pInfo[i].Y = r0.bottom;

				pInfo[i].X *= iXsig;
				pInfo[i].Y *= iYsig;
			}
		}

		/// <summary>
		/// Fills the marker's 3D x and y from the index and value pixels; horizontal charts swap
		/// them because values then run along x.
		/// </summary>
		public override void GetPointPos() 
		{
			if (m_scaleInfo.m_bHorizontal) 
			{
				m_p3DMarker.x = m_xyValue;
				m_p3DMarker.y = m_xyIndex;
			} 
			else 
			{
				m_p3DMarker.x = m_xyIndex;
				m_p3DMarker.y = m_xyValue;
			}
		}

		/// <summary>
		/// Sets m_dValue for the current point. Without accumulation it is the raw value. With
		/// accumulation, positive and negative values build separate stacks: for example, 3, -2 and
		/// 4 in one category give 3, -2 and then 7.
		/// </summary>
		void ComputeMarkerValue() 
		{
			if (m_nAccumulate == ACCUMFLAG.NONE) 
			{
				m_dValue = chart.abp.Values2[m_nIndex];
			}
			else
			{
				m_dMarkerValue = chart.abp.NoHiddenValue(m_nIndex);
				if ((m_dwTypeProp & GalleryProp.AbsoluteValues) != 0)
				   m_dMarkerValue = Math.Abs(m_dMarkerValue);

				// For percent stacking each value is divided by the category total, so the stack
				// tops out at 1.
				if ((m_nAccumulate & ACCUMFLAG.ACUM_ALL_SERIES) != 0 && m_dTotalValue != 0)
					m_dMarkerValue /= m_dTotalValue; // normalize

				// when a value is > 0, add to the positive stacked value, else add to the negative stack
				if (m_dMarkerValue < 0) 
				{
					m_dAcumMin += m_dMarkerValue;
					m_dValue = m_dAcumMin;
				}
				else
				{
					m_dAcumMax += m_dMarkerValue;
					m_dValue = m_dAcumMax;
				}
			}
		}

		/// <summary>
		/// Chooses X-data placement for the gallery about to paint. No3D galleries in a 3D chart
		/// swap in a default renderer and clear Z on the current attributes; RestorePerspective
		/// must follow the paint to undo both.
		/// </summary>
		internal void SaveAndResetPerspective() 
		{
			savedPerspective = null;

			if ((chart.abp.XValues2.HasData) && ((m_dwTypeProp & GalleryProp.XData) != 0)) 
			{
				m_flags |= PaintMarkFlags.UseXData;
			}
			else
				m_flags &= ~PaintMarkFlags.UseXData;

			if ((m_dwTypeProp & GalleryProp.No3D) != 0 && IsType(ChartType.Z))
			{
				savedPerspective = m_px3D;
				m_px3D = Chart3DRenderer.CreateDefault();
				m_attributesThis.m_dwTypeMask &= ~ChartType.Z;
			}
		}

		internal void RestorePerspective() 
		{
			if (savedPerspective != null)
			{
				m_attributesThis.m_dwTypeMask |= ChartType.Z;
				m_px3D = savedPerspective;
			}
		}

		/// <summary>
		/// Paints the gallery into legend cells. When several series or galleries are visible, each
		/// series that is not exempt gets its own cell in a grid and its label is drawn in the
		/// strip above the cell. Otherwise the whole series range is painted once into the full
		/// chart rectangle.
		/// </summary>
		internal void PaintLabels(LabelList pLabel) 
		{
			if (m_scaleInfo.m_nVisibleSeries == 0)
				return;

			int iChg, iCluster;
			Color labelColor;
			if (IsTypeEx(ChartTypeEx.Legend))
				labelColor = Color.Black;
			else
				labelColor = m_scaleInfo.GetElementColor(ElementColor.LegLabels, Color.Empty);

			DrawText udtLabel = new DrawText(labelColor, StringAlignment.Center, StringAlignment.Center);

			if (m_scaleInfo.m_nVisibleSeries > 1 && ((m_scaleInfo.m_dwTypeProp & GalleryProp.MultiInstance) != 0 || IsMulti(MultiFlag.Multiple))) 
			{
				int numOfX = ComputeGridColumns();
				m_nCurSer = m_scaleInfo.m_nFirstSer;
				int nCurSer = 0;
				// The first and last series are narrowed to the one being drawn, and the walk
				// skips ahead by that gallery's series count.
				while (m_nCurSer <= m_scaleInfo.m_nLastSer) 
				{
					m_nFirstSer = m_nLastSer = m_nCurSer; // Select a series
					SelectSeries(m_nCurSer);

					if (!IsType(ChartType.Exemption)) 
					{
						int nReservedByOtherSeries = SetCellRect(numOfX, nCurSer, m_attributesThis.m_nVolume);
						SaveAndResetPerspective();

						PaintGalleryMarker(out iChg, out iCluster);
						RestorePerspective();

						if (pLabel != null && pLabel.Count != 0) 
						{
							string text = pLabel[m_nCurSer];
							// The strip above the cell is as tall as the vertical inset that
							// SetCellRect returned.
							Rectangle rect = new Rectangle(m_rcChart.X, m_rcChart.Y - nReservedByOtherSeries, m_rcChart.Width, nReservedByOtherSeries);

							m_gx.CurrentObject = null;
							udtLabel.DrawString(m_gx, m_fontLabels, text, ref rect);
						}
						nCurSer++;
					}
					m_nCurSer += m_attributesThis.GetReqSeries();
				}
			} 
			else 
			{
				m_nCurSer = m_nFirstSer = m_scaleInfo.m_nFirstSer;
				m_nLastSer = m_scaleInfo.m_nLastSer;

				SetCellRect(1, -1, 100);
				SelectSeries(m_nCurSer);
				SaveAndResetPerspective();

				PaintGalleryMarker(out iChg, out iCluster); // do paint
				RestorePerspective();
			}

			// Clears the renderer's marker selection once the legend painting is done.
			m_px3D.SelectMarker(m_gx, -1, -1);
			udtLabel.Dispose();
		}

		/// <summary>
		/// Picks a column count for the legend grid from the aspect ratio, then drops columns while
		/// the rows still hold every cell. For example, 5 cells on a 2:1 area give ceil(sqrt(10)) =
		/// 4 columns and 2 rows; 2 x 3 = 6 &gt;= 5 allows 3 columns, and 2 x 2 = 4 does not, so the
		/// result is 3.
		/// </summary>
		internal int ComputeGridColumns() 
		{
			double aspect = (double) m_scaleInfo.m_rcChart.Width / (double) m_scaleInfo.m_rcChart.Height;
			int rows = m_scaleInfo.m_nVisibleSeries - m_scaleInfo.m_nDepth + 1;
			int cols = (int) Math.Ceiling(Math.Sqrt(rows * aspect));
			int nRows = (rows + cols - 1) / cols;

			// Adjust columns to maximize number of bars
			while (((nRows) * (cols - 1)) >= rows)
				--cols;

			return cols;
		}

		/// <summary>
		/// Sets m_rcChart to the grid cell for a cluster index, or to the whole chart with a
		/// negative index. It then sizes the depth for 3D, selects the view and reloads the axis
		/// range, and returns the vertical inset of the cell.
		/// </summary>
		internal int SetCellRect(int numOfX, int cluster, int bar) 
		{
			int width, height, nCol, nRow, nRows, maxLegendWidth, activeLegendHeight;
			RECT rect;

			int rows = m_scaleInfo.m_nVisibleSeries - m_scaleInfo.m_nDepth + 1;
			if (cluster >= 0) 
			{
				nRows = (rows + numOfX - 1) / numOfX;
				// Cell indexes past the grid are clamped to the last cell.
				if (cluster >= numOfX * nRows)
					cluster = numOfX * nRows - 1;

				width = m_scaleInfo.m_rcChart.Width;
				height = m_scaleInfo.m_rcChart.Height;

				nCol = cluster % numOfX;
				nRow = cluster / numOfX;

				// Each cell is shrunk by (100 - bar) / 200 of its size on each side. For example,
				// width 600, 3 columns and bar 80 give an inset of 600 x 20 / 600 = 20 pixels per
				// side.
				maxLegendWidth = DrawingUtils.MultiplyDivide(width, 100 - bar, 200 * numOfX);
				activeLegendHeight = DrawingUtils.MultiplyDivide(height, 100 - bar, 200 * nRows);

				rect = new RECT(m_scaleInfo.m_rcChart.left + DrawingUtils.MultiplyDivide(width, nCol, numOfX), m_scaleInfo.m_rcChart.top + DrawingUtils.MultiplyDivide(height, nRow, nRows), m_scaleInfo.m_rcChart.left + DrawingUtils.MultiplyDivide(width, nCol + 1, numOfX), m_scaleInfo.m_rcChart.top + DrawingUtils.MultiplyDivide(height, nRow + 1, nRows));

				m_rcChart = (Rectangle)rect;
				m_rcChart.Inflate(-maxLegendWidth, -activeLegendHeight);
			} 
			else 
			{
				rect = m_scaleInfo.m_rcControl;
				m_rcChart = (Rectangle)m_scaleInfo.m_rcChart;
				activeLegendHeight = 0;
			}

			if (IsType(ChartType.Z)) 
			{
				// With 3D view the depth is a percentage of the cell width. For example, width 300
				// and depth 20 give 60.
				if (m_px3D.Show3DView) 
				{
					m_scaleInfo.m_zMax = (int)DrawingUtils.Identity(DrawingUtils.MultiplyDivide(m_rcChart.Width, m_nDepthVal, 100));
				} 
				else 
				{
					// Use the same algorithms as 3d silhouette
					double f = m_nDepthVal * 0.7071 / 100;
					int im = m_rcChart.Width;
					m_scaleInfo.m_zMax = (int)DrawingUtils.Identity(DrawingUtils.MultiplyDivide(im - (int) ((im + f) / (1 + f)), m_nDepthVal, 100));
				}
				RECT b = new RECT(m_rcChart.Left, m_rcChart.Top, m_rcChart.Right, m_rcChart.Bottom);
				m_px3D.SelectView(ref rect, ref b, 0, m_scaleInfo.m_zMax);
			} 
			else 
				m_scaleInfo.m_zMax = 0;

			m_attributesThis.m_axis.GetMinMax(out m_dMin, out m_dMax, true);

			return activeLegendHeight;
		}

		/// <summary>
		/// Prepares a percentage label: a reusable builder, a fixed-point format with the value
		/// axis's decimals, and the X axis labels. With labels on it also measures the text for the
		/// point given by the list's avd member at 100%, and restores the cursor afterwards.
		/// </summary>
		public override void InitPercentageLabel(out PercLabelInfo percLabel)
		{
			percLabel = new PercLabelInfo();
			percLabel.m_sb = new StringBuilder(128);
			percLabel.m_sFormat = "f" + m_axis.GetValueFormat(true).Decimals;

			// We use the X axis because we need the labels associated to the series
			IAxisBase x = chart.adb;

			percLabel.m_pLabel = (LabelList)x.GetILabelList(out percLabel.m_nLabelCount);

			UpdateLabelFont(true);
			if (IsType(ChartType.Label))
			{
				bool fVert;
				percLabel.m_pLabel.GetTextExtent(m_gx, m_fontLabels, false, out fVert);

				// Temporarily replace m_nCurVal with dummy to compute label extent
				int nTmp = m_nCurVal;
				if (percLabel.m_pLabel != null)
				{
					try
					{
						LabelList list = (LabelList)percLabel.m_pLabel;
						m_nCurVal = list.avd; // Just make sure we select the biggest label.
					}
					catch (InvalidCastException) { }
				}

				SizeF szf = m_gx.MeasureString(GetPercentageLabel(percLabel, 1.0), m_fontLabels);
				percLabel.m_szSizeLabel = new Size((int) szf.Width, (int) szf.Height);
				m_nCurVal = nTmp;
			}
		}

		/// <summary>
		/// Returns the label text for the current point. When chart.acg is set the text comes from
		/// GetInfoString; otherwise it is the X label followed, with labels on, by the value in
		/// brackets for ZValue and the share as a percent. For example, dRel 0.125 with format f1
		/// gives "12.5%".
		/// </summary>
		public override string GetPercentageLabel(PercLabelInfo percLabel, double dRel)
		{
			if (chart.acg != null)
			{
				return m_scaleInfo.GetInfoString(this, chart.acg, HitType.Point, m_nCurSer, m_nCurVal, GetInfoStringFlag.None, null);
			}
			else
			{
				StringBuilder sb = percLabel.m_sb;
				sb.Length = 0;
				sb.Append(percLabel.m_pLabel[m_nCurVal]);

				if (IsType(ChartType.Label))
				{
					if (sb.Length != 0)
						sb.Append(": ");
					if (IsType(ChartType.ZValue))
					{
						sb.Append(" (");
						sb.Append(m_attributesThis.m_axis.GetValueFormat(true).FormatNumber(m_dMarkerValue));
						sb.Append(") ");
					}
					dRel *= 100;
					sb.Append(dRel.ToString(percLabel.m_sFormat, m_cultureInfo));
					sb.Append("%");
				}
				return sb.ToString();
			}
		}

		/// <summary>
		/// Rebuilds the series attributes from a fresh clone of the base. They become current only
		/// when the collection reports settings for that series, and then the gallery properties
		/// are reloaded from them.
		/// </summary>
		internal void SelectSeriesAttributes(int nSeries) 
		{
			// Update series attributes
			if (chart.adg != null) 
			{
				seriesAttributes = baseAttributes.GetClone();
                
				if (chart.adg.N2(nSeries, seriesAttributes)) 
				{
					m_attributesThis = seriesAttributes;
					SetGalleryProps(m_attributesThis.m_dwTypeProp);
				}
			}

			if ((m_nAccumulate & ACCUMFLAG.TOTAL_SERIE) != 0) 
			{
				m_dAcumMin = m_dAcumMax = 0;
				m_dTotalSeries = chart.abp.MaxSeriesSum(m_nCurSer); // precalc total for the serie
			}
		}

		/// <summary>
		/// Loads the attributes for a series: palette colors unless MultipleColors is set,
		/// per-series settings, highlight, two-tone legend colors and gallery properties. With
		/// panes it also swaps the cluster and side counters to the series' pane.
		/// </summary>
		internal void LoadSeriesState(int nSeries) 
		{
			bool bSeriesColors = !IsType(ChartType.MultipleColors);
			bool bHighlight = false;

			if ((m_modeHighlight & HighlightModes.ModeCluster) != 0) 
				bHighlight = IsHighlighted(nSeries, m_nCurVal, false);

			if (chart.adg != null)
			{
				seriesAttributes = baseAttributes.GetClone();
				if (bSeriesColors) 
				{
					SeriesAttributesCollection attributes = chart.adg;
					// When the collection has entries, the palette index comes from that series'
					// own index rather than from its position.
					int idx = nSeries;
					if (attributes.Count > 0)
					{
						SeriesAttributes sAttr;
						sAttr = attributes.N5(nSeries);
						idx = sAttr.SeriesIndex;
					}

					ApplySeriesColors(seriesAttributes, idx);
				}

				chart.adg.N2(nSeries, seriesAttributes);

				// Per-series marker sizes are scaled to printer units for each load, because the
				// clone starts from the base size.
				seriesAttributes.m_nMarkerSize = (short)ScaleToPrinter(seriesAttributes.m_nMarkerSize);
				if ((seriesAttributes.m_dwTypeProp & GalleryProp.SupportStacked) == 0)
					seriesAttributes.m_nStacked = Stacked.None;
				highlightActive = bHighlight;
			} 
			else 
			{
				if ((m_modeHighlight & HighlightModes.ModeCluster) != 0) 
				{
					// Without per-series settings the attributes are only re-cloned when this
					// series or the previous one was highlighted, so highlight changes do not
					// carry over to the next series.
					if (bHighlight || highlightActive)
					{
						seriesAttributes = baseAttributes.GetClone();
						highlightActive = bHighlight;
					}
				}

				if (bSeriesColors) 
				{
					ApplySeriesColors(seriesAttributes, nSeries);
				}
			}

			if (bHighlight && (m_flags & PaintMarkFlags.Attrs) == 0) 
			{
					m_highlightManager.SolveHighlight(seriesAttributes);
			}
			ApplyTwoToneColors(seriesAttributes);

			// In cluster-highlight mode the series attributes are used directly. Other highlight
			// modes work on a clone so that point-level changes do not alter the series set.
			if (m_modeHighlight != HighlightModes.ModeNone)
			{
				if ((m_modeHighlight & HighlightModes.ModeCluster) != 0)
					m_attributesThis = seriesAttributes;
				else
					m_attributesThis = seriesAttributes.GetClone();
			}
			else
				m_attributesThis = seriesAttributes;
			m_attributesThis.m_nSeries = nSeries;
			SetGalleryProps(m_attributesThis.m_dwTypeProp);
			m_axis = m_attributesThis.m_axis;

			// Update positions
			if (panes != null) 
			{
				// The counters of the pane being left are stored back into it before another
				// pane's counters are loaded.
				if (currentPane != null)
				{
					currentPane.LeftSpan = m_nSide;
					currentPane.RightSpan = m_nCluster;
				}

				// The axis's pane number is wrapped onto the panes that exist; for example, pane 5
				// with 2 panes uses pane 1.
				Pane pane = panes[m_axis.Pane%paneCount];
				if (pane != null && pane != currentPane) 
				{
					currentPane = pane;
					m_dAcumMin = m_dAcumMax = 0;
					m_nDepth = Math.Max(currentPane.HeaderSpan, 1);
					m_nSideBySide = Math.Max(currentPane.FooterSpan, 1);
					m_nSide = currentPane.LeftSpan;
					m_nCluster  = currentPane.RightSpan;

					m_xyMin = m_scaleInfo.m_xyMin + m_scaleInfo.m_iSig * currentPane.LeftInset;
					m_xyMax = m_scaleInfo.m_xyMax - m_scaleInfo.m_iSig * currentPane.RightInset;

					SetClipRegion(pane.Bounds);
				}
			}
		}

		/// <summary>
		/// Marks what the following drawing belongs to: the series' own object when the collection
		/// has one, otherwise a marker selection with -2 and the series index.
		/// </summary>
		internal void SelectSeriesObject(int nSeries) 
		{
			object obj = null;
			if (chart.adg != null)
				obj = chart.adg.N3(nSeries);

			if (obj == null)
				m_px3D.SelectMarker(m_gx, -2, nSeries);
			else
				m_gx.CurrentObject = obj;
		}

		/// <summary>
		/// Same as SelectSeriesObject for a point, using -3 and the mapped point index when no
		/// per-point object exists.
		/// </summary>
		internal void SelectPointObject(int nPoint) 
		{
			object obj = null;
			nPoint = m_data.GetValueIndex(nPoint);

			if (chart.adh != null)
				obj = chart.adh.I0(-1, nPoint);

			if (obj == null)
				m_px3D.SelectMarker(m_gx, -3, nPoint);
			else
				m_gx.CurrentObject = obj;
		}

		/// <summary>
		/// Sets up the value scale for a series: the axis range and factor, the zero line that bars
		/// grow from, the marker shape, the depth slot and the label font.
		/// </summary>
		internal void InitSeriesScale(int nSeries) 
		{
			m_dwMultiMask |= MultiFlag.PatternModified | MultiFlag.ForeColorModified | MultiFlag.BorderModified;

			if (m_bAxis) 
			{
				m_axis.GetMinMax(out m_dMin, out m_dMax, true);
				m_dFactor = m_axis.Factor;

				// Get m_fZero. Can be max or min when log scale.
				double a = m_axis.Min;
				double b = m_axis.Max;
				if (a > b)
					DrawingUtils.SwapDoubles(ref a, ref b);

				// A fixed axis range that includes zero uses zero as the base when the visible
				// range also spans it, or else the visible end nearest zero. For example, a
				// visible range of 5 to 50 gives a base of 5. Other axes use the visible minimum.
				if ((m_axis.Style & AxisStyle.Fixed) != 0 && a <= 0 && b >= 0) 
				{
					if (m_dMin <= 0 && m_dMax >= 0)
						m_fZero = 0;
					else if (m_dMax < 0)
						m_fZero = m_dMax;
					else
						m_fZero = m_dMin;
				} 
				else 
				{
					m_fZero = m_dMin;
				}
			}

			if ((m_dwTypeProp & GalleryProp.Marker) == 0)
				m_attributesThis.m_nMarkerShape = MarkerShape.None;
			else if (!IsMulti(MultiFlag.Marker))
				m_attributesThis.m_nMarkerShape = chart.ade.m_nMarkerShape;

			if (IsMulti(MultiFlag.Multiple))
				m_bFirst = true;

			// For example, m_zMax 90 and depth 3 give a slot of 30, and with volume 80 a bar depth
			// of 24. A single cluster uses the whole depth.
			m_zDist = m_scaleInfo.m_zMax / m_nDepth;
			if (m_nDepth > 1)
				m_zWidth = (m_zDist * m_attributesThis.m_nVolume) / 100;
			else
				m_zWidth = m_zDist;

			if (chart.adh == null)
			{
				UpdateLabelFont(false);
			}
		}

		/// <summary>
		/// Loads a series' attributes and then its scale; the scale reads the axis and gallery
		/// properties that the load sets.
		/// </summary>
		public override void SelectSeries(int nSeries) 
		{
			LoadSeriesState(nSeries);
			InitSeriesScale(nSeries);
		}

		/// <summary>
		/// Selects the attributes for one point. It applies per-point palette colors, per-point
		/// settings from chart.adh, highlight and dimming, and refreshes the label colors. It
		/// returns true when the point's attributes differ from the series' attributes.
		/// </summary>
		public override bool SelectPoint(int nSeries, int nPoint, bool bNext)
		{
			nPoint = m_data.GetValueIndex(nPoint);

			bool bPoint;
			if ((m_dwTypeProp & GalleryProp.MultiInstance) == 0)
				bPoint = IsType(ChartType.MultipleColors);
			else
				bPoint = true;

			// to avoid Highlight code processing if not needed
			bool bHighlight = false; 
			bool bIsHighlighted = ((m_modeHighlight & (HighlightModes.ModePoint | HighlightModes.ModeSerie)) != 0);

			if (bIsHighlighted) 
				bHighlight = IsHighlighted(nSeries, nPoint, bNext);

			// Per-point colors apply to multi-instance galleries and to charts with
			// MultipleColors. Under point or series highlighting, a non-highlighted point without
			// per-point settings gets the colors on the current attributes instead of the series
			// ones.
			if (bPoint) 
			{
				AttributesBase attrs = seriesAttributes;

				if (chart.adh == null && (m_modeHighlight & (HighlightModes.ModePoint | HighlightModes.ModeSerie)) != 0 && !bHighlight)
					attrs = m_attributesThis;

				ApplySeriesColors(attrs, m_nCurVal);
				m_dwMultiMask |= MultiFlag.PatternModified | MultiFlag.ForeColorModified | MultiFlag.BorderModified;
			}

			bool fRet = false;
			if (chart.adh != null) 
			{
				m_attributesThis = seriesAttributes.GetClone();
				// The border is rebuilt when the per-point settings change the NoBorder or Data
				// type bits.
				if (chart.adh.HZ(nSeries, nPoint, m_attributesThis) && ((m_attributesThis.m_dwTypeMask ^ seriesAttributes.m_dwTypeMask) & (ChartType.NoBorder | ChartType.Data)) != 0) 
				{
					m_dwMultiMask |= MultiFlag.BorderModified;
				}

				if (bIsHighlighted)
				{
					if (bHighlight) 
					{
						if ((m_flags & PaintMarkFlags.Attrs) == 0) 
							m_highlightManager.SolveHighlight(m_attributesThis); 

						m_dwMultiMask |= MultiFlag.BorderModified;
					}
				}

				UpdateLabelFont(false);
				fRet = true;
			}
			else if (bIsHighlighted)
			{
				// As in LoadSeriesState, the attributes are re-cloned when this point or the
				// previous one is highlighted, so highlighting does not stick to later points.
				if (bHighlight || highlightActive)
				{
					m_attributesThis = seriesAttributes.GetClone();
					highlightActive = bHighlight;
					m_dwMultiMask |= MultiFlag.BorderModified;

					if (bHighlight && (m_flags & PaintMarkFlags.Attrs) == 0)
					{
						m_highlightManager.SolveHighlight(m_attributesThis);
					}

					UpdateLabelFont(false);
					fRet = true;
				}
			}

			m_attributesThis.m_nPoint = nPoint; 

			if (m_modeHighlight != HighlightModes.ModeNone)
			{
				if ((m_modeHighlight & HighlightModes.ModeDimNonHighlight) != 0)
					fRet |= DimNonHighlighted(nSeries, nPoint, bNext);
				if ((m_attributesThis.m_dwTypeMask & ChartType.Label) != 0)
				{
					if (m_udtLabels != null)
						m_udtLabels.Color = m_attributesThis.m_clrLabel;
					if (m_udtLabelsInvert != null)
						m_udtLabelsInvert.Color = m_attributesThis.m_clrLabel;
				}
			}

			ApplyTwoToneColors(m_attributesThis);

			return fRet;
		}
		
		/// <summary>
		/// Builds the label font, alignment, offsets and renderer for the current attributes.
		/// During detection it does nothing unless fLabels is set. The work is redone only when no
		/// font exists yet or the label font, angle, color or alignment differ per series.
		/// </summary>
		internal void UpdateLabelFont(bool fLabels) 
		{
			if (m_bDetecting && !fLabels)
				return;
			
			m_attributesThis.m_clrLabel = m_scaleInfo.GetElementColor(ElementColor.SerieLabels, m_attributesThis.m_clrLabel);

			if (fLabels || IsType(ChartType.Label) || (m_dwTypeProp & GalleryProp.GalleryText) != 0)
			{
				if (m_fontLabels == null || IsMulti(MultiFlag.LabelsFontModified | MultiFlag.LabelsAngleModified | MultiFlag.LabelColorModified | MultiFlag.LabelAlignModified)) 
				{
					// compute stuff for label
					int labelAngle = m_attributesThis.m_nLabelAngle * 10;
					m_fontLabels = chart.ES(m_attributesThis.m_fontLabel);
					
					DT wLabelAlign = m_attributesThis.m_wLabelAlign;
					m_cyLabel = (int) m_gx.GetFontHeight(m_fontLabels);
					int nLabelSize = m_cyLabel;

					// Stacked charts move labels inward: Bottom is dropped, Top becomes Bottom,
					// and the label height is negated.
					if (baseAttributes.m_nStacked != Stacked.None)
					{
						// If stacked, change position of label
						if ((wLabelAlign & DT.Bottom) != 0)
							wLabelAlign &= ~DT.Bottom;
						else if ((wLabelAlign & DT.Top) != 0)
						{
							wLabelAlign |= DT.Bottom;
							wLabelAlign &= ~DT.Top;
						}
						m_cyLabel = -(m_cyLabel);
					}

					// On horizontal charts the alignment is turned a quarter: Center becomes
					// VCenter and Right becomes Top, with anything else Bottom; VCenter becomes
					// Center and Bottom becomes Left, with anything else Right.
					if (m_scaleInfo.m_bHorizontal)
					{
						DT rot = wLabelAlign;
						// Map horizontal alignment to vertical
						wLabelAlign &= ~(DT.Left | DT.Center | DT.Right | DT.Top | DT.VCenter | DT.Bottom);
						if ((rot & DT.Center) != 0)
							wLabelAlign |= DT.VCenter;
						else if ((rot & DT.Right) != 0)
							wLabelAlign |= DT.Top;
						else
							wLabelAlign |= DT.Bottom;

						// Map vertical alignment to horizontal
						if ((rot & DT.VCenter) != 0)
							wLabelAlign |= DT.Center;
						else if ((rot & DT.Bottom) != 0)
							wLabelAlign |= DT.Left;
						else
							wLabelAlign |= DT.Right;
					}
			
					// Vertically centered labels are drawn from the top, shifted back by half the
					// font height along the rotation. For example, a height of 14 gives a y offset
					// of -7 at 0 degrees and an x offset of about -7 at 90.
					if ((wLabelAlign & DT.VCenter) != 0)
					{
						wLabelAlign = (wLabelAlign & ~(DT.Top | DT.VCenter | DT.Bottom)) | DT.Top;
						if (labelAngle != 0)
						{
							double angle = DrawingUtils.DegreesToRadians(labelAngle / 10.0);
							m_yLabelOffset = -(int) (Math.Cos(angle)*nLabelSize/2.0);
							m_xLabelOffset = -(int) (Math.Sin(angle)*nLabelSize/2.0);
						}
						else
						{
							m_yLabelOffset = -nLabelSize/2;
							m_xLabelOffset = 0;
						}
					}
					else
					{
						m_yLabelOffset = m_xLabelOffset = 0;
					}

					// test if user has defined an offset.
					if (m_scaleInfo.m_bHorizontal)
					{ 	// homologize the offset, so user can follow screen orientation
						m_xLabelUserOffset = chart.acq;
						m_yLabelUserOffset = (-chart.acp);
					}
					else
					{
						m_xLabelUserOffset = chart.acp;
						m_yLabelUserOffset = (-chart.acq);
					}
					
					m_udtLabels = DrawText.FromDT(m_attributesThis.m_clrLabel, DT.WRP|DT.SINGLELINE|wLabelAlign,labelAngle,labelAngle);
					m_wLabelAlign = wLabelAlign;
				}
			}
		}

		/// <summary>
		/// Gives the attributes the palette color at nIndex, pattern nIndex and a darker back color
		/// derived from that fore color.
		/// </summary>
		public void ApplySeriesColors(AttributesBase pDD, int nIndex) 
		{

			pDD.m_nPattern = (short)nIndex;
			pDD.m_clrFore = m_scaleInfo.GetSeriesColor(nIndex);
			pDD.m_clrBack = DrawingUtils.GetBorderEffectColor(BorderEffect.Dark, pDD.m_clrFore);
		}

		/// <summary>
		/// In legend mode colors become black on white with the WhiteOut scheme, so legend and
		/// detection drawing are monochrome.
		/// </summary>
		internal void ApplyTwoToneColors(AttributesBase pDD) 
		{
			if (IsTypeEx(ChartTypeEx.Legend))
			{
				pDD.m_clrBack = Color.White;
				pDD.m_clrFore = Color.Black;
				pDD.m_clrLabel = Color.Black;
				pDD.m_nScheme = Scheme.WhiteOut;
			}
		}

		/// <summary>
		/// Builds the fill brush and pens for the current attributes only when something that
		/// affects them changed, and records what changed in m_flags. Nothing is built during
		/// detection.
		/// </summary>
		public override void SelectObjects(bool trueChange) 
		{
			if (m_bDetecting)
				return;

			m_flags &= ~(PaintMarkFlags.FillStyleChanged | PaintMarkFlags.PenChanged);
			// The brush is rebuilt when fill, image or scheme differ per series, when a pattern
			// scheme's pattern index changed, or when the fore or back color changed from the last
			// ones used.
			if ((m_dwMultiMask & (MultiFlag.FillStyleModified | MultiFlag.ImageModified | MultiFlag.SchemeModified)) != 0 || 
				((m_attributesThis.m_nScheme == Scheme.Pattern || m_attributesThis.m_nScheme == Scheme.WhiteOut) && (m_dwMultiMask & MultiFlag.PatternModified) != 0 && lastPattern != m_attributesThis.m_nPattern) || 
				((m_dwMultiMask & (MultiFlag.ForeColorModified | MultiFlag.BackColorModified)) != 0 && (lastForeColor != m_attributesThis.m_clrFore || lastBackColor != m_attributesThis.m_clrBack)))
			{
				if (m_brushFill != null)
					m_brushFill.Dispose();
				Rectangle b = currentPane != null ? currentPane.GetInnerBounds() : m_rcChart;
				m_brushFill = CreateFillBrush(ref b, true);

				m_flags |= PaintMarkFlags.FillStyleChanged;
			}

			if ((m_dwMultiMask & (MultiFlag.MarkerShapeModified | MultiFlag.MarkerSizeModified | MultiFlag.BorderModified | MultiFlag.SchemeModified | MultiFlag.BorderEffectModified)) != 0 || ((m_dwMultiMask & MultiFlag.ForeColorModified) != 0 && lastForeColor != m_attributesThis.m_clrFore)) 
			{
				CreateMarkerPens();
				m_flags |= PaintMarkFlags.PenChanged;
			}

			lastForeColor = m_attributesThis.m_clrFore;
			lastBackColor = m_attributesThis.m_clrBack;
			lastPattern = m_attributesThis.m_nPattern;

			// Negative marker shapes are drawn as font characters, so a font is made at twice the
			// marker size plus one; for example, size 4 gives 9.
			if ((m_dwTypeProp & GalleryProp.Marker) != 0 && m_attributesThis.m_nMarkerShape < 0) 
			{
				if (IsMulti(MultiFlag.MarkerModified) || m_fontPoint == null) 
				{
					string font;
					FontStyle attr;

					if (chart.aby == null)
					{
						// Without a chart marker font, a fixed font name is used.
						font = "Wingdings";
						attr = FontStyle.Regular;
					}
					else
					{
						font = chart.aby.Name;
						attr = chart.aby.Style;
					}
					m_fontPoint = new Font(font, m_attributesThis.m_nMarkerSize * 2 + 1, attr);
				}
			}
		}
		
		/// <summary>
		/// Builds the border pen, and for marker galleries the marker pens. A transparent border
		/// pen is used when there are no lines and no borders. With the etched effect the top-left
		/// edge pen is white; otherwise both marker pens are the same object.
		/// </summary>
		void CreateMarkerPens() 
		{
			if (m_bDetecting)
				return;

			bool bLine = (m_dwTypeProp & GalleryProp.Line) != 0;
			m_bBorders = !IsType(ChartType.NoBorder);

			if (m_penBorder != null)
				m_penBorder.Dispose();

			if (bLine || m_bBorders) 
			{
				m_penBorder = CreateBorderLinePen(ref m_attributesThis.m_Border, bLine && IsType(ChartType.Data));
			}
			else 
			{
				//Reset the width of the line so the expand on axis view are not affected
				m_penBorder = new Pen(Color.Transparent);
			}

			if ((m_dwTypeProp & GalleryProp.Marker) != 0) 
			{
				if (m_penMarker == null || (m_dwMultiMask & MultiFlag.BorderModified) != 0 || m_attributesThis.m_nBorderEffect != BorderEffect.None || !m_bBorders) 
				{
					if (m_penMarker != null && !m_bDetecting)
						m_penMarker.Dispose();

					Color col = GetMarkerBorderColor(!m_bBorders);
					if (col.IsEmpty)
						col = m_attributesThis.m_Border.Color;

					m_penMarker = DrawingUtils.CreatePen(col, m_attributesThis.m_Border.Width);
					if (m_attributesThis.m_nBorderEffect == BorderEffect.Etched)
						m_penMarkerLeft = Pens.White;
					else
						m_penMarkerLeft = m_penMarker;
				}
			}
		}

		/// <summary>
		/// Creates the fill brush for the current scheme and passes it to the renderer with the
		/// base color for 3D shading. Solid uses the fore color, Pattern hatches fore over back,
		/// WhiteOut hatches black over white, and Bilinear uses a gradient. Any other scheme gives
		/// a null brush.
		/// </summary>
		Brush CreateFillBrush(ref Rectangle b, bool fAuto) 
		{
			Brush ret;
			Color c1 = m_attributesThis.m_clrFore;
			Color c2 = m_attributesThis.m_clrBack;
			Color cb = c1;

			brushCount++;
			switch (m_attributesThis.m_nScheme) 
			{
				case Scheme.Solid:
					ret = new SolidBrush(c1);
					break;

				case Scheme.WhiteOut:
					c1 = Color.Black;
					cb = c2 = Color.White;
					ret = CreateHatchBrush(c1, c2);
					break;

				case Scheme.Pattern:
					ret = CreateHatchBrush(c1, c2);
					break;

				case Scheme.Bilinear:
					ret = CreateGradientBrush(c1, c2, b, fAuto);
					break;

				default:
					ret = null;
					break;
			}
			if (m_px3D != null) 
				m_px3D.SelectColor(m_gx, ret, cb, m_attributesThis.m_nBorderEffect);

			return ret;
		}

		/// <summary>
		/// Creates a pen for an axis element from its line settings, defaulting to black in legend
		/// mode. Without settings it uses the element color. During detection the border pen is
		/// cloned.
		/// </summary>
		public Pen CreateAxisPen(Line pESI, ElementColor nElem) 
		{
			if (m_bDetecting)
				return DrawingUtils.ClonePen(m_penBorder);

			Color defColor = Color.Empty;
			if (IsTypeEx(ChartTypeEx.Legend))
				defColor = Color.Black;

			if (pESI != null)
				return pESI.CreatePen(defColor);
			else
				return new Pen(m_scaleInfo.GetElementColor(nElem, Color.Empty));
		}

		/// <summary>
		/// As CreateAxisPen, but the color is dimmed when the given series and point are not
		/// highlighted.
		/// </summary>
		public Pen CreateAxisPenHighlighted(Line pESI, ElementColor nElem, int nSer, int nIndex) 
		{
			if (m_bDetecting)
				return DrawingUtils.ClonePen(m_penBorder);

			Color defColor = Color.Empty;
			if (IsTypeEx(ChartTypeEx.Legend))
				defColor = Color.Black;

			if (pESI != null)
			{
				defColor = DimIfNotHighlighted(defColor, nSer, nIndex, false);
				return pESI.CreatePen(defColor);
			}
			else 
			{
				defColor = DimIfNotHighlighted(m_scaleInfo.GetElementColor(nElem, defColor), nSer, nIndex, false); // Avoid user cannot see marker they highlighted
				return new Pen(defColor);
			}
		}
		
		public override Color GetBorderColor(BorderEffect borderEffect, Color clr) 
		{
			return DrawingUtils.GetBorderEffectColor(borderEffect, clr);
		}

		/// <summary>
		/// Returns a border pen and tells the caller through bDisposePen whether to dispose it; the
		/// shared transparent pen used for NoBorder must not be disposed.
		/// </summary>
		public override Pen CreateBorderPen(Color clr, BorderEffect borderEffect, out bool bDisposePen) 
		{
			Pen p;
			if (IsType(ChartType.NoBorder))
			{
				p = Pens.Transparent;
				bDisposePen = false;
			} 
			else 
			{
				p = new Pen(DrawingUtils.GetBorderEffectColor(borderEffect, clr));
				bDisposePen = true;
			}

			return p;
		}
		
		/// <summary>
		/// Chooses the marker outline color: black for WhiteOut, the fill color when a border is
		/// forced, the effect color when a border effect is set, and Color.Empty otherwise.
		/// </summary>
		Color GetMarkerBorderColor(bool bForceBorder) 
		{
			if (m_attributesThis.m_nScheme == Scheme.WhiteOut)
				return Color.Black;

			Color col = Color.Empty;
			if (bForceBorder)
				col = m_attributesThis.m_clrFore;
			else if (m_attributesThis.m_nBorderEffect != BorderEffect.None)
				col = DrawingUtils.GetBorderEffectColor(m_attributesThis.m_nBorderEffect, m_attributesThis.m_clrFore);
			else
				return Color.Empty;
			
			return col;
		}

		public override IAxisBase MultiAxis(PaintMarkBase pms, int axis) 
		{
			return chart.F3(pms, axis);
		}

		public override Color BackColor
		{
			get
			{
				if (!IsTypeEx(ChartTypeEx.Legend))
				{
					return chart.BackColor;
				}
				else
				{
					return Color.White;
				}
			}
		}

		public override Color AreaColor
		{
			get
			{
				if (!IsTypeEx(ChartTypeEx.Legend))
				{
					return (chart.InsideColor); // PlotAreaColor
				}
				else
				{
					return Color.White;
				}
			}
		}

		/// <summary>
		/// Draws one marker shape centered at (x, y) with half-size size. For example, x = 10 and
		/// size 3 fill a box from 7 to 13. pEtch draws the lit edge only when it differs from
		/// pBorder, and fMonochrome fills with black.
		/// </summary>
		internal static void DrawMarkerShape(IGraphicsEx gx, int x, int y, int size, MarkerShape shape, Brush bBrush, Pen pBorder, Pen pEtch, bool fMonochrome, Font pFont, Image image) 
		{
			Brush brush;
			int nSize2 = 2 * size;

			if (fMonochrome)
				brush = Brushes.Black;
			else
				brush = bBrush;

			int x1 = x - size, y1 = y - size;
			int x2 = x1 + nSize2, y2 = y1 + nSize2;

			switch (shape) 
			{
				case MarkerShape.Square:
					gx.FillRectangle(brush, x1, y1, nSize2, nSize2);
					if (pBorder == pEtch) 
					{
						gx.DrawRectangle(pBorder, x1, y1, nSize2, nSize2);
					} 
					else 
					{
						gx.DrawLine(pEtch, x1 + 1, y1 + 1, x1 + 1, y2);
						gx.DrawLine(pEtch, x1 + 1, y1 + 1, x2, y1 + 1);
						gx.DrawLine(pBorder, x1, y2, x2, y2);
						gx.DrawLine(pBorder, x2, y1, x2, y2);
					}
					break;
				case MarkerShape.Circle:
					gx.FillEllipse(brush, x1, y1, nSize2, nSize2);
					gx.DrawEllipse(pBorder, x1, y1, nSize2, nSize2);
					if (pBorder != pEtch && nSize2 > 2)
						gx.DrawArc(pEtch, x1 + 1, y1 + 1, nSize2 - 2, nSize2 - 2, -45, -180);
					break;
				case MarkerShape.Triangle:
					Point[] puntos = new Point[3];
					puntos[0].X = x;
					puntos[0].Y = y - size;
					puntos[1].X = x - size;
					puntos[1].Y = y + size;
					puntos[2].X = x + size;
					puntos[2].Y = y + size;
					gx.FillPolygon(brush, puntos);
					gx.DrawPolygon(pBorder, puntos);

					if (pBorder != pEtch)
						gx.DrawLine(pEtch, puntos[0].X, puntos[0].Y, puntos[1].X, puntos[1].Y);
					break;

				case MarkerShape.Diamond:
					Point[] points = new Point[4];

					points[0].X = x;
					points[0].Y = y - size;
					points[1].X = x + size;
					points[1].Y = y;
					points[2].X = x;
					points[2].Y = y + size;
					points[3].X = x - size;
					points[3].Y = y;
					gx.FillPolygon(brush, points);
					gx.DrawPolygon(pBorder, points);

					if (pBorder != pEtch)
						gx.DrawLine(pEtch, points[0].X, points[0].Y + 1, points[3].X + 1, points[3].Y);
					break;

				// A solid circle is a circle with a white lit edge.
				case MarkerShape.Solid_Circle:
					pEtch = Pens.White;
					goto case MarkerShape.Circle;

				case MarkerShape.LineVert:
					gx.FillRectangle(brush, x1, y, nSize2 + 1, 1);
					gx.DrawRectangle(pBorder, x1 - 1, y - 1, nSize2 + 2, 2);
					break;
				case MarkerShape.LineHoriz:
					gx.FillRectangle(brush, x, y1, 1, nSize2 + 1);
					gx.DrawRectangle(pBorder, x - 1, y1 - 1, 2, nSize2 + 2);
					break;
				case MarkerShape.Linecross:
					gx.DrawRectangle(pBorder, x1 - 1, y - 1, nSize2 + 2, 2);
					gx.DrawRectangle(pBorder, x - 1, y1 - 1, 2, nSize2 + 2);
					gx.FillRectangle(brush, x1, y, nSize2 + 1, 1);
					gx.FillRectangle(brush, x, y1, 1, nSize2 + 1);
					break;
				case MarkerShape.Cross:
					// The cross is drawn as two diagonals in the fill color, each between two
					// border lines, with short caps at the four ends.
					Pen p = DrawingUtils.CreatePenFromBrush(brush);
					gx.DrawLine(pBorder, x1 - 1, y1, x2 - 1, y2);
					gx.DrawLine(p, x1, y1, x2, y2);
					gx.DrawLine(pBorder, x1 + 1, y1, x2 + 1, y2);
					gx.DrawLine(pBorder, x2 - 1, y1, x1 - 1, y2);
					gx.DrawLine(p, x2, y1, x1, y2);
					gx.DrawLine(pBorder, x2 + 1, y1, x1 + 1, y2);
					gx.DrawLine(pBorder, x1 - 1, y1, x1 + 1, y1);
					gx.DrawLine(pBorder, x1 - 1, y2, x1 + 1, y2);
					gx.DrawLine(pBorder, x2 - 1, y1, x2 + 1, y1);
					gx.DrawLine(pBorder, x2 - 1, y2, x2 + 1, y2);
					p.Dispose();
					break;
				case MarkerShape.TriangleUp:
					Point[] points4 = new Point[3];

					points4[0].X = x;
					points4[0].Y = y + size;
					points4[1].X = x1;
					points4[1].Y = y1;
					points4[2].X = x + size;
					points4[2].Y = y1;
					gx.FillPolygon(brush, points4);
					gx.DrawPolygon(pBorder, points4);

					if (pBorder != pEtch)
						gx.DrawLine(pEtch, x1 + 1, y1 + 1, points4[2].X - 1, y1 + 1);
					break;

				case MarkerShape.Image:
					// An image marker without an image falls back to a square.
					if (image == null)
						goto case MarkerShape.Square;

					Rectangle dest = new Rectangle(x - size, y - size, size * 2 + 1, size * 2 + 1);
					gx.DrawImage(image, (RectangleF)dest);
					break;

				case MarkerShape.Shadow:
					DrawMarkerShape(gx, x - 1, y - 1, size - 1, MarkerShape.Square, Brushes.Gray, Pens.Black, pEtch, fMonochrome, pFont, image);
					DrawMarkerShape(gx, x + 1, y + 1, size - 1, MarkerShape.Circle, Brushes.Gray, Pens.Black, pEtch, fMonochrome, pFont, image);
					DrawMarkerShape(gx, x, y + 2, size - 1, MarkerShape.Triangle, bBrush, pBorder, pEtch, fMonochrome, pFont, image);
					break;

				// Negative shapes are drawn as the font character whose code is the shape's
				// absolute value; other unknown shapes draw nothing.
				default:
					if (shape >= 0)
						break;

					if (pFont != null) 
					{
						string shapeStr = new string((char) Math.Abs((int) shape),1);
						StringFormat cent = new StringFormat();
						cent.Alignment = StringAlignment.Center;
						cent.LineAlignment = StringAlignment.Center;
						gx.DrawString(shapeStr, pFont, brush, x, y, cent);

						cent.Dispose();
					}
					break;

				case MarkerShape.None:
					break;
			}
		}

		/// <summary>
		/// Draws the current marker at its attribute size.
		/// </summary>
		public override void DrawMarker(int x, int y, int z) 
		{
			DrawMarker(x, y, z, (int)m_attributesThis.m_nMarkerSize);
		}

		/// <summary>
		/// Draws the current marker at (x, y, z), projected through the renderer in 3D charts. The
		/// depth is moved forward by the bar depth when the renderer's visibility test at (0, 0,
		/// 100) succeeds, and nothing is drawn when the shape is None.
		/// </summary>
		public override void DrawMarker(int x, int y, int z, int nRadius) 
		{
			if (m_attributesThis.m_nMarkerShape == MarkerShape.None)
				return;

			Point p;
			Point3D XYZ, visiblePoint;
			bool b3D = IsType(ChartType.Z);

			if (m_px3D.IsVisible(0, 0, 100, out visiblePoint))
				z += m_zWidth;

			if (b3D) 
			{
				XYZ.x = x;
				XYZ.y = y;
				XYZ.z = z;
				p = m_px3D.Proyect(ref XYZ);

				x = p.X;
				y = p.Y;
			}

			MarkerShape shape = GetMarkerShape(m_nCurSer, m_attributesThis.m_nMarkerShape);
			DrawMarkerShape(m_gx, x, y, nRadius, shape, m_brushFill, m_penMarker, m_penMarkerLeft, IsTypeEx(ChartTypeEx.Legend), m_fontPoint, m_attributesThis.m_image);
		}

		/// <summary>
		/// Stores the gallery properties and derives the connected flag and the accumulation mode.
		/// Stacking or absolute-value galleries accumulate; percent stacking also totals each
		/// category across all series; percentage galleries also total each series.
		/// </summary>
		void SetGalleryProps(GalleryProp type) 
		{
			m_dwTypeProp = type;
			m_bConnected = (m_dwTypeProp & GalleryProp.Connected) != 0;
			// default accumulate mode
			m_nAccumulate = (m_dwTypeProp & (GalleryProp.AbsoluteValues | GalleryProp.SupportStacked)) != 0 ? ACCUMFLAG.PRIMARY_ACCUM_MODE : ACCUMFLAG.NONE;

			if ((m_attributesThis != null && m_attributesThis.m_nStacked == Stacked.Percent) || m_nStackedVal == Stacked.Percent)
				m_nAccumulate |= ACCUMFLAG.TOTAL_VALUE | ACCUMFLAG.ACUM_ALL_SERIES;

			if ((m_dwTypeProp & GalleryProp.ComputePercentage) != 0)
				m_nAccumulate |= ACCUMFLAG.PRIMARY_ACCUM_MODE | ACCUMFLAG.TOTAL_SERIE;
		}

		/// <summary>
		/// Draws the current series' marker as a legend item. Markers are used for marker galleries
		/// in 2D charts and for bubble and error charts; other cases get a square. A line is drawn
		/// through it for 2D line galleries when bLine is set.
		/// </summary>
		public override void DrawMarkerAsLegend(int xMarker, int yMarker, int nMarkerSize, int nMarkerHeight, bool bLine) 
		{
			MarkerShape nMarkerShape;
			if ((m_dwTypeProp & GalleryProp.Marker) != 0 && (!IsType(ChartType.Z) || m_attributesThis.m_nGallery == Gallery.Bubble || m_attributesThis.m_nGallery == Gallery.Error)) 
			{
				nMarkerShape = GetMarkerShape(m_nCurSer, m_attributesThis.m_nMarkerShape);
			} 
			else 
				nMarkerShape = MarkerShape.Square;

			bool bExtMarker = (m_dwTypeProp & GalleryProp.Marker) != 0;
			DrawMarkerWithLine(m_gx, nMarkerShape, xMarker, yMarker, nMarkerSize, 0, (m_dwTypeProp & GalleryProp.Line) != 0 && !IsType(ChartType.Z) && bLine ? m_penBorder : null, (m_brushFill != null ? m_brushFill : Brushes.Transparent), (bExtMarker ? m_penMarker : m_penBorder), (bExtMarker ? m_penMarkerLeft : m_penBorder), m_fontPoint, (bExtMarker ? IsTypeEx(ChartTypeEx.Legend) : false), m_attributesThis.m_image);
		}

		/// <summary>
		/// Draws a legend symbol. A non-zero wide gives a bar-shaped rectangle. Otherwise a line is
		/// drawn through and the marker is halved; for example, size 6 gives a line from x - 7 to x
		/// + 7 and a marker of size 3. Image and font-character markers get no line.
		/// </summary>
		internal static void DrawMarkerWithLine(IGraphicsEx gx, MarkerShape nMarker, int x, int y, int size, int wide, Pen penBorder, Brush bBrush, Pen penMarker, Pen nMarkerLeft, Font pFont, bool fMonochrome, Image image) 
		{
			if (wide != 0) 
			{ // Rectangle to show bar
				gx.FillRectangle(bBrush, x - size, y - wide / 2,  2 * size, wide);
				return;
			}
			if (nMarker != MarkerShape.Image && penBorder != null && nMarker >= 0) { // Line
				gx.DrawLine(penBorder, x - size - 1, y,  x + size + 1, y);
				size = size / 2;
			}
			if (nMarker != MarkerShape.None) 
			{
				DrawMarkerShape(gx, x, y, size, nMarker, bBrush, penMarker, nMarkerLeft, fMonochrome, pFont, image);
			}
		}

		/// <summary>
		/// Draws the zero line of the value axis, and of the X axis when X data is used, in the
		/// pass that matches where the grid is placed (front or back), or always for legends.
		/// </summary>
		internal void PaintAxisLines(bool bLegend, bool bNepaGallery) 
		{
			Axis ax = chart.ada;
			if (bLegend || (!bNepaGallery && (ax.style & AxisStyle.GridFront) != 0 || bNepaGallery && (ax.style & AxisStyle.GridFront) == 0)) 
			{
				if (ax.CrossesZero())
				{
					PaintGridLine(bNepaGallery, 0, ax, m_scaleInfo.m_bHorizontal, ax.GridLine, ElementColor.AxesHor, true, -2, -2);
				}
			}
			ax = chart.adb;
			if (m_scaleInfo.m_bUseXData) 
			{
				if (bLegend || (!bNepaGallery && (ax.style & AxisStyle.GridFront) != 0 || bNepaGallery && (ax.style & AxisStyle.GridFront) == 0)) 
				{
					if (ax.CrossesZero())
					{
						PaintGridLine(bNepaGallery, 0, ax, !m_scaleInfo.m_bHorizontal, ax.GridLine, ElementColor.AxesHor, true, -2, -2);
					}
				}
			}
		}


		/// <summary>
		/// Draws a grid line at an axis value and returns its pixel position, or -1 when it falls
		/// outside the chart rectangle. The line is drawn only when bPaint is set, and the pen is
		/// disposed either way.
		/// </summary>
		internal int PaintGridLine(bool bCanvas, double dValue, Axis axis, bool bHorizontal, Line pAg, ElementColor nElem, bool bPaint, int nSeries, int nIndex) 
		{
			Pen p;
			int xy = 0;

			p = CreateAxisPenHighlighted(pAg, nElem, nSeries, nIndex);
			xy = axis.ValueToPixel(dValue);
			if (bHorizontal)
			{
				// El valor queda fuera del espacio de dibujo.
				if (xy >= m_scaleInfo.m_rcChart.left && xy <= m_scaleInfo.m_rcChart.right) 
				{
					if (bPaint)
						DrawVerticalGrid(p, xy, bCanvas);
				} 
				else
					xy = -1;	
			}
			else 
			{
				if (xy >= m_scaleInfo.m_rcChart.top && xy <= m_scaleInfo.m_rcChart.bottom) 
				{
					if (bPaint)
						DrawHorizontalGrid(p, xy, bCanvas);
				} 
				else
					xy = -1;
			}

			p.Dispose();
			return xy;
		}

		/// <summary>
		/// Draws a horizontal grid line in each pane. In 3D it is drawn at the wall depth and
		/// joined by a depth line at one side. The side follows bCanvas and is reversed when the 3D
		/// x sign is negative.
		/// </summary>
		internal void DrawHorizontalGrid(Pen pPen, int xy, bool bCanvas) 
		{
			int bottom;
			int z;

			MarkerPaint.PaneRectEnumerator enm = new MarkerPaint.PaneRectEnumerator(m_scaleInfo.m_bHorizontal ? panes : null, (Rectangle)m_scaleInfo.m_rcChart);
			
			foreach (Rectangle r in enm)
			{
				if (IsType(ChartType.Z)) 
				{
					z = bCanvas ? m_scaleInfo.m_zWall : (m_scaleInfo.m_zWall != 0 ? 0 : m_scaleInfo.m_zMax);
					m_px3D.DrawLine(m_gx, pPen, r.Left, xy, z, r.Right - 1, xy, z);
					bool fCond = bCanvas;
					if (m_scaleInfo.m_x3DSig < 0)
						fCond = !bCanvas;
					
					bottom = fCond ? r.Right - 1 : r.Left;
					m_px3D.DrawLine(m_gx, pPen, bottom, xy, 0, bottom, xy, m_scaleInfo.m_zMax);
				} 
				else
					m_gx.DrawLine(pPen, r.Left, xy, r.Right, xy);
			}
		}

		/// <summary>
		/// Vertical counterpart of DrawHorizontalGrid; the depth line goes along the top or bottom
		/// edge as chosen by bCanvas and the bottomRight flag.
		/// </summary>
		internal void DrawVerticalGrid(Pen pPen, int xy, bool bCanvas) 
		{
			int right;
			int z;

			MarkerPaint.PaneRectEnumerator enm = new MarkerPaint.PaneRectEnumerator(m_scaleInfo.m_bHorizontal ? null : panes, (Rectangle)m_scaleInfo.m_rcChart);
			
			foreach (Rectangle r in enm)
			{
				if (IsType(ChartType.Z)) 
				{
					z = bCanvas ? m_scaleInfo.m_zWall : (m_scaleInfo.m_zWall != 0 ? 0 : m_scaleInfo.m_zMax);
					m_px3D.DrawLine(m_gx, pPen, xy, r.Bottom, z, xy, r.Top, z);
					bool fCond = bCanvas;

					if ((m_scaleInfo.m_dwFlags & ScaleFlags.bottomRight) == 0)	// Area vs.Bar
						fCond = !bCanvas;

					right = fCond ? r.Bottom : r.Top;
					m_px3D.DrawLine(m_gx, pPen, xy, right, 0, xy, right, m_scaleInfo.m_zMax);
				} 
				else
					m_gx.DrawLine(pPen, xy, r.Top, xy, r.Bottom);
			}
		}

		/// <summary>
		/// Fills a horizontal band from iMin to iMax on the front wall of each pane and, in 3D, on
		/// the back wall as well.
		/// </summary>
		internal void PaintHorizontalWall(Brush pBrush, int iMin, int iMax) 
		{
			Point3D[] ppFront = new Point3D[4];
			Point3D[] ppBack = new Point3D[4];
			ppFront[0].z = ppFront[1].z = ppFront[2].z = ppFront[3].z = m_scaleInfo.m_zWall;

			ppBack[0].x = ppBack[1].x = ppBack[2].x = ppBack[3].x = m_scaleInfo.m_xWall;
			ppBack[1].z = ppBack[2].z = 0;
			ppBack[0].z = ppBack[3].z = m_scaleInfo.m_zMax;

			ppBack[0].y = ppBack[1].y = ppFront[0].y = ppFront[1].y = iMin;
			ppBack[2].y = ppBack[3].y = ppFront[2].y = ppFront[3].y = iMax;

			MarkerPaint.PaneRectEnumerator enm = new MarkerPaint.PaneRectEnumerator(m_scaleInfo.m_bHorizontal ? panes : null, (Rectangle)m_scaleInfo.m_rcChart);
			
			foreach (Rectangle r in enm)
			{
				ppFront[0].x = ppFront[3].x = r.Left;
				ppFront[1].x = ppFront[2].x = r.Right;

				m_px3D.Plane(m_gx, ppFront, 4, pBrush, null);
			}

			if (IsType(ChartType.Z))
			{
				m_px3D.Plane(m_gx, ppBack, 4, pBrush, null);
			}
		}

		/// <summary>
		/// Fills a vertical band from iMin to iMax on the front wall of each pane and, in 3D charts
		/// with the bottomRight flag, on the floor as well.
		/// </summary>
		internal void PaintVerticalWall(Brush pBrush, int iMin, int iMax) 
		{
			Point3D[] ppFront = new Point3D[4];
			Point3D[] ppBack = new Point3D[4];

			ppFront[0].z = ppFront[1].z = ppFront[2].z = ppFront[3].z = m_scaleInfo.m_zWall;

			ppBack[0].y = ppBack[1].y = ppBack[2].y = ppBack[3].y = m_rcChart.Bottom;
			ppBack[0].z = ppBack[1].z = 0;
			ppBack[2].z = ppBack[3].z = m_scaleInfo.m_zMax;

			ppBack[0].x = ppBack[3].x = ppFront[0].x = ppFront[3].x = iMin;
			ppBack[1].x = ppBack[2].x = ppFront[1].x = ppFront[2].x = iMax;

			MarkerPaint.PaneRectEnumerator enm = new MarkerPaint.PaneRectEnumerator(m_scaleInfo.m_bHorizontal ? null : panes, (Rectangle)m_scaleInfo.m_rcChart);
			
			foreach (Rectangle r in enm)
			{
				ppFront[0].y = ppFront[1].y = r.Top;
				ppFront[2].y = ppFront[3].y = r.Bottom;

				m_px3D.Plane(m_gx, ppFront, 4, pBrush, null);
			}

			if (IsType(ChartType.Z) && (m_scaleInfo.m_dwFlags & ScaleFlags.bottomRight) != 0)	// Area vs.Bar
			{
				m_px3D.Plane(m_gx, ppBack, 4, pBrush, null);
			}
		}

		/// <summary>
		/// Creates a pen from line settings, defaulting to black in legend mode.
		/// </summary>
		public override Pen CreatePen(ref LineInfo line, ElementColor elem) 
		{
			Color defColor = Color.Empty;
			if (IsTypeEx(ChartTypeEx.Legend))
				defColor = Color.Black;

			return line.CreatePen(defColor);
		}

		public override int GetReqSeries(int nSeries) 
		{
			return chart.F1(this, nSeries, MultiFlag.Multiple).GetSeriesCount();
		}

		public override int XScrToPrn(int n)
		{
			return ScaleToPrinter(n);
		}

		/// <summary>
		/// Converts a screen size to printer units through the scale info.
		/// </summary>
		int ScaleToPrinter(int n) 
		{
			return ((IDisplayInfo)m_scaleInfo).XScrToPrn(n);
		}

		/// <summary>
		/// Draws a message centered in the whole control, in the series label color.
		/// </summary>
		internal void PaintCaption(Font fnt, string pszMessage) 
		{
			Rectangle rect = (Rectangle)m_scaleInfo.m_rcControl;
			DrawText dt = new DrawText(m_scaleInfo.GetElementColor(ElementColor.SerieLabels, m_attributesThis.m_clrLabel), StringAlignment.Center, StringAlignment.Center);

			dt.DrawString(m_gx, fnt, pszMessage, ref rect);
			dt.Dispose();
		}

		/// <summary>
		/// Paints the control background. When a 3D multi-cluster view lies behind a flat chart
		/// with a different opaque inside color and no panes or adornment, only four strips around
		/// the plot are painted so that the 3D view shows through. Otherwise the adornment or the
		/// plain back color fills the control. The 3D renderer then erases its own background.
		/// </summary>
		internal void PaintBackground(PaintBar paintBar, IAdornment pAdornment, bool bChart3D, Point offsetAdornment) 
		{
			bool bBackOnView = bChart3D && !IsTypeEx(ChartTypeEx.CanvasOutline) &&
				((m_dwTypeProp & GalleryProp.MultiCluster) != 0) && !m_scaleInfo.m_rcChart.IsEmpty() && pAdornment == null;

			Color clrBack = chart.BackColor;
			if (clrBack != Color.Transparent)
			{
				Rectangle rect = (Rectangle)m_scaleInfo.m_rcControl;
				Color clrInside = chart.InsideColor;
				Brush brush;
				if (bBackOnView && !IsType(ChartType.Z) && clrInside.A == 255 && clrBack != clrInside && paneCount == 0)
				{
					// Make a hole to show the 3D view
					brush = new SolidBrush(clrBack);
					rect.Height = m_scaleInfo.m_rcChart.top - m_scaleInfo.m_rcControl.top + 1;
					m_gx.FillRectangle(brush, rect);

					rect.Y = m_scaleInfo.m_rcChart.bottom;
					rect.Height = m_scaleInfo.m_rcControl.bottom - m_scaleInfo.m_rcChart.bottom;
					m_gx.FillRectangle(brush, rect);
					
					rect.Y = m_scaleInfo.m_rcControl.top;
					rect.Height = m_scaleInfo.m_rcControl.bottom - m_scaleInfo.m_rcControl.top;
					rect.X = m_scaleInfo.m_rcChart.right;
					rect.Width = m_scaleInfo.m_rcControl.right - m_scaleInfo.m_rcChart.right;
					m_gx.FillRectangle(brush, rect);

					rect.X = m_scaleInfo.m_rcControl.left;
					rect.Width = m_scaleInfo.m_rcChart.left - m_scaleInfo.m_rcControl.left + 1;
					m_gx.FillRectangle(brush, rect);

					brush.Dispose();
				}
				else
				{
					PaintInfo pi = new PaintInfo();
					pi.gx = m_gx;
					pi.adornmentInfo.ptOffset = offsetAdornment;
					pi.adornmentInfo.host = chart;
					pi.paintBar = paintBar;

					DrawingUtils.DrawAdornmentFallback(ref pi, ref rect, pAdornment, clrBack);
				}
			}

			m_px3D.EraseBkgnd(m_gx, BackColor);
		}

		/// <summary>
		/// For each pane, either fills the plot interior or draws its frame. The interior uses the
		/// pane's own color and adornment when set and is painted only when it differs from the
		/// back color or an adornment exists. The frame is an outline or selected edges of the two
		/// axes.
		/// </summary>
		internal void PaintAxesFrame(AxesStyle nAxes, bool bBackgroundOnly) 
		{
			bool bWallAxis;
			Pen p;
			MarkerPaint.PaneRectEnumerator enm = new MarkerPaint.PaneRectEnumerator(panes, (Rectangle)m_scaleInfo.m_rcChart);
			
			foreach (Rectangle r in enm)
			{
				Pane pane = enm.CurrentPane;
				Rectangle rect = r;

				if (bBackgroundOnly) 
				{
					Color colorBack = chart.BackColor;
					Color colorInterior = chart.InsideColor;
					IAdornment adornment = chart.acz;

					if (pane != null) 
					{
						if (pane.InsideFillColor != Color.Empty)
							colorInterior = pane.InsideFillColor;

						if (pane.InsideBackAdornment != null)
							adornment = pane.InsideBackAdornment;
					}

					bWallAxis = colorInterior != Color.Transparent && colorInterior != colorBack || adornment != null;
					if (bWallAxis && ((m_scaleInfo.m_dwFlags & ScaleFlags.cylinderOrCone) == 0 || (paintBar & PaintBar.Foreground) != 0) && !IsTypeEx(ChartTypeEx.Legend)) 
					{
						DrawingUtils.DrawAdornmentBackground(m_gx, ref rect, adornment, colorInterior, chart);
					}
				} 
				else 
				{
					bool bLegend = IsTypeEx(ChartTypeEx.Legend | ChartTypeEx.LegendData);

					bool bMin, bMax, bValue, bXValue;
					switch (nAxes) 
					{
						case AxesStyle.Outline:
							rect.Width += 1;
							rect.Height += 1;
							DefaultBorderCore.DrawEdge(m_gx, ref rect, BorderCoreType.RECT, BorderCoreFlag.ALL | ((bLegend || (m_scaleInfo.m_dwFlags & ScaleFlags.cylinderOrCone) != 0) ? BorderCoreFlag.ADJUSTED : 0), BackColor, false);
							break;

						case AxesStyle.Frame:
						case AxesStyle.FullFrame:
							// Frame mode takes each edge from the hide flags, swapped between the
							// axes on horizontal charts; FullFrame draws all four edges.
							if (nAxes == AxesStyle.Frame) 
							{
								if (m_scaleInfo.m_bHorizontal) 
								{
									bMin = (m_scaleInfo.m_dwFlags & ScaleFlags.hideMinXAxis) != 0;
									bMax = (m_scaleInfo.m_dwFlags & ScaleFlags.hideMaxXAxis) != 0;
									bValue = (m_scaleInfo.m_dwFlags & ScaleFlags.hideMaxValueAxis) != 0;
									bXValue = (m_scaleInfo.m_dwFlags & ScaleFlags.hideMinValueAxis) != 0;
								} 
								else 
								{
									bMin = (m_scaleInfo.m_dwFlags & ScaleFlags.hideMinValueAxis) != 0;
									bMax = (m_scaleInfo.m_dwFlags & ScaleFlags.hideMaxValueAxis) != 0;
									bValue = (m_scaleInfo.m_dwFlags & ScaleFlags.hideMaxXAxis) != 0;
									bXValue = (m_scaleInfo.m_dwFlags & ScaleFlags.hideMinXAxis) != 0;
								}
							} 
							else
							{
								bMin = bMax = bValue = bXValue = true;
							}

							Axis a = chart.ada;
							p = CreateAxisPen(a.axisLine, ElementColor.AxesHor);
							if (bMin) 
							{
								if ((a.style & AxisStyle.ReverseStack) != 0)
									m_gx.DrawLine(p, rect.Left, rect.Top, rect.Left, rect.Bottom);
								else
									m_gx.DrawLine(p, rect.Left, rect.Bottom, rect.Left, rect.Top);
							}

							if (bMax) 
							{
								if ((a.style & AxisStyle.ReverseStack) != 0)
									m_gx.DrawLine(p, rect.Right, rect.Top, rect.Right, rect.Bottom);
								else
									m_gx.DrawLine(p, rect.Right, rect.Bottom, rect.Right, rect.Top);
							}
							p.Dispose();

							a = chart.adb;
							p = CreateAxisPen(a.axisLine, ElementColor.AxesHor);
							if (bValue) 
							{
								if ((a.style & AxisStyle.ReverseStack) != 0)
									m_gx.DrawLine(p, rect.Right, rect.Top, rect.Left, rect.Top);
								else
									m_gx.DrawLine(p, rect.Left, rect.Top, rect.Right, rect.Top);
							}
							
							if (bXValue) 
							{
								if ((a.style & AxisStyle.ReverseStack) != 0)
									m_gx.DrawLine(p, rect.Right, rect.Bottom, rect.Left, rect.Bottom);
								else
									m_gx.DrawLine(p, rect.Left, rect.Bottom, rect.Right, rect.Bottom);
							}
							p.Dispose();
							break;
						default:
							break;
					}
				}
			}
		}

		/// <summary>
		/// Draws the 3D axis walls of each pane as thin cubes: a side wall and a back wall, plus a
		/// floor for the last pane or on horizontal charts when bottomRight is set. Scrollable
		/// charts make the walls at least 8 thick. Frame mode draws only the axis lines.
		/// </summary>
		internal void PaintAxes3D(AxesStyle nAxes, int aw) 
		{
			m_px3D.SelectMarker(m_gx, null);
			Brush b;
			Pen p;
			bool bWallAxis;
			Point3D mi, ma;
			int awPrn = ScaleToPrinter(aw);
			int iw;
			MarkerPaint.PaneRectEnumerator enm = new MarkerPaint.PaneRectEnumerator(panes, (Rectangle)m_scaleInfo.m_rcChart);
			Pane pane;
			
			foreach (Rectangle r in enm)
			{
				bool bElse = (m_scaleInfo.m_dwFlags & ScaleFlags.bottomRight) != 0 && (m_scaleInfo.m_bHorizontal || enm.CurrentIndex >= paneCount - 1);
				pane = enm.CurrentPane;
				Color colorInterior = chart.InsideColor;

				if (pane != null && pane.InsideFillColor != Color.Empty)
					colorInterior = pane.InsideFillColor;

				switch (nAxes) 
				{
					case AxesStyle.Outline:
					case AxesStyle.FullFrame:
						p = CreateBorderPen(colorInterior, BorderEffect.Dark, out bWallAxis);
						b = new SolidBrush(colorInterior);
						m_px3D.SelectColor(m_gx, b, colorInterior, BorderEffect.None);				
						iw = chart.Scrollable ? Math.Max(awPrn, 8) : awPrn;
						mi.x = m_scaleInfo.m_xWall;
						ma.x = m_scaleInfo.m_xWall + iw * m_scaleInfo.m_x3DSig;
						mi.y = r.Y;
						ma.y = r.Bottom + (bElse ? iw : 0);
						mi.z = m_scaleInfo.m_zSig > 0 ? 0 : -awPrn;
						ma.z = m_scaleInfo.m_zSig > 0 ? m_scaleInfo.m_zMax + awPrn : m_scaleInfo.m_zMax;
						m_px3D.Cube(m_gx, mi, ma, b, p, null, Face.Back, Flag3D.None, 0, 0);

						mi.x = r.Left;
						ma.x = r.Right;
						mi.z = m_scaleInfo.m_zWall;
						ma.z = m_scaleInfo.m_zWall + awPrn * m_scaleInfo.m_zSig;
						m_px3D.Cube(m_gx, mi, ma, b, p, null, Face.Back, Flag3D.None, 0, 0);

						if (bElse)
						{
							mi.x = r.Left;
							ma.x = r.Right;
							mi.y = r.Bottom;
							ma.y = r.Bottom + iw;
							mi.z = 0;
							ma.z = m_scaleInfo.m_zMax;
							m_px3D.Cube(m_gx, mi, ma, b, p, null, Face.Back, Flag3D.None, 0, 0);
						}

						b.Dispose();
						// The pen is disposed only when CreateBorderPen reported that it owns it.
						if (bWallAxis)
							p.Dispose();
						break;
					case AxesStyle.Frame:
						p = CreateAxisPen(chart.adb.axisLine, ElementColor.AxesHor);
						m_px3D.DrawLine(m_gx, p, m_scaleInfo.m_xWall, r.Y - 1, 0, m_scaleInfo.m_xWall, r.Bottom, 0);
						p.Dispose();
						p = CreateAxisPen(chart.ada.axisLine, ElementColor.AxesHor);
						m_px3D.DrawLine(m_gx, p, r.Left, r.Bottom, 0, r.Right + 1, r.Bottom, 0);
						m_px3D.DrawLine(m_gx, p, m_scaleInfo.m_xWall, r.Bottom, 0, m_scaleInfo.m_xWall, r.Bottom, m_scaleInfo.m_zMax);
						p.Dispose();
						break;
					case AxesStyle.Inside:
					default:
						break;
				}
			}
		}

		/// <summary>
		/// Writes series labels along the depth axis for side-by-side 3D charts, beside the chart,
		/// one at the middle of each series' depth slot; for example, slot 30 and series 1 give z =
		/// 45. Radar and pie spread the labels by i / n of a slot instead.
		/// </summary>
		internal void PaintAxisLabels3D(LabelList pLabel) 
		{
			if (pLabel == null || pLabel.Count == 0 || !IsType(ChartType.SideBySide))
				return;

			int iZDist;
			Point o;
			Point3D p;

			Font fontHandle = m_axisX.MyFont;

			Brush brush = new SolidBrush(m_scaleInfo.GetElementColor(ElementColor.BottomLabels, Color.Empty));
			int off_Gallery = chart.acx.XScrToPrn(chart.abx);

			p.x = (m_scaleInfo.m_x3DSig < 0) ? m_scaleInfo.m_rcChart.right + off_Gallery : m_scaleInfo.m_rcChart.left - off_Gallery;
			p.y = m_scaleInfo.m_rcChart.bottom;
			p.z = 0;

			string s;
			bool circular = (baseAttributes.m_nGallery == Gallery.Radar || baseAttributes.m_nGallery == Gallery.Pie);
			iZDist = m_scaleInfo.m_zMax / m_scaleInfo.m_nDepth;

			StringFormat format = new StringFormat();
			if (m_b3DViewVal && m_scaleInfo.m_zSig == m_scaleInfo.m_x3DSig)
				format.Alignment = StringAlignment.Far;
			else
				format.Alignment = StringAlignment.Near;
			
			format.LineAlignment = (!circular || (m_px3D.AngleX != 90)) ? StringAlignment.Near : StringAlignment.Center;

			for (int i = 0, n = m_data.Series; i < n; i++) 
			{
				if (chart.F1(this, i, MultiFlag.Visible).Visible) 
				{
					s = pLabel[i];

					if (circular)
						p.z = (iZDist * i) + ((DrawingUtils.MultiplyDivide(iZDist, i, n)));
					else
						p.z = (iZDist * i) + ((iZDist / 2));

					o = m_px3D.Proyect(ref p);
					m_gx.DrawString(s, fontHandle, brush, o.X, o.Y, format);
				}
			}

			brush.Dispose();
			format.Dispose();
		}

		/// <summary>
		/// Creates a line pen with the marker border color and right alignment.
		/// </summary>
		Pen CreateBorderLinePen(ref LineInfo tr, bool forceColor) 
		{
			Pen pen;
			Color color = GetMarkerBorderColor(forceColor);
			pen = tr.CreatePen(color);
			pen.Alignment = PenAlignment.Right;
			return pen;
		}

		/// <summary>
		/// Draws the real-time cursor line at the head position, or at the last point when there is
		/// no head offset, only when that point is on screen. For example, scroll 10 with 20 marks
		/// shows points 10 to 29. Without XMid the line moves half a slot to the point's middle.
		/// </summary>
		internal void PaintCursorLine(SeriesData seriesData) 
		{
			if ((m_scaleInfo.m_dwFlags & ScaleFlags.cylinderOrCone) == 0) 
			{
				if ((seriesData.RealTimeMode & RealTimeStyle.ShowOnBar) != 0) 
				{
					int xv = seriesData.RealTimeHeadOffset != 0 ? seriesData.RealTimeHeadOffset - 1 : seriesData.PointCount - 1;
					if (xv >= m_scaleInfo.m_nScrollPos && xv - m_scaleInfo.m_nScrollPos < m_scaleInfo.m_nNumMark) 
					{
						m_nCurVal = xv; 
						m_nCurSer = 0;

						m_xyIndex = GetMarkerPos(m_nIndex, m_nCurSer, m_nCurVal, out m_dXValue);
						if ((m_scaleInfo.m_dwTypeProp & GalleryProp.XMid) == 0)
							m_xyIndex += (m_scaleInfo.m_iXsig) * (m_scaleInfo.m_xyDist) / 2;
						
						Pen p = CreateAxisPen(chart.acf, ElementColor.CrCan);
						if (m_scaleInfo.m_bHorizontal)
							DrawHorizontalGrid(p, m_xyIndex, false);
						else
							DrawVerticalGrid(p, m_xyIndex, false);

						p.Dispose();
					}
				}
			}
		}

		/// <summary>
		/// Uses the attribute image as a texture, or else a hatch chosen by the pattern index
		/// modulo 53; for example, pattern 60 gives hatch 7.
		/// </summary>
		Brush CreateHatchBrush(Color c1, Color c2) 
		{
			Image image = m_attributesThis.m_image;
			if (image != null)
				return new TextureBrush(image);

			int nIndex = m_attributesThis.m_nPattern % 53;
			return new HatchBrush((HatchStyle)nIndex, c1, c2);
		}

		/// <summary>
		/// Creates a gradient from fore to back color across the given rectangle, grown by one
		/// pixel. For flat-projected 3D the rectangle is moved by the cluster's projected depth and
		/// enlarged so that the gradient also covers the slanted faces.
		/// </summary>
		Brush CreateGradientBrush(Color c1, Color c2, Rectangle r, bool fAuto) 
		{
			if (fAuto) 
			{
				r.Inflate(1, 1);
				if (IsType(ChartType.Z) && !m_b3DViewVal) 
				{
					// make it a normal rectangle, but with z=0
					Point3D p;
					p.x = 0;
					p.y = 0;
					p.z = m_nCluster * m_zDist;
					Point p0 = m_px3D.Proyect(ref p);

					r.Offset(p0.X, p0.Y);

					// Give it a bigger rectangle to allow all gradients
					int nCorrezPixels = (int) (m_zWidth * 0.7071);
					r.Width += nCorrezPixels;
					r.Y -= nCorrezPixels;
					r.Height += nCorrezPixels;
				}
			}
			c2 = m_attributesThis.m_clrBack;
			LinearGradientBrush brush = new LinearGradientBrush(r, c1, c2, m_scaleInfo.m_bHorizontal ? LinearGradientMode.Horizontal : LinearGradientMode.Vertical);
			return brush;
		}

		/// <summary>
		/// Reports a hit when the detection pixel is no longer white, that is when something was
		/// painted over the tested point since the last reset.
		/// </summary>
		public override bool DetectCheck() 
		{
			Color c = m_bitmapDetect.GetPixel(0, 0);
			return (c.R != 255 || c.G != 255 || c.B != 255);
		}
	
		public override void ResetDetect() 
		{
			m_bitmapDetect.SetPixel(0, 0, Color.White);
		}

		/// <summary>
		/// Creates the 1x1 detection surface, translated so that the screen point (a, b) falls on
		/// its only pixel and with smoothing off. It becomes the painting target, and EndPaint
		/// disposes it.
		/// </summary>
		internal IGraphicsEx InitDetectBitmap(int a, int b)
		{
			m_bitmapDetect = new Bitmap(1, 1);
			m_bitmapDetect.SetPixel(0, 0, Color.White);
			Graphics gr = Graphics.FromImage(m_bitmapDetect);
			gr.TranslateTransform(-a, -b);
			m_gx = m_gxUtil = new GraphicsEx(gr);
			m_gx.Smooth = SmoothFlags.None;
			m_xDetect = a;
			m_yDetect = b;

			return m_gx;
		}

		/// <summary>
		/// Yields the inner rectangle of each pane with non-zero weight, skipping the others, or
		/// the chart rectangle once when there are no panes. It is its own enumerable, so each
		/// instance serves one pass unless reset.
		/// </summary>
		private sealed class PaneRectEnumerator : System.Collections.IEnumerator, System.Collections.IEnumerable 
		{
			public PaneRectEnumerator(PaneCollection paneCollection, Rectangle rcChart) 
			{
				paneColl = paneCollection;
				nCont = paneCollection != null ? paneCollection.Count : 0;
				m_rect = rcChart;
				pane = null;
				Reset();
			}

			public System.Collections.IEnumerator GetEnumerator() 
			{
				return this;
			}
			
			public object Current
			{
				get
				{
					return m_rect;
				}
			}

			/// <summary>
			/// With no panes the index starts at -2, so the first call moves to -1, passes the
			/// bounds test, breaks out and returns the chart rectangle; the next call reaches 0 and
			/// ends.
			/// </summary>
			public bool MoveNext() 
			{
				do 
				{
					nIndex++;
					if (nIndex >= nCont)
						return false;

					if (nCont <= 0)
						break;

					pane = paneColl[nIndex];
					m_rect = pane.GetInnerBounds();
				} while (pane.PaneWeight == 0);

				return true;
			}

			public void Reset() 
			{
				nIndex = (nCont == 0)?-2:-1;
			}

			public Pane CurrentPane 
			{
				get 
				{
					return pane;
				}
			}

			public int CurrentIndex 
			{
				get 
				{
					return nIndex;
				}
			}

			private int nIndex;
			private Rectangle m_rect;
			private Pane pane;
			private int nCont;
			private PaneCollection paneColl;
		}
	}
}
