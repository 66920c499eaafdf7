/*
 * Paints one series as a pyramid: a triangle fitted to the chart rectangle is cut into stacked
 * slices, and the area above each cut follows the running share of the series total. Paint walks
 * the points from the top down. For each point it turns the share into a cut height, draws the
 * slice with the 3D helper's Cylinder call, and then either hit-tests the slice or places its
 * percentage label. Shadows are cleared during the loop and restored afterwards.
 */
using System;
using System.Drawing;

using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.GalleryObj
{
public sealed class Pyramid : IGalleryType
{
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
        return (GalleryProp)146934017;
    }

    object IGalleryType.GetAttr(int seriesCount, GalleryAttribute ganAttrib, int serAttrib, PaintMarkBase paintObject)
    {
        switch(ganAttrib)
        {
        case GalleryAttribute.CreateObject:
            return ChartWinForms.GZ(Gallery.PyramidRect, serAttrib);

        default:
            return null;
        }
    }

    void IGalleryType.Paint(int seriesCount, PaintMarkBase pmb, out int maxSer, out int creaMarker)
    {
        Point3D center;
        Point3D center2;
        maxSer = 1;
        creaMarker = 0;
        Flag3D flag = 0;

        pmb.InitPercentageLabel(out PercLabelInfo pli);
        var data = pmb.m_data;
        int num = data.Points;
        // Without a real 3D view, NoPy3D reserves a diagonal band of 0.7071 times the z depth. For
        // example, m_zMax 40 gives 28 pixels, taken off the width and the top of the drawing
        // rectangle.
        int num2 = pmb.IsType(ChartType.NoPy3D) && !pmb.m_px3D.Show3DView ? (int)((double)pmb.m_scaleInfo.m_zMax * 0.7071) : 0;
        var rect = pmb.m_rcChart;
        rect.Width -= num2;
        rect.Y += num2;
        rect.Height -= num2;
        // num3 is the area of the triangle with the rectangle's base and height, and num4 is its
        // height-to-width ratio; both feed the cut formula below.
        double num3 = (double)rect.Height * (double)rect.Width / 2.0;
        double num4 = (double)rect.Height / (double)rect.Width;
        int num5 = rect.Top;
        int num7;
        Face face = (Face)(13565952 | (int)pmb.m_attributesThis.m_nBorderEffect);
        int bottom = rect.Height;
        int right = rect.Width;
        int num15 = (rect.Right + rect.Left) / 2;
        DrawText text = new DrawText(pmb.m_attributesThis.m_clrLabel, StringAlignment.Near, StringAlignment.Center);
        bool bar = false;
        center = default;
        center2 = default;
        Shadow shadow = pmb.m_px3D.Shadow;
        // The saved shadow is put back after the loop under the same NoPy3D test.
        if (!pmb.IsType(ChartType.NoPy3D))
        {
            pmb.m_px3D.Shadow = Shadow.None;
        }
        for (int i = 0; i < num; i++)
        {
            center.x = rect.Left;
            center.y = num5;
            center.z = 0;
            pmb.m_nCurVal = i;
            pmb.BeginLoop();
            // A zero value draws nothing and leaves num5 unchanged, so the next slice starts at
            // the same top edge.
            if (pmb.m_dMarkerValue == 0.0)
            {
                continue;
            }
            double num8 = pmb.m_dMarkerValue / pmb.m_dTotalSeries;
            double num9 = pmb.m_dAcumMax * num3 / pmb.m_dTotalSeries;
            // A triangle of height h from the apex has area h²/(2·num4), so the cut enclosing the
            // share m_dAcumMax/m_dTotalSeries lies at h = sqrt(2·num9·num4). Example: a rectangle
            // 100 wide and 200 high gives num3 10000 and num4 2; a share of 0.25 gives num9 2500
            // and h 100.
            num7 = (int)Math.Sqrt(2.0 * num9 * num4);
            num5 = rect.Top + num7;
            int num10 = bottom - num7;
            center2.x = rect.Right;
            center2.y = num5;
            center2.z = pmb.m_scaleInfo.m_zMax;
            if (pmb.IsType(ChartType.NoLg3D))
            {
                flag |= Flag3D.InvertColor;
            }
            else
            {
                flag &= ~Flag3D.InvertColor;
            }
            pmb.SelectPoint(pmb.m_nCurSer, i, false);
            pmb.SelectObjects(true);
            pmb.m_px3D.SelectMarker(pmb.m_gx, pmb.m_nCurSer, i);
            pmb.m_px3D.Cylinder(
                pmb.m_gx,
                center,
                center2,
                pmb.m_brushFill,
                pmb.m_penBorder, null,
                Math.Max(Math.Abs(pmb.m_attributesThis.m_nCylSides), (short)4),
                i < num - 1 ? face : face | Face.AlwaysPaintBottom3D,
                flag,
                bottom,
                num10
                );
            if (pmb.m_bDetecting)
            {
                if (pmb.DetectCheck())
                {
                    bar = true;
                    break;
                }
            }
            else if (pmb.IsType(ChartType.PointLabels) || pli.m_nLabelCount != 0)
            {
                // The label x is the centre plus the half-width of the pyramid near the slice's
                // mid-height: the distance from the top to that height is scaled by right/2 over
                // bottom.
                center.x = num15 + DrawingUtils.MultiplyDivide(bottom - (num10 + ((center2.y - center.y - pmb.m_cyLabel) / 2)), right / 2, bottom);
                center.y = (center.y + center2.y) / 2;
                center.z = pmb.m_scaleInfo.m_zMax / 2;
                var point = pmb.m_px3D.Proyect(ref center);
                var text2 = pmb.GetPercentageLabel(pli, num8);
                text2 = pmb.m_attributesThis.m_axis.GetAxisLabel(text2);
                text.Color = pmb.m_attributesThis.m_clrLabel;
                text.DrawString(pmb.m_gx, pmb.m_fontLabels, text2, point);
            }
            pmb.EndLoop(0, 0);
        }
        if (!pmb.IsType(ChartType.NoPy3D))
        {
            pmb.m_px3D.Shadow = shadow;
        }
        text.Dispose();
        if (bar)
        {
            maxSer = 0;
            creaMarker = 0;
        }
        else
        {
            // Only when nothing was hit is the value counter reduced by num - 1 and the current
            // value moved to m_nLastVal.
            pmb.m_nValues -= num - 1;
            pmb.m_nCurVal = pmb.m_nLastVal;
        }
    }

    #endregion
}
}
