/*
 * Paints a scatter series as bare markers, one point per call, with no connecting lines.
 */
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.GalleryObj
{
public sealed class Scatter : IGalleryType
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
        return (GalleryProp)5728;
    }

    object IGalleryType.GetAttr(int seriesCount, GalleryAttribute ganAttrib, int serAttrib, PaintMarkBase paintObject)
    {
        switch(ganAttrib)
        {
        case GalleryAttribute.CreateObject:
            return ChartWinForms.GZ(Gallery.Lines, serAttrib);

        default:
            return null;
        }
    }

    /// <summary>
    /// Draws the marker at m_p3DMarker only when painting is on and the point is not clipped.
    /// maxSer 0 and creaMarker 1 are returned either way.
    /// </summary>
    void IGalleryType.Paint(int seriesCount, PaintMarkBase pmb, out int maxSer, out int creaMarker)
    {
        if (pmb.m_bPaint && pmb.m_nClipped == Outside.NotClipped)
        {
            pmb.DrawMarker(pmb.m_p3DMarker.x, pmb.m_p3DMarker.y, pmb.m_p3DMarker.z);
        }
        maxSer = 0;
        creaMarker = 1;
    }

    #endregion
}
}
