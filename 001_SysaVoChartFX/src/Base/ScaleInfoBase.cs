using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	internal partial class ScaleInfoBase
	{
		internal ScaleFlags m_dwFlags;
		internal RECT m_rcChart;
		internal bool m_bHorizontal;
		internal int m_zDesp;
		internal int m_nNumMark;
		internal GalleryProp m_dwTypeProp;
		internal bool m_bUseXData;
		internal int m_nScrollPos;
		internal int m_nVisibleSeries;
		internal ChartCore m_Container;
		internal void Q4(SetPropFlag p0) { throw new NotImplementedException(); }
		internal void UpdateMargin(SetPropFlag p0) { throw new NotImplementedException(); }
		internal int m_nDepth;
		internal int m_nFirstSer;
		internal int m_nLastSer;
		internal int m_xyDist;
		internal RECT m_rcControl;
		internal int m_zMax;
		internal int m_iXsig;
		internal int m_nValidated;
		internal int m_nLogX;
		internal int m_nLogY;
		internal int m_nRemainder;
		internal void PW(IGraphicsEx p0, ref Rectangle p1, bool p2) { throw new NotImplementedException(); }
		internal int m_xyIncre;
		internal int m_zIncre;
		internal int m_nSideBySide;
		internal int m_nFirstVal;
		internal int m_nLastVal;
		public virtual string GetInfoString(PaintMarkBase pms, string mask, HitType hitType, int nSeriesInfo, int nPointInfo, GetInfoStringFlag flags, object tag) { throw new NotImplementedException(); }
		public virtual Color GetSeriesColor(int series) { throw new NotImplementedException(); }
		public virtual Color GetElementColor(ElementColor elem, Color color) { throw new NotImplementedException(); }
		public virtual string GetPostBackURL(string sArgs) { throw new NotImplementedException(); }
		internal int m_xyMin;
		internal int m_iSig;
		internal int m_xyXMin;
		internal int m_zWall;
		internal int m_zSig;
		internal int m_x3DSig;
		internal PaneCollection ayg;
		internal bool m_bMultiStacked;
		internal int m_xyMax;
		internal int m_xyXMax;
		internal int m_xWall;
	}
}
