/*
 * Paints the chart's plotting area and turns mouse input on it into hit tests, tooltips,
 * highlights, drag tracking (a zoom frame or crosshairs), context menus and URL clicks. Hit
 * testing builds a detecting MarkerPaint at the pointer, runs the gallery's own hit test or a
 * paint pass against it, and returns an IUIObject plus, for data hits, a Point(series, point) tag.
 * A mouse down stores HitObject and HitTag and may start a TrackTarget, mouse moves feed that
 * target, and the mouse up ends the drag, opens a menu or follows a URL before clearing that
 * state. HitKind, set by each hit test, and the drag flags are shared with the IUIObject members,
 * and MarkScaleDirty, InvalidateScroll and InvalidateMark choose what gets repainted after layout,
 * scroll or data changes.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Security;
using System.Security.Permissions;
using System.Runtime.InteropServices;
using System.ComponentModel.Design;
using System.Xml.Serialization;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Extensions;
using SysaVo.ChartFX.UI;
namespace SysaVo.ChartFX
{
    internal sealed partial class ChartPanel : Control, IHitTest, IHighlightSource, IItemProvider, IHitTester, IUIObjectTrack, IUIObject
    {
        /// <summary>
        /// The chart that owns this panel; nearly every method reads its settings and helper
        /// objects through it.
        /// </summary>
        internal Chart Owner;

        /// <summary>
        /// Taken from Owner.acx in the constructor; holds the plot and control rectangles, scroll
        /// position, slot spacing and gallery flags that hit testing and invalidation read.
        /// </summary>
        internal ChartDisplayInfo ChartData;

        /// <summary>
        /// Recomputed in OnResize and returned by DisplayRectangle; an adornment layout can shrink
        /// it below the full client rectangle.
        /// </summary>
        internal Rectangle ClientBounds;

        /// <summary>
        /// Reset to None by every HitTestPoint and set to Inside for a point inside a gap gallery's
        /// plot; reported by the IUIObject.HitType getter while no track is being drawn.
        /// </summary>
        internal HitType HitKind;

        /// <summary>
        /// The object under the pointer at the last handled mouse down; the mouse up uses it for
        /// its event, the context menu and URL handling, then clears it.
        /// </summary>
        internal IUIObject HitObject;

        /// <summary>
        /// Non-null while a drag is in progress: new mouse downs are ignored, tooltips are
        /// inactive, and mouse moves are forwarded to it.
        /// </summary>
        internal IUIObjectTrack TrackTarget;

        /// <summary>
        /// Extra hit data filled by HitTestPoint; for series and point hits it holds Point(series
        /// index, point index).
        /// </summary>
        internal object HitTag;
        /// <summary>
        /// Created in the constructor and disposed in Dispose.
        /// </summary>
        internal ToolTipManager Tips = null;
        /// <summary>
        /// True when an extension consumed the last mouse move; HitTest2 then reports no tooltip.
        /// </summary>
        private bool extensionHandledMouse = false;
        /// <summary>
        /// While true, HitType reports ToolZoom or ToolDraw, and InvalidateScroll erases and
        /// redraws the track feedback around its work.
        /// </summary>
        private bool drawingTrack;

        /// <summary>
        /// Track rectangle in client coordinates: left and top hold the anchor, and MouseTracking
        /// moves right and bottom. It is drawn with reversible XOR drawing, so drawing it twice
        /// erases it.
        /// </summary>
        private RECT trackRect;

        /// <summary>
        /// Non-null while the bouncing marker shown after a Ctrl double-click is active; OnPaint
        /// then adds a watermark and the marker on top of the chart.
        /// </summary>
        private BouncingMarker bouncingMarker = null;

        /// <summary>
        /// Kept so that HookHighlight(false) can remove the same delegate it added.
        /// </summary>
        private HighlightEventHandler highlightHandler;

        private IHighlightManager highlightManager;


        /// <summary>
        /// Win32 ScrollWindowEx: shifts the pixels of a window area by dx and dy, clipped to
        /// prcClip, and returns the uncovered region in prcUpdate.
        /// </summary>
        [DllImport("user32", EntryPoint = "ScrollWindowEx")]
        private static extern int ScrollWindowEx(IntPtr hWnd, int dx, int dy, ref ScrollRect prcScroll, ref ScrollRect prcClip, IntPtr hrgnUpdate, out ScrollRect prcUpdate, int flags);

        /// <summary>
        /// Wires the panel to its chart; the highlight manager must be read from the owner before
        /// HookHighlight subscribes to its event.
        /// </summary>
        public ChartPanel(Chart chart)
        {
            SuspendLayout();
            Owner = chart;
            ChartData = Owner.acx;
            // User painting with AllPaintingInWmPaint and double buffering puts all drawing in
            // OnPaint on an off-screen buffer, so the background is not erased separately.
            SetStyle(
                ControlStyles.UserPaint |
                ControlStyles.StandardClick |
                ControlStyles.StandardDoubleClick |
                ControlStyles.AllPaintingInWmPaint |
                ControlStyles.DoubleBuffer,
                true
                );
            // The panel never takes focus itself; OnMouseDown focuses the owning chart instead.
            SetStyle(
                ControlStyles.Selectable,
                false
                );
            Tips = new ToolTipManager(this);
            extensionHandledMouse = false;
            highlightManager = Owner.Highlight;
            // Tooltips stay up for 30000 ms, that is 30 seconds, before auto-hiding.
            Tips.ToolTip.AutoPopDelay = 30000;
            HookHighlight(true);
            ResumeLayout();
        }

        /// <summary>
        /// Only an explicit dispose releases the tooltip manager; finalizer runs leave it alone.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                Tips.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Supplies tooltip text for a point: the hit object's ToolTip string, which Owner.OnGetTip
        /// can replace. Returns false when the point hits only the panel background, or when an
        /// extension handled the last mouse move, in which case the text is also emptied.
        /// </summary>
        bool IHitTester.HitTest2(Point point, ref string @string)
        {
            if (extensionHandledMouse)
            {
                @string = string.Empty;
                return false;
            }
            
            object tag = null;
            IUIObject uiobj = this.HitTestPoint(point.X, point.Y, ref tag);
            @string = uiobj.GetString(UIString.ToolTip);
			GetTipEventArgs e = new GetTipEventArgs(uiobj, @string);
            Owner.OnGetTip(e);
			if (e.TipChanged)
			{
				@string = e.TipText;
			}
				
			return (uiobj != this);
        }

        /// <summary>
        /// Tells the highlight manager what the pointer is over. Only series and data point hits
        /// with a Point tag count. For non-pie galleries whose series count (the Owner.abp.aqc
        /// value HitTestGallery also uses) exceeds Owner.ade.MV(), the whole series is highlighted;
        /// otherwise the single point is, upgraded to PointAttr when Owner.adh has attributes for
        /// that series and point.
        /// </summary>
        bool SysaVo.ChartFX.Base.IHighlightSource.IsHighlight(Point point, SysaVo.ChartFX.Base.HighlightEventArgs e)
        {
            object tag = null;
            IUIObject uiobj = this.HitTestPoint(point.X, point.Y, ref tag);
            if ((uiobj.HitType == HitType.Series) || (uiobj.HitType == HitType.DataPoint))
            {
                if (tag == null)
                {
                    return false;
                }
                Point point1 = (Point) tag;
                e.Series = point1.X;
                e.Point = point1.Y;
                if (
                    ((ChartData.m_dwTypeProp & GalleryProp.PIE) == 0) && 
                    (Owner.abp.aqc > Owner.ade.MV())
                    )
                {
                    e.Mode = HighlightModes.Series;
                }
                else
                {
                    e.Mode = HighlightModes.DataPoint;
                    if (Owner.adh != null)
                    {
                        PointAttributes attributes = Owner.adh.I0(point1.X, point1.Y);
                        if (attributes != null)
                        {
                            e.Mode = HighlightModes.PointAttr;
                            e.Attributes = attributes;
                        }
                    }
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Restarts hover detection so that OnMouseHover can fire again for the next pause.
        /// </summary>
        void SysaVo.ChartFX.Base.IHighlightSource.ResetMouse()
        {
            ResetMouseHover();
        }

        /// <summary>
        /// Tooltips are active only when the chart enables them and no drag is in progress.
        /// </summary>
        bool IHitTester.IsActive()
        {
            return (Owner.ShowTips && (TrackTarget == null));
        }

        /// <summary>
        /// Drawing order matters: adornments paint first and shrink clientRectangle by reference,
        /// pending layers render into what remains, and Owner.EM draws last using the bars the
        /// adornment step returned. The bouncing marker, when shown, is painted over everything
        /// after a watermark drawn at 0.4.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            Rectangle clientRectangle = base.ClientRectangle;
            IGraphicsEx gx = new GraphicsEx(e.Graphics, false, this);
            PaintBar bars = Owner.aea.PaintAdornment(gx, ref clientRectangle, PaintBar.AdornmentsAndEvaluator);
            ChartData.RenderPendingLayers(gx, false, ref clientRectangle, 0);
            Owner.EM(bars, gx, ref clientRectangle);
            if (bouncingMarker != null)
            {
                Owner.acx.DrawWatermark(gx, 0.4f);
                bouncingMarker.Paint(e.Graphics);
            }
            gx.Dispose();
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            // Start from the full client area; a drawing-area adornment below may shrink it.
            ClientBounds = base.ClientRectangle;
            IFrame aea = Owner.aea;
            // Only a frame without a full border lets its adornment lay out the drawing area, and
            // RecalcLayout writes the result straight into ClientBounds.
            if (!aea.FullBorder)
            {
                IAdornment adornment = aea.Adornment;
                if (adornment != null)
                {
                    Rectangle destRect = ClientBounds;
                    adornment.RecalcLayout(AdornmentItem.DrawingArea, ref ClientBounds, ref destRect, 0);
                }
            }
            // Any size change forces scales to be recomputed and the panel, with its children, to
            // repaint.
            MarkScaleDirty(true);
        }

        /// <summary>
        /// Sets the Recalc flag so the next paint recomputes scales; with b true it also
        /// invalidates this control and its children, and with false only the flag is set.
        /// </summary>
        internal void MarkScaleDirty(bool b)
        {
            ChartData.m_dwFlags |= ScaleFlags.Recalc;
            if (b)
            {
                Invalidate(true);
            }
        }

        /// <summary>
        /// Subscribes or unsubscribes the highlight handler. The delegate is created once and
        /// reused, but each call with true adds another subscription, so add and remove calls must
        /// pair.
        /// </summary>
        private void HookHighlight(bool add)
        {
            if (add)
            {
                if (highlightHandler == null)
                {
                    highlightHandler = new HighlightEventHandler(OnHighlighted);
                }
                highlightManager.Highlighted += highlightHandler;
            }
            else
            {
                highlightManager.Highlighted -= highlightHandler;
                highlightHandler = null;
            }
        }

        /// <summary>
        /// Repaints after highlight changes. Queued notifications are ignored. A repaint happens
        /// for any Refresh flag, or for ClearPoint together with ClearSeries or DataPoint; for
        /// example ClearPoint|DataPoint invalidates, while ClearPoint alone does not.
        /// </summary>
        private void OnHighlighted(object source, HighlightEventArgs e)
        {
            HighlightModes mode = e.Mode;
            if ((mode & HighlightModes.Queued) != 0)
            {
                return;
            }
            if (
                ((mode & (HighlightModes.RefreshData | HighlightModes.RefreshDataPoint | HighlightModes.RefreshSeries)) != 0) ||
                (((mode & HighlightModes.ClearPoint) != 0) && ((mode & (HighlightModes.ClearSeries | HighlightModes.DataPoint)) != 0))
                )
            {
                Invalidate();
            }
        }

        /// <summary>
        /// Finds the series and point under (nX, nY). Axis items are checked first. A point outside
        /// the plot then returns the panel. Inside, the right series cell is chosen, its attributes
        /// are loaded into cjInst, and the gallery decides the hit. A hit that the gallery did not
        /// map to its own object is wrapped in a PointHitTarget, and objTag receives Point(series,
        /// point).
        /// </summary>
        private IUIObject HitTestGallery(MarkerPaint cjInst, bool b, int nX, int nY, ref object objTag)
        {
            int nOfSeries, i;

            // With bAxes false, HitTestAxes can only match through Owner.adk, and only for points
            // outside the plot.
            IUIObject obj2 = HitTestAxes(cjInst, b, nX, nY, false, ref objTag);
            if (obj2 != null)
            {
                return obj2;
            }
            if (!b)
            {
                return this;
            }
            nOfSeries = Owner.abp.aqc;
            // Pie galleries, and galleries with linked axes, draw several visible series as a grid
            // of cells, so the cell under the pointer picks the series.
            if (
                (ChartData.m_nVisibleSeries > 1) && 
                 ((((ChartData.m_dwTypeProp & GalleryProp.PIE) != 0) || 
                  (cjInst.IsMulti(MultiFlag.LinkedAxes))))
                 )
            {
                int wsp, hsp, hrg, vrg, numHsp, numVsp, numSeries, nCount;
                SeriesAttributes sa;

                // hrg is the number of grid columns and vrg the rows rounded up. For example, 5
                // cells and 3 columns give (5+2)/3 = 2 rows; a 300 by 200 plot then has 100 by 100
                // cells, and a point at offset (250, 150) lies in column 2, row 1, which is cell
                // 1*3+2 = 5.
                numSeries = (ChartData.m_nVisibleSeries - ChartData.m_nDepth) + 1;
                hrg = cjInst.ComputeGridColumns();
                vrg = (numSeries + hrg - 1)/hrg;
                wsp = (ChartData.m_rcChart.right - ChartData.m_rcChart.left)/hrg;
                hsp = (ChartData.m_rcChart.bottom - ChartData.m_rcChart.top)/vrg;
                numHsp = (nX - ChartData.m_rcChart.left)/wsp;
                numVsp = (nY - ChartData.m_rcChart.top)/hsp;
                numSeries = (numVsp*hrg) + numHsp;
                // When series are linked or some are hidden, cells don't map to series by plain
                // division. The loop walks series in steps of each attribute's series count,
                // counts visible ones, and stops on the cell's series, leaving its index in i.
                if (
                    ((cjInst.IsMulti(MultiFlag.LinkedAxes) || (ChartData.m_nVisibleSeries != nOfSeries))))
                {
                    nCount = 0;
                    for (i = 0; i < nOfSeries; i += sa.GetSeriesCount())
                    {
                        sa = Owner.F1(cjInst, i, SysaVo.ChartFX.Base.MultiFlag.Predefined);
                        if (sa.Visible)
                        {
                            if (nCount >= numSeries)
                            {
                                break;
                            }
                            nCount++;
                        }
                    }
                    cjInst.m_nCurSer = i;
                }
                else
                {
                    // Otherwise each cell holds a fixed number of series, so the cell index
                    // divided by that number gives the series.
                    cjInst.m_nCurSer = numSeries/cjInst.seriesAttributes.GetReqSeries();
                }
                cjInst.m_nFirstSer = cjInst.m_nLastSer = cjInst.m_nCurSer;
                // A cell past the last series, such as an empty slot at the end of the grid,
                // counts as a hit on the panel background.
                if (cjInst.m_nCurSer >= nOfSeries)
                {
                    return this;
                }
                cjInst.SetCellRect(hrg, numSeries, cjInst.seriesAttributes.m_nVolume);
            }
            else
            {
                // A single-cell gallery uses the chart's own first and last series and the whole
                // plot as one cell.
                cjInst.m_nCurSer = cjInst.m_nFirstSer = ChartData.m_nFirstSer;
                cjInst.m_nLastSer = ChartData.m_nLastSer;
                cjInst.SetCellRect(1, -1, 100);
            }
            cjInst.SelectSeriesAttributes(cjInst.m_nCurSer);
            cjInst.UpdateLabelFont(true);
            bool flag = false;
            IUIObject obj = this;
            int nMethod = cjInst.seriesAttributes.m_nGalleryIndex;
            IGalleryType pGalleryType = cjInst.seriesAttributes.m_pGalleryType;
            IGalleryTypeHitTest test = pGalleryType as IGalleryTypeHitTest;
            int paintCount, paintFlags;
            // Galleries with their own hit test decide directly and may replace obj. Other
            // galleries are painted against the detecting painter with perspective reset, and a
            // paint that reports zero count and zero flags is taken as a hit.
            if (test != null)
            {
                if (test.HitTest(nMethod, (PaintMarkBase)cjInst, nX, nY, ref obj))
                {
                    if (((obj != null) && (obj != this)))
                    {
                        objTag = new Point(cjInst.m_nCurSer, cjInst.m_nCurVal);
                    }
                    flag = true;
                }
            }
            else
            {
                cjInst.m_bAxis = false;
                cjInst.SaveAndResetPerspective();
                pGalleryType.Paint(nMethod, (PaintMarkBase)cjInst, out paintCount, out paintFlags);
                cjInst.RestorePerspective();
                if ((paintCount == 0) && (paintFlags == 0))
                {
                    flag = true;
                }
            }
            if (flag && (obj == this))
            {
                PointHitTarget bh1 = new PointHitTarget(Owner, cjInst.m_nCurSer, cjInst.m_nCurVal);
                // An ArrayElement paint hit the series as a whole; otherwise a single data point
                // was hit.
                bh1.HitKind = ((cjInst.m_flags & PaintMarkFlags.ArrayElement) == 0) ? HitType.DataPoint : HitType.Series;
                objTag = new Point(bh1.SeriesIndex, bh1.PointIndex);
                obj = bh1;
            }
            return obj;
        }

        /// <summary>
        /// Computes the band one marker slot (cjInst.m_nCurVal) covers across the plot. With bReq
        /// true it finds the marker position, returns the band in rcHit and returns false; with
        /// bReq false rcHit is empty and the result says whether point lies in the band. bControl
        /// chooses the control rectangle instead of the chart rectangle for the band's extent.
        /// </summary>
        internal bool HitTestMarker(MarkerPaint cjInst, Point point, bool bReq, out Rectangle rcHit, bool bControl)
        {
            RECT rect = default(RECT), rect2;
            int nSpacing, coord;
            int num4;

            // The band is one slot wide plus a pixel; the last visible marker of a HORIZ gallery
            // gets a 1-pixel band instead.
            if (
                (cjInst.m_nCurVal == (ChartData.m_nScrollPos + (ChartData.m_nNumMark - 1))) && 
                ((cjInst.m_dwTypeProp & GalleryProp.HORIZ) != 0)
                )
            {
                num4 = 1;
            }
            else
            {
                num4 = ChartData.m_xyDist + 1;
            }
            // For HORIZ galleries the band's direction follows the sign of the slot increment, and
            // the sign is reversed while detecting.
            if ((cjInst.m_dwTypeProp & GalleryProp.HORIZ) != 0)
            {
                if (((cjInst.m_xyIncre < 0) && !cjInst.m_bDetecting) || ((cjInst.m_xyIncre > 0) && cjInst.m_bDetecting))
                {
                    num4 = -num4;
                }
            }
            rect2 = bControl ? ChartData.m_rcControl : ChartData.m_rcChart;
            if (bReq)
            {
                cjInst.m_xyIndex = cjInst.GetMarkerPos(cjInst.m_nIndex, cjInst.m_nCurSer, cjInst.m_nCurVal, out cjInst.m_dXValue);
                cjInst.m_p3DMarker.z = 0;
                cjInst.m_zWidth = ChartData.m_zMax;
            }
            coord = cjInst.m_xyIndex;
            // X-data galleries that are not HORIZ center the band on the marker; for example, a
            // slot distance of 20 with m_iXsig of 1 moves coord 10 pixels left.
            if (
                ((cjInst.m_dwTypeProp & GalleryProp.X_DATA) != 0) && 
                ((cjInst.m_dwTypeProp & GalleryProp.HORIZ) == 0)
                )
            {
                coord -= (ChartData.m_iXsig*ChartData.m_xyDist)/2;
            }
            // Area galleries are 3D: the band is a box from coord to coord+num4 across the plot,
            // with depth from z to z+m_zWidth. Its 8 corners are projected and their bounding box
            // taken, with the minimum starting large and the maximum at 0 so the projected corners
            // replace them.
            if (cjInst.IsType(ChartType.Area))
            {
                Point  point3;
                Point3D[] pointd = new Point3D[8];
                rect.left = 0x4e20;
                rect.top = 0x4e20;
                rect.right = 0;
                rect.bottom = 0;
                if (!ChartData.m_bHorizontal)
                {
                    pointd[0].x = coord;
                    pointd[0].y = rect2.top;
                    pointd[0].z = cjInst.m_p3DMarker.z;
                    pointd[1].x = pointd[0].x + num4;
                    pointd[1].y = pointd[0].y;
                    pointd[1].z = pointd[0].z;
                    pointd[2].x = pointd[0].x;
                    pointd[2].y = pointd[0].y;
                    pointd[2].z = pointd[0].z + cjInst.m_zWidth;
                    pointd[3].x = pointd[1].x;
                    pointd[3].y = pointd[1].y;
                    pointd[3].z = pointd[2].z;
                    pointd[4].x = pointd[0].x;
                    pointd[4].y = rect2.bottom;
                    pointd[4].z = pointd[0].z;
                    pointd[5].x = pointd[1].x;
                    pointd[5].y = pointd[4].y;
                    pointd[5].z = pointd[1].z;
                    pointd[6].x = pointd[2].x;
                    pointd[6].y = pointd[4].y;
                    pointd[6].z = pointd[2].z;
                    pointd[7].x = pointd[3].x;
                    pointd[7].y = pointd[4].y;
                    pointd[7].z = pointd[3].z;
                }
                else
                {
                    pointd[0].x = rect2.left;
                    pointd[0].y = coord;
                    pointd[0].z = cjInst.m_p3DMarker.z;
                    pointd[1].x = pointd[0].x;
                    pointd[1].y = pointd[0].y - num4;
                    pointd[1].z = pointd[0].z;
                    pointd[2].x = pointd[0].x;
                    pointd[2].y = pointd[0].y;
                    pointd[2].z = pointd[0].z + cjInst.m_zWidth;
                    pointd[3].x = pointd[1].x;
                    pointd[3].y = pointd[1].y;
                    pointd[3].z = pointd[2].z;
                    pointd[4].x = rect2.right;
                    pointd[4].y = pointd[0].y;
                    pointd[4].z = pointd[0].z;
                    pointd[5].x = rect2.right;
                    pointd[5].y = pointd[1].y;
                    pointd[5].z = pointd[1].z;
                    pointd[6].x = rect2.right;
                    pointd[6].y = pointd[2].y;
                    pointd[6].z = pointd[2].z;
                    pointd[7].x = rect2.right;
                    pointd[7].y = pointd[3].y;
                    pointd[7].z = pointd[3].z;
                }
                for (nSpacing = 0; nSpacing < 8; nSpacing++)
                {
                    point3 = cjInst.m_px3D.Proyect(ref pointd[nSpacing]);
                    if (point3.X > rect.right)
                    {
                        rect.right = point3.X;
                    }
                    if (point3.X < rect.left)
                    {
                        rect.left = point3.X;
                    }
                    if (point3.Y > rect.bottom)
                    {
                        rect.bottom = point3.Y;
                    }
                    if (point3.Y < rect.top)
                    {
                        rect.top = point3.Y;
                    }
                }
            }
            else if (ChartData.m_bHorizontal)
            {
                rect.left = rect2.left;
                rect.right = rect2.right;
                rect.bottom = coord;
                rect.top = rect.bottom - num4;
            }
            else
            {
                // Vertical charts use a full-height band starting at coord and num4 pixels wide.
                rect.left = coord;
                rect.right = coord + num4;
                rect.top = rect2.top;
                rect.bottom = rect2.bottom;
            }
            if (bReq)
            {
                rcHit = (Rectangle)rect;
                return false;
            }
            rcHit = Rectangle.Empty;
            return rect.Contains(point);
        }

        /// <summary>
        /// Asks the axis-related helpers for a hit and returns the first non-null answer, or null.
        /// With bAxes set (unless the gallery uses axis defaults), Owner.adc.KA is tried, then, for
        /// points inside the plot, Owner.adi.RI and Owner.adj.LC. For points outside the plot,
        /// Owner.adk.RT is tried in any case.
        /// </summary>
        private IUIObject HitTestAxes(MarkerPaint cjInst, bool inside, int nX, int nY, bool bAxes, ref object objTag)
        {
            IUIObject obj;
            Rectangle[] clips = ChartData.GetMarginRects();
            if (
                bAxes &&
            !cjInst.IsTypeEx(ChartTypeEx.UseAxisDefaults))
            {
                obj = Owner.adc.KA(cjInst, clips, nX, nY, ref objTag);
                if (obj != null)
                {
                    return obj;
                }
                if (inside)
                {
                    if (Owner.adi != null)
                    {
                        obj = Owner.adi.RI(cjInst);
                        if (obj != null)
                        {
                            return obj;
                        }
                    }
                    if (Owner.adj != null)
                    {
                        obj = Owner.adj.LC(cjInst, true);
                        if (obj != null)
                        {
                            return obj;
                        }
                    }
                }
            }
            if (!inside && (Owner.adk != null))
            {
                obj = Owner.adk.RT(cjInst, clips);
                if (obj != null)
                {
                    return obj;
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the object Owner.adj.LC reports for the painter with false, or null when
        /// Owner.adj is null or reports nothing.
        /// </summary>
        private IUIObject HitTestOverlay(MarkerPaint b, bool d, bool e)
        {
            if (Owner.adj != null)
            {
                IUIObject obj2 = Owner.adj.LC(b, false);
                if (obj2 != null)
                {
                    return obj2;
                }
            }
            return null;
        }

        /// <summary>
        /// Central hit test used by every mouse handler. It clears objTag and HitKind, returns the
        /// panel when Owner.FA() reports evaluator flags, and lets Owner.abz claim the point first.
        /// Otherwise a detecting painter is set up at the point, and HitTestGallery or, for gap
        /// galleries, HC resolves it. EndPaint and Restore run in both branches.
        /// </summary>
        internal IUIObject HitTestPoint(int nX, int nY, ref object objTag)
        {
            objTag = null;
            HitKind = HitType.None;
            if (Owner.FA() != EvaluatorFlags.None)
            {
                return this;
            }
            IUIObject obj = Owner.abz.HitTest(nX, nY);
            if ((obj != null) && (obj.HitType != HitType.None))
            {
                return obj;
            }
            bool inside;
            Point point = new Point(nX, nY);
            // The plot rectangle is grown by the 3D depth offset to the right and upward. For
            // example, a plot at (10, 20) sized 100 by 100 with m_zDesp 8 becomes y 12 to 120 and
            // x 10 to 118.
            Rectangle rect = new Rectangle(ChartData.m_rcChart.left, ChartData.m_rcChart.top, ChartData.m_rcChart.Width, ChartData.m_rcChart.Height);
            rect.Width += ChartData.m_zDesp;
            rect.Height += ChartData.m_zDesp;
            rect.Y -= ChartData.m_zDesp;
            inside = rect.Contains(point.X, point.Y);
            Rectangle r = DisplayRectangle;
              MarkerPaint cjInst = new MarkerPaint(Owner, true, true);
              cjInst.InitDetectBitmap(nX, nY);
            if (inside && ((ChartData.m_dwTypeProp & GalleryProp.HASGAP) != 0))
            {
                HitKind = HitType.Inside;
            }
            // When the detecting paint can't start, the point counts as a hit on the panel
            // background.
            if (!cjInst.BeginPaint(true))
            {
                obj = this;
            }
            else
            {
                // The detecting painter draws in plain black with a border at least 3 pixels wide,
                // or the chart's border width if wider; that pen is disposed once the gallery hit
                // test is done.
                cjInst.m_penBorder = DrawingUtils.CreatePen(System.Drawing.Color.Black, Math.Max(3, Owner.ade.m_Border.Width));
                cjInst.m_brushFill = Brushes.Black;
                cjInst.m_penMarker = Pens.Black;
                cjInst.m_penMarkerLeft = Pens.Black;
                if ((cjInst.m_dwTypeProp & GalleryProp.HASGAP) == 0)
                {
                    obj = this.HitTestGallery(cjInst, inside, nX, nY, ref objTag);
                }
                else
                {
                    obj = this.HC(cjInst, inside, nX, nY, ref point, ref objTag);
                }
                cjInst.m_penBorder.Dispose();
            }
            cjInst.EndPaint();
            cjInst.Restore();
            return obj;
        }

        /// <summary>
        /// Wraps HitTestPoint for IHitTest callers; type is left unchanged when no object is
        /// returned.
        /// </summary>
        object SysaVo.ChartFX.Base.IHitTest.HitTest(int x, int y, ref object extra, ref HitType type)
        {
            IUIObject obj = this.HitTestPoint(x, y, ref extra);
            if (obj != null)
            {
                type = obj.HitType;
            }
            return obj;
        }

        /// <summary>
        /// Returns whether mouse-down handling should go on. With a marker showing, any click
        /// removes it, restores double buffering to whether data dragging is allowed, repaints, and
        /// lets the click continue. A Ctrl double-click creates the marker with double buffering
        /// forced on and consumes the click.
        /// </summary>
        private bool ToggleBouncingMarker(MouseEventArgs e)
        {
            if (bouncingMarker != null)
            {
                bouncingMarker.Dispose();
                SetStyle(ControlStyles.DoubleBuffer, (Owner.abt & ChartTypeEx.AllowDataDraging) != ChartTypeEx.None);
                bouncingMarker = null;
                Refresh();
                return true;
            }
            if (DrawingUtils.IsControlDoubleClick(e))
            {
                SetStyle(ControlStyles.DoubleBuffer, true);
                bouncingMarker = new BouncingMarker(this, Owner.acd, 2);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Returns the panel to idle: arrow cursor, no extension hold, no track drawing and no
        /// track target.
        /// </summary>
        internal void ResetTracking()
        {
            SetArrowCursor();
            extensionHandledMouse = false;
            drawingTrack = false;
            TrackTarget = null;
        }

        /// <summary>
        /// With Swap2Buttons set, the arguments passed to chart events are translated; elsewhere
        /// the handlers keep reading e.Button and coordinates from the untranslated e.
        /// </summary>
        private MouseEventArgs TranslateMouseArgs(MouseEventArgs e)
        {
            MouseEventArgs args = e;
            if ((Owner.abt & ChartTypeEx.Swap2Buttons) != ChartTypeEx.None)
            {
                args = DrawingUtils.TranslateMouseEvent(this, e);
            }
            return args;
        }

        /// <summary>
        /// Mouse-down flow: focus the chart, drop the click when Owner.act.R0() is true (after
        /// showing the upgrade dialog) or a drag is running, let the bouncing marker and then an
        /// extension consume it, hit test, raise the chart's MouseDown or DoubleClick, and finally,
        /// for a plain left click, try to start a drag.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Owner.Focus();
            if (Owner.act.R0())
            {
                DevStudioAdornment.ShowUpgradeDialog(Owner);
                return;
            }
            if (TrackTarget != null)
            {
                return;
            }
            if (!ToggleBouncingMarker(e))
            {
                return;
            }
            // A click count of 1 raises MouseDown; any higher count raises DoubleClick instead.
            int num = DrawingUtils.GetClickCount(e);
            if (
                (Owner.adr != null) && 
                 Owner.adr.InvokeExtensionMethod(TickKind.MouseX, IMouseXMethod.OnMouseDown, new object[] {e
            }
                ))
            {
                return;
            }
            // The highlight manager is locked for the hit test and the event, and the matching
            // Lock(-1) releases it; the two calls must stay balanced.
            if (highlightManager != null)
            {
                highlightManager.Lock(1);
            }
            IUIObject @object = this.HitTestPoint(e.X, e.Y, ref HitTag);
            MouseEventArgs args = this.TranslateMouseArgs(e);
            MouseEventArgsX ex = new MouseEventArgsX(args, @object, HitTag);
            if (num == 1)
            {
                Owner.OnMouseDown(ex);
            }
            else
            {
                Owner.OnDoubleClick(ex);
            }
            if (highlightManager != null)
            {
                highlightManager.Lock(-1);
            }
            // A handled event leaves HitObject and TrackTarget as they were before this click.
            if (ex.HandledFlag)
            {
                return;
            }
            HitObject = @object;
            TrackTarget = null;
            if ((e.Button == MouseButtons.Left) && (num == 1))
            {
                // In zoom or crosshair mode, a hit object that won't track hands the drag to the
                // panel itself, whose MouseTrack accepts in these modes, so a drag can start
                // anywhere.
                if (Owner.abw || Owner.CrossHairs)
                {
                    if (!@object.MouseTrack(e.X, e.Y))
                    {
                        HitObject = this;
                        HitTag = null;
                    }
                }
                // The tracking object must implement IUIObjectTrack for this cast; BeginMouseTrack
                // returns the direction that picks the cursor.
                if (HitObject.MouseTrack(e.X, e.Y))
                {
                    TrackTarget = (IUIObjectTrack) HitObject;
                    this.SetTrackCursor(TrackTarget.BeginMouseTrack(e.X, e.Y));
                }
            }
        }

        /// <summary>
        /// Mouse-up flow: a left release clears highlighting, then the chart's MouseUp gets the
        /// object stored at mouse down. A right release shows a context menu, an active drag ends,
        /// or a URL on the hit object is followed. Non-left releases during a drag, and releases an
        /// extension consumes, end here without touching the stored state.
        /// </summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if ((e.Button == MouseButtons.Left) && (highlightManager != null))
            {
                highlightManager.ClearHighlight(null);
                highlightManager.IgnoreNext(this);
            }
            if (((TrackTarget != null) && (e.Button != MouseButtons.Left)) ||
                    ((Owner.adr != null) &&
                    Owner.adr.InvokeExtensionMethod(TickKind.MouseX, IMouseXMethod.OnMouseUp, new object[] {
					e
				})))
            {
                return;
            }
            MouseEventArgs args = this.TranslateMouseArgs(e);
            MouseEventArgsX ex = new MouseEventArgsX(args, HitObject, HitTag);
            Owner.OnMouseUp(ex);
            // A handled event, or no stored object, leaves HitObject and HitTag uncleared.
            if (ex.HandledFlag || (HitObject == null))
            {
                return;
            }
            if (e.Button == MouseButtons.Right)
            {
                this.ShowContextMenu(e);
            }
            else if (TrackTarget != null)
            {
                TrackTarget.EndMouseTrack(e.X, e.Y);
                this.SetArrowCursor();
                TrackTarget = null;
            }
            else if ((Owner.acj & ChartPaintFlags.HasUrls) != 0)
            {
                object tag = HitObject.GetValue(UIValue.Tag);
                if (tag != null)
                {
                    Owner.OnProcessUrl(HitObject);
                }
            }
            HitObject = null;
            HitTag = null;
        }

        /// <summary>
        /// Mouse-move flow: tooltips and highlighting always see the move unless an extension
        /// consumes it. The chart's MouseMove gets the track target, which must also be an
        /// IUIObject, or null. Unless handled, the move feeds the active drag or, on charts with
        /// URLs, sets a hand cursor over objects whose tag is an ILink with a non-null FinalUrl.
        /// </summary>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            Tips.OnMouseMoved();
            if ((Owner.adr != null) && Owner.adr.InvokeExtensionMethod(TickKind.MouseX, IMouseXMethod.OnMouseMove, new object[] {
				e
			}))
            {
                extensionHandledMouse = true;
                return;
            }
            extensionHandledMouse = false;
            if (highlightManager != null)
            {
                highlightManager.OnMouseMove(e.X, e.Y, this);
            }
            MouseEventArgs args = this.TranslateMouseArgs(e);
            MouseEventArgsX ex = new MouseEventArgsX(args, (IUIObject)TrackTarget, HitTag);
            Owner.OnMouseMove(ex);
            if (!ex.HandledFlag)
            {
                if (TrackTarget != null)
                {
                    TrackTarget.MouseTracking(e.X, e.Y);
                }
                else if ((Owner.acj & ChartPaintFlags.HasUrls) != 0)
                {
                    object tag = null;
                    ILink link = null;
                    IUIObject @object = this.HitTestPoint(e.X, e.Y, ref tag);
                    if (@object != this)
                    {
                        link = @object.GetValue(UIValue.Tag) as ILink;
                        if ((link != null) && (link.FinalUrl == null))
                        {
                            link = null;
                        }
                    }
                    if (link != null)
                    {
                        this.SetHandCursor();
                    }
                    else
                    {
                        this.SetArrowCursor();
                    }
                }
            }
        }

        /// <summary>
        /// The panel background has no tooltip text, so HitTest2 yields an empty tip there unless
        /// OnGetTip supplies one.
        /// </summary>
        string SysaVo.ChartFX.Base.IUIObject.GetString(UIString id)
        {
            return string.Empty;
        }

        /// <summary>
        /// Colors for the background hit: the chart's inside color when the last hit test marked
        /// the point Inside, otherwise the chart's back color; the shadow is black, and any other
        /// value is null.
        /// </summary>
        object SysaVo.ChartFX.Base.IUIObject.GetValue(UIValue id)
        {
            switch (id)
            {
                case UIValue.Color:
                    if (HitKind == HitType.Inside)
                    {
                        return Owner.InsideColor;
                    }
                    return ((Control)Owner).BackColor;

                case UIValue.ShadowColor:
                    return Color.Black;
            }
            return null;
        }

        
        /// <summary>
        /// Routes context-menu commands to the object that was clicked. Events whose extra object
        /// is the panel are dropped, since forwarding them would call this method again. When
        /// Owner.ael.HandleCommand accepts an Accept notification, the clicked object handles it
        /// with bContinue cleared, and setting bContinue hands the command back to
        /// Owner.ael.OnCommand.
        /// </summary>
        void SysaVo.ChartFX.Base.IUIObject.OnCommandEvent(object sender, CommandsEventArgs e)
        {
            if (this == e.objExtra)
            {
                return;
            }
            if (!Owner.ael.HandleCommand(e))
            {
                return;
            }
            if (e.nNotify == CommandEventNotify.Accept)
            {
                IUIObject objExtra = e.objExtra as IUIObject;
                if (objExtra != null)
                {
                    e.bContinue = false;
                    objExtra.OnCommandEvent(sender, e);
                    if (e.bContinue)
                    {
                        Owner.ael.OnCommand(null, e);
                    }
                }
            }
        }

        /// <summary>
        /// Enables the command at position 0x1e only when AllowEdit is set, and returns menu 0x25
        /// for the background; ShowContextMenu treats -1 as no menu.
        /// </summary>
        int SysaVo.ChartFX.Base.IUIObject.GetCommandMenu(object extra, int x,int y)
        {
            ICommandBar commands = ChartData.OwnerChart.Commands;
            commands.GetCommandFromPos(0x1e).Enabled = Owner.EY(ChartStyle.AllowEdit);
            return 0x25;
        }

        /// <summary>
        /// While a track is drawn, this reports ToolZoom in zoom mode and ToolDraw otherwise; at
        /// other times it reports the last hit test's HitKind.
        /// </summary>
        HitType SysaVo.ChartFX.Base.IUIObject.HitType
        {
            get
            {
                if (!drawingTrack)
                {
                    return HitKind;
                }
                if (!Owner.abw)
                {
                    return HitType.ToolDraw;
                }
                return HitType.ToolZoom;
            }
        }
        
        /// <summary>
        /// The panel itself accepts a drag only in zoom or crosshair mode.
        /// </summary>
        bool SysaVo.ChartFX.Base.IUIObject.MouseTrack(int x, int y)
        {
            return ((Owner.abw || Owner.CrossHairs));
        }

        /// <summary>
        /// Toggles the reversible track feedback on screen, doing nothing for an empty rectangle
        /// and ignoring any exception; because XOR drawing repeats to erase, calls must come in
        /// pairs.
        /// </summary>
        private void DrawTrackFeedback()
        {
            if (trackRect.IsEmpty())
            {
                return;
            }
            try
            {
                DrawTrackFeedbackCore();
            }
            catch { }
        }

        /// <summary>
        /// ControlPaint's reversible drawing uses screen coordinates, so both rectangles are
        /// converted first. Zoom mode draws a dashed frame around the track rectangle; crosshair
        /// mode draws a horizontal line at its bottom across the control's width and a vertical
        /// line at its right edge across the control's height.
        /// </summary>
        private void DrawTrackFeedbackCore()
        {
            Rectangle rectangle = base.RectangleToScreen((Rectangle)ChartData.m_rcControl);
            Rectangle rectangle2 = base.RectangleToScreen((Rectangle)trackRect);
            if (Owner.abw)
            {
                ControlPaint.DrawReversibleFrame(
                    rectangle2,
                    Color.Transparent,
                    FrameStyle.Dashed
                    );
            }
            else
            {
                ControlPaint.DrawReversibleLine(
                    new Point(rectangle.Left, rectangle2.Bottom),
                    new Point(rectangle.Right, rectangle2.Bottom),
                    Color.Transparent
                    );
                ControlPaint.DrawReversibleLine(
                    new Point(rectangle2.Right, rectangle.Top),
                    new Point(rectangle2.Right, rectangle.Bottom),
                    Color.Transparent
                    );
            }
        }

        /// <summary>
        /// Keeps the moving corner inside the control rectangle; for example, a control of (0,
        /// 0)-(400, 300) turns a pointer at (450, -20) into (400, 0). The old feedback is erased,
        /// the corner updated, and the feedback redrawn.
        /// </summary>
        void SysaVo.ChartFX.Base.IUIObjectTrack.MouseTracking(int x, int y)
        {
            if (!ChartData.m_rcControl.Contains(new Point(x, y)))
            {
                x = Math.Min(x, ChartData.m_rcControl.right);
                x = Math.Max(x, ChartData.m_rcControl.left);
                y = Math.Min(y, ChartData.m_rcControl.bottom);
                y = Math.Max(y, ChartData.m_rcControl.top);
            }
            this.DrawTrackFeedback();
            trackRect.right = x;
            trackRect.bottom = y;
            if (!trackRect.IsEmpty())
            {
                base.RectangleToScreen((Rectangle)trackRect);
                this.DrawTrackFeedback();
            }
        }

        /// <summary>
        /// Zoom mode zooms to the rectangle from the anchor to the release point; otherwise the
        /// last crosshair is erased by drawing it once more.
        /// </summary>
        void SysaVo.ChartFX.Base.IUIObjectTrack.EndMouseTrack(int x, int y)
        {
            if (Owner.abw)
            {
                ZoomToTrackRect(trackRect.left, trackRect.top, x, y);
            }
            else if (!trackRect.IsEmpty())
            {
                try
                {
                    this.DrawTrackFeedbackCore();
                }
                catch { }
            }
            drawingTrack = false;
        }

        /// <summary>
        /// Repaints what a scroll of nIncr units changes. Zero does nothing. Helpers adw and adz
        /// are always invalidated. 3D charts, charts using X data, and charts whose type mask lacks
        /// bit 0x20000000 repaint fully; the rest invalidate only the plot band, the marker margins
        /// and the axis label ends.
        /// </summary>
        internal void InvalidateScroll(int nIncr, bool bScroll, bool bAxis)
        {
            ScrollRect bf, zero;
            int hrg, scroll;
            bool  horiz;
            double  z;
            Rectangle r;
            int vsp, height;

            if (nIncr == 0)
            {
                return;
            }
            var axisX = Owner.AxisX;
            // With bAxis the scroll unit is the X axis's minor step, taken as a magnitude;
            // otherwise one unit.
            z = (bAxis ? System.Math.Abs(axisX.minorStep) : 1);
            if (Owner.adw != null)
            {
                Owner.adw.Invalidate();
            }
            if (Owner.adz != null)
            {
                Owner.adz.Invalidate();
            }
            if ((((long)Owner.ade.m_dwTypeMask & 0x20000000L) == 0L) || Owner.Chart3D || ChartData.m_bUseXData)
            {
                base.Invalidate();
            }
            else
            {
                try
                {
                    // Track feedback is erased before invalidating and redrawn after, so the XOR
                    // pair stays balanced.
                    if (drawingTrack)
                    {
                        this.DrawTrackFeedback();
                    }
                    bf.Left = ChartData.m_rcChart.left;
                    bf.Top = ChartData.m_rcChart.top;
                    bf.Right = ChartData.m_rcChart.right;
                    bf.Bottom = ChartData.m_rcChart.bottom;
                    horiz = (ChartData.m_dwTypeProp & GalleryProp.X_DATA) != 0 && !ChartData.m_bUseXData;
                    // X-data galleries offset the band by half a slot and span one slot fewer;
                    // with slot distance 20 and 10 marks the span is 180 pixels, against 200
                    // otherwise.
                    hrg = horiz ? ChartData.m_xyDist / 2 : 0;
                    scroll = (-(int) (nIncr * z * axisX.pixelFactor));
                    height = horiz ? ChartData.m_xyDist * (ChartData.m_nNumMark - 1) : ChartData.m_xyDist * (ChartData.m_nNumMark);
                    int textWidth;
                    // When scrolling, the band is widened by the measured X-axis label extent;
                    // otherwise a fixed 6-pixel allowance is used.
                    if (bScroll)
                    {
                        using (var gx = new GraphicsEx(CreateGraphics()))
                        {
                            textWidth = axisX.MeasureExtent(gx, SetPropFlag.Draw);
                        }
                    }
                    else
                    {
                        textWidth = 6;
                    }
                    if (ChartData.m_bHorizontal)
                    {
                        bf.Left -= textWidth;
                        bf.Bottom -= hrg;
                        bf.Top = bf.Bottom - height + 1;
                        // Horizontal charts scroll vertically, so the shift goes into dy and its
                        // sign is flipped because screen Y grows downward. The same rectangle
                        // serves as scroll area and clip, so pixels never move outside the plot
                        // band.
                        // No user32 under Mono: the band is repainted instead of shifted.
                        base.Invalidate(new Rectangle(bf.Left, bf.Top, bf.Right - bf.Left, bf.Bottom - bf.Top));
                    }
                    else
                    {
                        // Vertical charts scroll horizontally, so the band extends down over the
                        // labels and runs the slot span to the right.
                        bf.Bottom += textWidth;
                        bf.Left += (hrg + 1);
                        bf.Right = bf.Left + height - 1;
                        base.Invalidate(new Rectangle(bf.Left, bf.Top, bf.Right - bf.Left, bf.Bottom - bf.Top));
                        r = new Rectangle(bf.Left, bf.Top, bf.Right - bf.Left, bf.Bottom - bf.Top);
                        int ms;
                        // Charts showing markers need extra margin of the marker size, since
                        // markers overhang the band's edges.
                        if ((ChartData.m_dwTypeProp & GalleryProp.MARKERS) == 0)
                        {
                            ms = 0;
                        }
                        else
                        {
                            ms = Owner.ade.m_nMarkerSize;
                        }
                        vsp = ms;
                        // Strips vsp+2 pixels wide are invalidated at both side edges, plus a
                        // strip 2*(vsp+1) pixels high along the top, and along the bottom when not
                        // scrolling; marker size 4 gives 10-pixel strips.
                        if (horiz)
                        {
                            r.X = (bf.Left - vsp) - 1;
                            r.Width = vsp + 2;
                            base.Invalidate(r);
                            r.X = bf.Right - 1;
                            r.Width = vsp + 2;
                            base.Invalidate(r);
                            r = new Rectangle(bf.Left - vsp - 1, bf.Top - vsp - 1, ((bf.Right - bf.Left) + ((vsp + 1) * 2)), (vsp + 1) * 2);
                            base.Invalidate(r);
                            if (!bScroll)
                            {
                                r.Y = bf.Bottom;
                                base.Invalidate(r);
                            }
                        }
                        // Scrolling also repaints the label area below the plot at both ends, one
                        // major step wide; for example, a step base of 1 at 20 pixels per unit
                        // gives 20 pixels.
                        if (bScroll)
                        {
                            r.Y = ChartData.m_rcChart.bottom + 1;
                            r.Height = ChartData.m_rcControl.bottom - r.Y;
                            int wc = (int)Math.Abs(axisX.stepBase * axisX.pixelFactor);
                            r.X = ChartData.m_rcControl.left;
                            r.Width = ChartData.m_rcChart.left + wc - r.X;
                            base.Invalidate(r);
                            r.X = ChartData.m_rcChart.right - wc;
                            r.Width = ChartData.m_rcControl.right - r.X;
                            base.Invalidate(r);
                        }
                    }
                    if (drawingTrack)
                    {
                        this.DrawTrackFeedback();
                    }
                }
                catch (SecurityException)
                {
                    Invalidate();
                }    
            }
        }

        /// <summary>
        /// Reports the drawing area left after adornment layout, not the full client rectangle.
        /// </summary>
        public override Rectangle DisplayRectangle
        {
            get
            {
                return ClientBounds;
            }
        }

        /// <summary>
        /// Exposes the protected SetStyle to other types in this assembly.
        /// </summary>
        internal void SetControlStyle(ControlStyles cs, bool b)
        {
            base.SetStyle(cs, b);
        }

        /// <summary>
        /// Any other direction leaves the cursor unchanged.
        /// </summary>
        private void SetTrackCursor(UITrackDirection dir)
        {
            switch (dir)
            {
                case UITrackDirection.Horizontal:
                    Cursor = Cursors.SizeWE;
                    break;

                case UITrackDirection.Vertical:
                    Cursor = Cursors.SizeNS;
                    break;

                case UITrackDirection.Any:
                    Cursor = Cursors.SizeAll;
                    break;
            }
        }

        private void SetArrowCursor()
        {
            Cursor = Cursors.Arrow;
        }

        private void SetHandCursor()
        {
            Cursor = Cursors.Hand;
        }

        /// <summary>
        /// Attaches the shared tooltip to this panel and tells the highlight manager before raising
        /// the chart's MouseEnter.
        /// </summary>
        protected override void OnMouseEnter(EventArgs e)
        {
            base.OnMouseEnter(e);
            Tips.SetHost(this, this);
            highlightManager.OnMouseEnter(this);
            Owner.OnMouseEnter(e);
        }

        /// <summary>
        /// While a drag is in progress the tooltip and highlight are kept; the chart's MouseLeave
        /// is raised in every case.
        /// </summary>
        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            if (TrackTarget == null)
            {
                Tips.HideToolTip();
                highlightManager.OnMouseLeave(this);
            }
            Owner.OnMouseLeave(e);
        }

        protected override void OnMouseHover(EventArgs e)
        {
            base.OnMouseHover(e);
            highlightManager.OnMouseHover(this, this);
        }

        /// <summary>
        /// Stops the tooltip timer and removes any bouncing marker once the window handle is gone.
        /// </summary>
        protected override void OnHandleDestroyed(EventArgs e)
        {
            Tips.StopToolTipTimer(e);
            if (bouncingMarker != null)
            {
                bouncingMarker.Dispose();
                bouncingMarker = null;
            }
        }

        /// <summary>
        /// Shows the hit object's command menu when context menus are enabled and the object
        /// returns a menu other than -1. Commands come back through the panel's OnCommandEvent only
        /// when a real object was hit. The hit object is passed as the menu's extra value, which
        /// OnCommandEvent later receives as objExtra.
        /// </summary>
        private void ShowContextMenu(MouseEventArgs e)
        {
            if (Owner.ContextMenus)
            {
                int num = HitObject.GetCommandMenu(this, e.X, e.Y);
                if (num != -1)
                {
                    CommandEventHandler handler = null;
                    if (HitObject != this)
                    {
                        handler = new CommandEventHandler(((IUIObject)this).OnCommandEvent);
                    }
                    highlightManager.IgnoreNext(null);
                    ((ICommandBar)Owner.Commands).ShowCommandMenu(null, num, this, new Point(e.X, e.Y), handler, CommandMenuFlags.SetExtra, HitObject);
                }
            }
        }

        /// <summary>
        /// Returns three property pages in fixed order: general, series and axis, each built from a
        /// resource set that Owner.F7 loads, after Owner.F8 is called.
        /// </summary>
        PropertyTabPage[] IItemProvider.GetItems(PropertyPagesDialog owner, DialogState state)
        {
            PropertyTabPage[] tabs = new PropertyTabPage[3];
            Owner.F8();
            tabs[0] = new ChartOptionsPanel(Owner.F7("UI.GeneralPage", typeof(BinaryResourceSet)));
            tabs[1] = new SeriesOptionsPanel(Owner.F7("UI.SeriesPage", typeof(BinaryResourceSet)));
            tabs[2] = new AxisPropertyPage(Owner.F7("UI.AxisPage", typeof(BinaryResourceSet)));
            return tabs;
        }

        /// <summary>
        /// Invalidates the band of marker slot nValue, found by HitTestMarker in bReq mode; bAbove
        /// uses the control rather than the chart extent. With bAxis, a slot other than the first
        /// visible one also covers the neighbouring slot distance. The first visible slot instead
        /// also repaints the last visible slot through Owner.aek; scroll position 5 with 10 marks
        /// gives slot 14. sizeMrk inflates every rectangle on all sides.
        /// </summary>
        internal void InvalidateMark(int nValue, GalleryProp dwType, bool bAxis, bool bAbove, int sizeMrk)
        {
            MarkerPaint cjInst = new MarkerPaint(Owner, false, false);
            cjInst.m_nCurVal = nValue;
            cjInst.m_dwTypeProp = dwType;
            Rectangle rectangle;
            HitTestMarker(cjInst, new Point(0, 0), true, out rectangle, bAbove);
            bool flag = nValue == ChartData.m_nScrollPos;
            if (!flag && bAxis)
            {
                if (ChartData.m_bHorizontal)
                {
                    rectangle.Height += ChartData.m_xyDist;
                }
                else
                {
                    rectangle.X -= ChartData.m_xyDist;
                    rectangle.Width += ChartData.m_xyDist;
                }
            }
            if (sizeMrk != 0)
            {
                rectangle.Inflate(sizeMrk, sizeMrk);
            }
            base.Invalidate(rectangle);
            if (flag && bAxis)
            {
                cjInst.m_nCurVal = (ChartData.m_nNumMark + ChartData.m_nScrollPos) - 1;
                Owner.aek.HitTestMarker(cjInst, new Point(0, 0), true, out rectangle, bAbove);
                if (sizeMrk != 0)
                {
                    rectangle.Inflate(sizeMrk, sizeMrk);
                }
                Owner.aek.Invalidate(rectangle);
            }
            cjInst.Restore();
        }

        /// <summary>
        /// Zooms all axes to a dragged rectangle in client pixels. Horizontal charts swap x and y
        /// first, so l and r follow the category direction. The corners are then ordered: vertical
        /// charts get l at most r and t at most b, and horizontal charts the reverse. A vertical
        /// drag from (200, 50) to (100, 150) becomes l 100, r 200. Y axes map b and t, and other
        /// axes l and r, to values; Update repaints at once.
        /// </summary>
        internal void ZoomToTrackRect(int l, int t, int r, int b)
        {
            if (ChartData.m_bHorizontal)
            {
                DrawingUtils.SwapInts(ref l, ref t);
                DrawingUtils.SwapInts(ref r, ref b);
            }
            if (ChartData.m_bHorizontal && (l < r) || !ChartData.m_bHorizontal && (l > r))
            {
                DrawingUtils.SwapInts(ref l, ref r);
            }
            if ((ChartData.m_bHorizontal && (t < b)) || (!ChartData.m_bHorizontal && (t > b)))
            {
                DrawingUtils.SwapInts(ref t, ref b);
            }
            foreach (Axis axis in Owner.adc)
            {
                if (axis != null)
                {
                    double a;
                    double cs;
                    if (axis.isYAxis)
                    {
                        a = axis.PixelToValue(b);
                        cs = axis.PixelToValue(t);
                    }
                    else
                    {
                        a = axis.PixelToValue(l);
                        cs = axis.PixelToValue(r);
                        // Category axes without X data snap inward to whole categories, shown
                        // out to their slots' edges. For example, 2.3 to 7.8 zooms to 3 to 7,
                        // 2.5 to 7.5; a click (2.3 to 2.3) stays an empty range and zooms out.
                        if (!ChartData.m_bUseXData && 
                            ((axis.style & AxisStyle.ZoomDiscrete)==0) && a != cs)
                        {
                            a = Math.Ceiling(a) - 0.5;
                            cs = Math.Floor(cs) + 0.5;
                        }
                    }
                    axis.Zoom(a, cs);
                }
            }
            base.Update();
        }

        /// <summary>
        /// Four ints in Win32 RECT order, matching ScrollWindowEx's rectangle parameters;
        /// InvalidateScroll also uses one as its working band.
        /// </summary>
        private struct ScrollRect
        {
            public int Left;
            public int Top;
            public int Right;
            public int Bottom;
        }


    }
}
