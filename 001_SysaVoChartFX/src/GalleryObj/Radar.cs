/*
 * Paints a radar chart: each point's value becomes a distance from a centre along evenly spaced
 * spokes, and each series is traced as a closed polygon through the chart's 3D projection helper.
 * Paint fits a square plot inside the label margins and paints the background wedges and category
 * labels, recording which wedges face the viewer. It then draws value rings and walks every
 * series, handing each pair of neighbouring points to nextSegment, which draws lines, fill and
 * markers or hit-tests them. The Lines and Area flags, persisted through IPersistable and set
 * through ShowLines and FillArea, decide what nextSegment draws.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;

using SysaVo.ChartFX.Design;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.GalleryObj
{
[DesignerSerializer("SysaVo.ChartFX.Designer.GalleryObjSerializer,ChartFX.Designer, Version=6.2.1342.0", typeof(CodeDomSerializer))]
public sealed class Radar : IGalleryType, IRequiresDisplayInfo, IPersistable
{
    #region RadarFlags

    /// <summary>
    /// Bit flags for each series segment: Lines strokes the segment, and Area fills the triangle it
    /// forms with the centre. Both may be set, and Default is Lines alone.
    /// </summary>
    private enum RadarFlags
    {
        Lines = 1,
        Area = 2,

        Default = Lines
    }

    #endregion

    #region Variables

    private MarkerShape m_nMarkerShape;
    private int m_nMarkerSize;
    private RadarFlags m_flags;
    /// <summary>
    /// Set through IRequiresDisplayInfo; ChangeFlag repaints through it only when it is present.
    /// </summary>
    private IDisplayInfo m_di;

    #endregion

    #region Constructors

    public Radar()
    {
        Reset();
    }

    #endregion

    //=========================================================================
    #region IPersistable Members

    void IPersistable.Serialize(bool serializing, IPersistBase pb)
    {
        // Older persisted data keeps each flag under its own name, with ShowLines defaulting on
        // and FillArea off. Newer data keeps the whole set under Flags, defaulting to Lines.
        if ((pb.Flags & PersFlags.OldVersion) != 0)
        {
            var flags = (uint)m_flags;
            flags = DrawingUtils.SerializeFlag(pb, "ShowLines", flags, (uint)RadarFlags.Lines, true, true);
            flags = DrawingUtils.SerializeFlag(pb, "FillArea", flags, (uint)RadarFlags.Area, false, true);
            m_flags = (RadarFlags)flags;
        }
        else
        {
            m_flags = (RadarFlags)pb.Serialize("Flags", m_flags, RadarFlags.Default);
        }
    }

    #endregion

    //=========================================================================
    #region IGalleryType Members

    void IGalleryType.Reset()
    {
    }

    int IGalleryType.GetNumSeries(int seriesCount)
    {
        return 1;
    }

    GalleryProp IGalleryType.GetProperties(int seriesCount)
    {
        return (GalleryProp)78;
    }

    object IGalleryType.GetAttr(int seriesCount, GalleryAttribute ganAttrib, int serAttrib, PaintMarkBase paintObject)
    {
        switch (ganAttrib)
        {
        // ResetObject restores the default flags through the private Reset; the empty
        // IGalleryType.Reset member leaves them untouched.
        case GalleryAttribute.ResetObject:
            Reset();
            return null;

        case GalleryAttribute.CreateObject:
            return ChartWinForms.GZ(Gallery.Lines, serAttrib);

        default:
            return null;
        }
    }

    void IGalleryType.Paint(int seriesCount, PaintMarkBase pmb, out int maxSer, out int creaMarker)
    {
        maxSer = 1;
        creaMarker = 0;

        var leftAxis     = pmb.m_axis;
        var bottomAxis   = pmb.m_axisX;
        var white        = pmb.IsTypeEx(ChartTypeEx.FoldingLines);
        var detectAction = pmb.m_bDetecting;
        var serIndex     = false;
        var mouseOver    = false;
        int mouseOverSerIndex = 0;
        int mouseOverPtIndex = 0;

        var data         = pmb.m_data;
        var pointCount   = data.Points;

        // left axis
        var leftFormat   = leftAxis.GetValueFormat(false);
        var leftCrossing = leftAxis.Gridlines;
        double leftStep  = leftAxis.StepBase;
        var leftStyle    = leftAxis.Style;
        var leftGrid     = leftAxis.GridInfo;

        // bottom axis
        var bottomCrossing = bottomAxis.Gridlines;
        double bottomStep  = bottomAxis.StepBase;
        int bottomBegin    = bottomAxis.FirstLabel;
        var bottomGrid     = bottomAxis.GridInfo;
        int labelCount;
        var bottomList     = bottomAxis.GetILabelList(out labelCount);

        var bottomFont     = bottomAxis.MyFont;
        var leftFont       = leftAxis.MyFont;
        var text           = leftFormat.FormatNumber(pmb.m_dMax);
        var txSize         = pmb.m_gx.MeasureString(text, leftFont).ToSize();

        var p3D            = new Point3D[4];
        bool showing3D     = pmb.m_px3D.Show3DView;
        var cr             = pmb.m_rcChart;
        Size bottomLabelSize;

        // Room for the category labels is taken off every side before the square plot is fitted.
        // The size comes from the label list's extent, or from the point count written as a number
        // when there are no labels.
        if (bottomAxis.Visible)
        {
            if (labelCount != 0)
            {
                bottomLabelSize = bottomList.GetTextExtent(pmb.m_gx, bottomFont, false, out _);
            }
            else
            {
                text = string.Format(pmb.m_cultureInfo, "{0}", pointCount);
                bottomLabelSize = pmb.m_gx.MeasureString(text, bottomFont).ToSize();
            }
            cr.Inflate(-bottomLabelSize.Width, -bottomLabelSize.Height);
        }

        int cx, cy, radius, vdepth, hdepth;
        // SquareRectangle yields the centre, a radius and a vertical radius vdepth. Both are
        // clamped to at least 1 because later code divides by radius.
        DrawingUtils.SquareRectangle(ref cr, false, out cx, out cy, out radius, out vdepth, true);
        // avoid any math problems
        radius = Math.Max(radius, 1);
        vdepth = Math.Max(vdepth, 1);

        int depth = pmb.m_scaleInfo.m_zMax;
        pmb.XScrToPrn(5);

        // As in the pyramid, NoPy3D without a 3D view shifts the plot by 0.7071 times the depth,
        // to the left and down.
        int pseudoDepth = pmb.IsType(ChartType.NoPy3D) && !showing3D ? (int)(depth * 0.7071) : 0;

        cr.Width -= pseudoDepth;
        cr.Y     += pseudoDepth;
        cx       -= pseudoDepth;
        cy       += pseudoDepth;

        double max    = pmb.m_dMax;
        double min    = pmb.m_dMin;
        var  px3D     = pmb.m_px3D;
        double angle  = 270; // top (start)
        double nextAngle;
        double leftScale;
        var  center   = default(Point3D);

        // hdepth is the on-screen height of the top spoke. In 3D it is the projected vertical
        // distance between the centre at z 0 and the spoke tip at full depth; otherwise it is
        // vdepth. It only sizes the automatic ring step below.
        if (showing3D)
        {
            center.x =  cx;
            center.y =  cy;
            center.z =  0;
            var p1   =  px3D.Proyect(ref center);
            center.y -= vdepth;
            center.z =  depth;
            var p2   =  px3D.Proyect(ref center);
            hdepth   =  Math.Abs(p1.Y - p2.Y);
        }
        else
        {
            hdepth = vdepth;
        }
        center.z =  depth;

        // Spokes are evenly spaced, so 8 points give 45 degrees each. leftScale turns a value
        // above min into a radius: radius 200 over a 0–100 range gives 2 pixels per unit.
        nextAngle =  360.0 / pointCount;
        leftScale =  radius / (max - min);

        p3D[0].x =  cx;
        p3D[0].y =  cy;
        p3D[0].z =  0;
        p3D[1].z =
        p3D[2].z =  depth;
        var cLast = pmb.AreaColor;
        var cNext = cLast;
        int rStep;
        int gStep;
        int bStep;
        bool gradAv;

        // With shadows on, an opaque area colour and no FoldingLines, the background wedges are
        // shaded. Each channel steps by its value divided by pointCount + 1; for example, R 200
        // with 9 points steps by 20. Colours darken through the first half of the spokes and
        // lighten through the rest.
        if (px3D.Shadow != 0 && cLast.A == 255 && !white)
        {
            rStep =  cLast.R / (pointCount + 1);
            gStep =  cLast.G / (pointCount + 1);
            bStep =  cLast.B / (pointCount + 1);
            gradAv = true;
        }
        else
        {
            gradAv   =  false;
            rStep =
            bStep =
            gStep =  0;
        }
        var  brushFill  =  new SolidBrush(cLast);
        var  brush      =  brushFill;
        // checkPts holds, per spoke, whether its background wedge faces the viewer. The extra last
        // slot copies slot 0 so the ring loop can close at index pointCount.
        var  checkPts   =  new bool[pointCount + 1];
        // When the view is turned to a Y angle between 90 and 270 degrees, the rim points are also
        // gathered into one polygon, painted after the loop as a single face.
        var  p3DFill    =  (showing3D && px3D.AngleY > 90 && px3D.AngleY < 270) ? new Point3D[pointCount] : null;

        // Category labels appear every `large` points, taken from the category axis step and at
        // least 1.
        int large  =  bottomStep > 0 ? (int)bottomStep : 1;
        int lx     =  cx;
        int ly     =  cy - vdepth;

        px3D.SelectColor(pmb.m_gx, brushFill, cLast, 0);
        px3D.SelectMarker(pmb.m_gx, null);

        var leftPen = bottomCrossing ? pmb.CreatePen(ref bottomGrid, ElementColor.GridPrimary) : null;
        var textColor = white ? Color.Black : bottomAxis.TextColor;
        var borderPen = pmb.CreateBorderPen(pmb.AreaColor, BorderEffect.FlatShadow, out bool dispBorder);

        for (int i = 0; i < pointCount; i++)
        {
            if (p3DFill != null)
            {
                p3DFill[i].x = lx;
                p3DFill[i].y = ly;
                p3DFill[i].z = depth;
            }
            // The label test is shifted by FirstLabel. With large 2 and FirstLabel 1, i = 0 gives
            // (0+1+2-1) % 2 = 0, so points 0, 2 and 4 get labels. Nothing is labelled while
            // detecting.
            bool outer = !detectAction && bottomAxis.Visible && (i + 1 + large - bottomBegin) % large == 0;
            if (outer)
            {
                StringAlignment a;
                StringAlignment horAlign = a = StringAlignment.Near;
                // The top spoke, and the bottom spoke when the count is even, centre their label
                // horizontally. Other spokes align Far between 90 and 270 degrees, and the
                // vertical alignment is Near below 180 degrees.
                if (i == 0 || i == pointCount / 2.0)
                {
                    horAlign = StringAlignment.Center;
                }
                else if (angle >= 90 && angle <= 270)
                {
                    horAlign = StringAlignment.Far;
                }
                a = (angle < 180.0) ? StringAlignment.Near : StringAlignment.Far;
                if (labelCount != 0)
                {
                    text = bottomList[i];
                }
                else
                {
                    text = string.Format(pmb.m_cultureInfo, "{0}", i + 1);
                }
                text   = bottomAxis.GetAxisLabel(text);

                center.x = lx;
                // The first label is raised by half the height of the formatted maximum value.
                center.y = i == 0 ? ly - (txSize.Height / 2) : ly;
                var point = pmb.m_px3D.Proyect(ref center);

                var tx =  new DrawText(textColor, horAlign, a);
                tx.DrawString(pmb.m_gx, bottomFont, text, point);
                tx.Dispose();
            }
            // The previous rim point is kept in dx, dy before lx, ly move on, so each wedge spans
            // the centre and two neighbouring rim points.
            angle += nextAngle; DrawingUtils.NormalizeAngle(ref angle);
            int dx = lx;
            int dy = ly;
            DrawingUtils.PolarToCartesianRounded(angle, radius, vdepth, cx, cy, out lx, out ly);
            if (gradAv)
            {
                // The wedge brush takes the colour from before this step's change.
                brush = new SolidBrush(cLast);
                if (i >= (pointCount + 1) / 2)
                {
                    if (i == pointCount)
                    {
                        cLast = cNext;
                    }
                    else
                    {
                        cLast = DrawingUtils.ColorFromArgb(cNext.A, cLast.R + rStep, cLast.G + gStep, cLast.B + bStep);
                    }
                }
                else
                {
                    cLast = DrawingUtils.ColorFromArgb(cNext.A, cLast.R - rStep, cLast.G - gStep, cLast.B - bStep);
                }
            }
            p3D[1].x =  dx;
            p3D[1].y =  dy;
            p3D[2].x =  lx;
            p3D[2].y =  ly;
            // Only wedges that face the viewer are filled and get their rim edge; the same result
            // later gates ring and series segments at this index.
            if (checkPts[i] = px3D.IsPlaneVisible(ref p3D, out var mp3D))
            {
                if (!detectAction)
                {
                    px3D.Polygon3D(pmb.m_gx, p3D, 3, brush, null);
                    px3D.MoveTo3D(pmb.m_gx, dx, dy, depth);
                    px3D.LineTo3D(pmb.m_gx, borderPen, lx, ly, depth);
                }
            }
            if (gradAv)
            {
                brush.Dispose();
            }
            // Spoke grid lines run from the centre at depth 0 to the rim at full depth, only on
            // labelled spokes.
            if (bottomCrossing)
            {
                if (outer)
                {
                    px3D.MoveTo3D(pmb.m_gx, cx, cy, 0);
                    px3D.LineTo3D(pmb.m_gx, leftPen, dx, dy, depth);
                }
            }
        }
        if (dispBorder)
        {
            borderPen.Dispose();
            borderPen = null;
        }
        checkPts[pointCount] =  checkPts[0];
        if (leftPen != null)
        {
            leftPen.Dispose();
        }
        if (p3DFill != null && !detectAction)
        {
            px3D.Polygon3D(pmb.m_gx, p3DFill, pointCount, brushFill, null);
            p3DFill = null;
        }
        brushFill.Dispose();

        // vertical markers
        if (min >= max) return;

        // From here on min is below max. The value axis's label list replaces the category list
        // for the ring labels.
        bottomList = leftAxis.GetILabelList(out labelCount);
        textColor = white ?
                        Color.Black :
                        leftAxis.TextColor;
        // Rings are drawn only for a non-fixed axis style and outside detection. A step of zero or
        // less is first recalculated from hdepth.
        if (((int)leftStyle & (int)AxisStyle.Fixed) == 0 && !detectAction)
        {
            if (leftStep <= 0)
            {
                leftAxis.CalculateStep(pmb, hdepth);
                leftStep = leftAxis.StepBase;
            }
            var main = Math.Abs(leftStep);
            if (main > 0)
            {
                leftPen = pmb.CreatePen(ref leftGrid, ElementColor.GridPrimary);
                DrawText tx = new(textColor, StringAlignment.Near, StringAlignment.Near);
                // Rings start one step above min, because the ring at min would have zero radius.
                for (double i = min + main; i <= max; i += main)
                {
                    angle = 270.0;
                    // Ring radius and depth grow linearly with the value. For example, leftScale 2
                    // and a value 25 above min give radius 50 and a depth of 50 × depth / radius.
                    int ringRadius = (int)((i - min) * leftScale);
                    int ringDepth = ringRadius * depth / radius;
                    center.z = ringDepth;
                    int j;
                    // Each ring walks pointCount + 1 spokes from the top, so its last step returns
                    // to spoke 0. A segment is drawn only when checkPts at its end index is set;
                    // otherwise the pen just moves.
                    for (j = 0; j <= pointCount; j++)
                    {
                        DrawingUtils.PolarToCartesianRounded(angle, ringRadius, ringRadius, cx, cy, out lx, out ly);
                        if (checkPts[j])
                        {
                            if (j != 0)
                            {
                                // Without value gridlines, the ring stops after its label and tick
                                // at spoke 0.
                                if (!leftCrossing)
                                    break;
                                px3D.LineTo3D(pmb.m_gx, leftPen, lx, ly, ringDepth);
                            }
                            else
                            {
                                center.x = lx + 4;
                                center.y = ly - (txSize.Height / 2);
                                var point = px3D.Proyect(ref center);
                                if (labelCount != 0)
                                {
                                    // The label index counts LabelValue steps above min. The added
                                    // 0.1 absorbs rounding, so 2.9999 becomes index 3.
                                    int index = (int)DrawingUtils.FloorWithTolerance((i - min) / leftAxis.LabelValue + 0.1);
                                    text = bottomList[index];
                                }
                                else
                                {
                                    text = leftFormat.FormatNumber(i);
                                }
                                text = leftAxis.GetAxisLabel(text);
                                tx.DrawString(pmb.m_gx, leftFont, text, point);

                                px3D.MoveTo3D(pmb.m_gx, lx - 2, ly, ringDepth);
                                px3D.LineTo3D(pmb.m_gx, leftPen, lx + 2, ly, ringDepth);
                                if (leftCrossing)
                                    px3D.MoveTo3D(pmb.m_gx, lx, ly, ringDepth);
                            }
                        }
                        else
                        {
                            px3D.MoveTo3D(pmb.m_gx, lx, ly, ringDepth);
                        }
                        angle += nextAngle;
                    }
                }
                tx.Dispose();
                leftPen.Dispose();
            }
        }
        // draw series
        angle = -90.0;
        // Each series is traced from -90 degrees, the same top spoke as 270, and Picture series
        // are skipped. min, max and leftScale are read again after SelectSeries.
        for (int j = pmb.m_nFirstSer; j <= pmb.m_nLastSer; j++)
        {
            pmb.m_nCurSer = j;
            pmb.SelectSeries(j);
            if (pmb.IsType(ChartType.Picture))
            {
                continue;
            }
            bool comienzo = false;
            double last = 0;
            int lastX = 0, lastY = 0, lastD = 0;
            int pointDepth = 0;
            int startX = 0, startY = 0, startD = 0;
            min = pmb.m_dMin;
            max = pmb.m_dMax;
            leftScale = radius / (max - min);

            int i;
            for (i = 0; i < pointCount; i++)
            {
                pmb.m_nCurVal = i;
                pmb.BeginLoop();
                pmb.SelectObjects(true);
                mouseOver = serIndex;
                double chPointNow = pmb.m_dValue;
                bool update = true;
                // An empty value draws no segment. At the first point it marks the start as
                // missing (comienzo); later it ends the previous point by drawing only its marker.
                if (SeriesData.IsEmptyValue(chPointNow))
                {
                    update = false;
                    if (i == 0)
                    {
                        comienzo = true;
                    }
                    else if (!SeriesData.IsEmptyValue(last) &&
                             !nextSegment(pmb, lastX, lastY, lastD, lx, ly, pointDepth, j, i, i - 1, true, cx, cy, ref mouseOverSerIndex, ref mouseOverPtIndex))
                    {
                        // A false return means a hit. A line hit leaves Looping set, so the loop
                        // runs one more point and a marker there can still take the hit. A marker
                        // hit clears Looping and stops the loop at once.
                        serIndex = true;
                        if ((pmb.m_flags & PaintMarkFlags.Looping) == 0)
                        {
                            mouseOver = true;
                        }
                        if (mouseOver)
                        {
                            break;
                        }
                    }
                }
                else if (chPointNow <= max && chPointNow >= min)
                {
                    // The point's radius and depth scale like the rings. The segment from the
                    // previous point is drawn only when that spoke's wedge was visible and the
                    // previous value was not empty. Point 0 is stored as the start of the closing
                    // segment.
                    chPointNow -= min;
                    int pointRadius = (int)(chPointNow * leftScale);
                    pointDepth = pointRadius * depth / radius;

                    DrawingUtils.PolarToCartesianRounded(angle, pointRadius, pointRadius, cx, cy, out lx, out ly);
                    if (i != 0 && checkPts[i - 1] && !SeriesData.IsEmptyValue(last))
                    {
                        if (!nextSegment(pmb, lastX, lastY, lastD, lx, ly, pointDepth, j, i, i - 1, false, cx, cy, ref mouseOverSerIndex, ref mouseOverPtIndex))
                        {
                            serIndex = true;
                            if ((pmb.m_flags & PaintMarkFlags.Looping) == 0)
                            {
                                mouseOver = true;
                            }
                            if (mouseOver)
                            {
                                break;
                            }
                        }
                    }
                    else if (i == 0)
                    {
                        startX = lx;
                        startY = ly;
                        startD = pointDepth;
                    }
                }

                // Only non-empty values become the start of the next segment.
                if (update)
                {
                    lastX = lx;
                    lastY = ly;
                    lastD = pointDepth;
                    m_nMarkerShape = pmb.m_attributesThis.m_nMarkerShape;
                    m_nMarkerSize = pmb.m_attributesThis.m_nMarkerSize;
                    if (mouseOver)
                    {
                        break;
                    }
                }

                last = chPointNow;
                angle += nextAngle;
                pmb.EndLoop(0, 0);
            }
            if (mouseOver)
            {
                break;
            }
            // The polygon is closed from the last point back to point 0. comienzo is passed on, so
            // a missing start draws only the last point's marker.
            if (checkPts[pointCount-1] && !SeriesData.IsEmptyValue(last))
            {
                pmb.BeginLoop();
                pmb.SelectPoint(j, i - 1, false);
                pmb.SelectObjects(true);
                if (nextSegment(pmb, lx, ly, pointDepth, startX, startY, startD, j, i - 1, i - 1, comienzo, cx, cy, ref mouseOverSerIndex, ref mouseOverPtIndex) == false)
                {
                    serIndex = true;
                    break;
                }
                pmb.EndLoop(0, 0);
                // When point 0 exists, its marker is painted again after the closing segment, and
                // iLast -1 skips its point label.
                if (!comienzo && !detectAction)
                {
                    pmb.m_nCurVal = 0;
                    pmb.SelectPoint(j, 0, true);
                    pmb.BeginLoop();
                    pmb.SelectObjects(true);

                    nextSegment(pmb, startX, startY, startD, startX, startY, startD, j, 0, -1, true, cx, cy, ref mouseOverSerIndex, ref mouseOverPtIndex);
                    pmb.EndLoop(0, 0);
                }
            }
        }
        checkPts = null;
        // After a hit, the current series and value point at the hit and the out values are
        // zeroed. Otherwise the value counter drops by pointCount - 1 and the current value moves
        // to m_nLastVal.
        if (serIndex)
        {
            pmb.m_nCurSer = mouseOverSerIndex;
            pmb.m_nCurVal = mouseOverPtIndex;
            maxSer = 0;
            creaMarker = 0;
        }
        else
        {
            pmb.m_nValues -= pointCount - 1;
            pmb.m_nCurVal = pmb.m_nLastVal;
        }
    }

    /// <summary>
    /// Unless comienzo is set, draws the segment from (lastX, lastY, lastD) to (lx, ly, depth). It
    /// then draws the marker at the segment start, point iLast, and that point's label. Returns
    /// false when detection finds a hit, writing the series and point into serIndex and ptIndex.
    /// </summary>
    private bool nextSegment(PaintMarkBase pmb, int lastX, int lastY, int lastD, int lx, int ly, int depth, int j, int i, int iLast,
                            bool comienzo, int cx, int cy, ref int serIndex, ref int ptIndex )
    {
        bool exitSeg = false;
        bool detectAction = pmb.m_bDetecting;

        if (!comienzo)
        {
            pmb.m_px3D.SelectMarker(pmb.m_gx, j, -i);
            // Area fills the triangle formed by the two points and the centre at depth 0.
            if ((m_flags & RadarFlags.Area) != 0)
            {
                var p3D = new Point3D[3];

                p3D[0].x = lastX;
                p3D[0].y = lastY;
                p3D[0].z = lastD;
                p3D[1].x = lx;
                p3D[1].y = ly;
                p3D[1].z = depth;
                p3D[2].x = cx;
                p3D[2].y = cy;
                p3D[2].z = 0;
                pmb.m_px3D.Polygon3D(pmb.m_gx, p3D, 3, pmb.m_brushFill, null);
            }
            if ((m_flags & RadarFlags.Lines) != 0)
            {
                pmb.m_px3D.MoveTo3D(pmb.m_gx, lastX, lastY, lastD);
                pmb.m_px3D.LineTo3D(pmb.m_gx, pmb.m_penBorder, lx, ly, depth);
            }
            // A segment hit sets Looping and resets detection before the marker test below runs.
            if (detectAction)
            {
                if (pmb.DetectCheck())
                {
                    serIndex = j;
                    ptIndex =  iLast;
                    pmb.m_flags |= PaintMarkFlags.Looping;
                    exitSeg = true;
                    pmb.ResetDetect();
                }
            }
        }
        int index = i;
        // Markers are tested against i. Step 3 marks i = 0, 3 and 6; step -3 shifts the index by
        // 2, so i = 1, 4 and 7 are marked; zero counts as 1.
        int step = pmb.m_attributesThis.m_nMarkerStep;
        if (step < 0)
        {
            step = -step;
            index += step - 1;
        }
        else
        {
            step = Math.Max(step, (short)1);
        }

        if (pmb.m_attributesThis.m_nMarkerShape != MarkerShape.None && index % step == 0)
        {
            if (((int)pmb.m_modeHighlight & (int)HighlightModes.PointSel) != 0)
            {
                // selected only if point is selected to avoid no dashed select lines to starts and ends
                if (pmb.SelectPoint(pmb.m_nCurSer, iLast, false))
                {
                    pmb.SelectObjects(false);
                }
            }
            pmb.m_px3D.SelectMarker(pmb.m_gx, j, iLast);
            pmb.DrawMarker(lastX, lastY, lastD);
            if (detectAction)
            {
                if (pmb.DetectCheck())
                {
                    pmb.m_flags &= ~PaintMarkFlags.Looping;
                    serIndex = j;
                    ptIndex =  iLast;
                    return false;
                }
            }
        }
        // In detection mode the method stops here: no marker deselection and no labels.
        if (detectAction)
        {
            return !exitSeg;
        }

        pmb.m_px3D.SelectMarker(pmb.m_gx, null);
        // iLast -1 suppresses the label. The second argument is false only for the closing
        // segment, where i equals iLast.
        if (pmb.IsType(ChartType.PointLabels) && iLast != -1)
        {
            Point3D pPoint;
            pPoint.x = lastX;
            pPoint.y = lastY;
            pPoint.z = depth;
            var p0 = pmb.m_px3D.Proyect(ref pPoint);
            pmb.ShowPointLabel(ref p0, i != iLast);
        }
        return true;
    }

    #endregion

    #region IRequiresDisplayInfo Members

    void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo value)
    {
        m_di = value;
    }

    #endregion

    //=========================================================================    
    #region Methods

    private void Reset()
    {
        m_flags = RadarFlags.Default;
    }

    /// <summary>
    /// Sets or clears the mask bits, then asks the display info to repaint when one has been set.
    /// </summary>
    private void ChangeFlag(RadarFlags mask, bool val)
    {
        if (val)
        {
            m_flags |= mask;
        }
        else
        {
            m_flags &= ~mask;
        }
        m_di?.Repaint();
    }

    #endregion

    //=========================================================================    
    #region Properties
                                                                           
    [EldevexDescription("Radar.ShowLines")]
    [NotifyParentProperty(true)]
    [DefaultValue(true)]
    public bool ShowLines
    {
        get => (m_flags & RadarFlags.Lines) != 0;
        set => ChangeFlag(RadarFlags.Lines, value);
    }

    [NotifyParentProperty(true)]
    [EldevexDescription("Radar.FillArea")]
    [DefaultValue(false)]
    public bool FillArea
    {
        get => (m_flags & RadarFlags.Area) != 0;
        set => ChangeFlag(RadarFlags.Area, value);
    }            

    #endregion
}
}
