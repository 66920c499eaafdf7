using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	public partial class AttributesBase
	{
		internal ChartCore auv;
		internal GalleryProp m_dwTypeProp;
		internal IGalleryType m_pGalleryType;
		internal IGalleryTypeEx m_pGalleryTypeEx;
		internal void MX(Gallery p0, out IGalleryType p1, out IGalleryTypeEx p2) { throw new NotImplementedException(); }
		internal Gallery m_nGallery;
		internal void MZ(SeriesAttributes p0, int p1, Gallery p2, bool p3, bool p4) { throw new NotImplementedException(); }
		internal Axis m_axis;
		internal Stacked m_nStacked;
		internal short m_nMarkerStep;
		internal SmoothFlags m_nSmoothFlags;
		internal bool IsType(ChartType p0) { throw new NotImplementedException(); }
		internal short m_nMarkerSize;
		internal int m_nGalleryIndex;
		internal LineInfo m_Border;
		internal ChartType m_dwTypeMask;
		internal Font m_fontLabel;
		public virtual int GetReqSeries() { throw new NotImplementedException(); }
		internal short m_nVolume;
		internal BorderEffect m_nBorderEffect;
		internal short m_nLabelAngle;
		internal MarkerShape m_nMarkerShape;
		internal DT m_wLabelAlign;
		internal short m_nCylSides;
		internal Image m_image;
		internal Scheme m_nScheme;
		internal ILink m_link;
		internal Color m_clrLabel;
		internal MultiFlag aut;
		internal MultiFlag MT(AttributeCode p0) { throw new NotImplementedException(); }
		internal object m_source;
		internal Color m_clrFore;
		internal Color m_clrBack;
		internal short m_nPattern;
		internal void SetTypeFlag(ChartType p0, bool p1) { throw new NotImplementedException(); }
		internal short m_nSeparateSlice;
		internal Color N1(int p0, int p1) { throw new NotImplementedException(); }
		internal int MV() { throw new NotImplementedException(); }
		internal bool N0() { throw new NotImplementedException(); }
		internal void GetGalleryType(Gallery p0, out IGalleryType p1, out IGalleryTypeEx p2) { throw new NotImplementedException(); }
		internal AttributesBase GetClone() { throw new NotImplementedException(); }
		internal int m_nSeries;
		internal int m_nPoint;
		internal void MY(int p0, Gallery p1, bool p2, bool p3) { throw new NotImplementedException(); }
		internal AttributesBase() { throw new NotImplementedException(); }
	}
}
