using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// Style state of the chart, a series or a point. The painter works on clones of it, so a
	/// change for one series or point never reaches the chart's own attributes.
	/// </summary>
	public partial class AttributesBase
	{
		internal GalleryProp m_dwTypeProp;
		internal IGalleryType m_pGalleryType;
		internal IGalleryTypeEx m_pGalleryTypeEx;
		internal Gallery m_nGallery;
		internal Axis m_axis;
		internal Stacked m_nStacked;
		internal short m_nMarkerStep;
		internal SmoothFlags m_nSmoothFlags;
		internal short m_nMarkerSize;
		internal int m_nGalleryIndex;
		internal LineInfo m_Border;
		internal ChartType m_dwTypeMask;
		internal Font m_fontLabel;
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
		internal MultiFlag aut { get { return Global.MultiMask; } set { Global.MultiMask = value; } }
		internal object m_source;
		internal Color m_clrFore;
		internal Color m_clrBack;
		internal short m_nPattern;
		internal short m_nSeparateSlice;
		internal int m_nSeries;
		internal int m_nPoint;

		/// <summary>
		/// The defaults are those GlobalAttributes reads when a file leaves a value out.
		/// </summary>
		internal AttributesBase()
		{
			m_dwTypeMask = ChartType.Std;
			m_nVolume = 75;
			m_nMarkerSize = 3;
			m_nMarkerStep = 1;
			m_nMarkerShape = MarkerShape.Round;
			m_nBorderEffect = BorderEffect.Vertical;
			m_wLabelAlign = DT.BottomCenter;
			m_nScheme = Scheme.None;
			m_nStacked = Stacked.None;
			m_nSmoothFlags = SmoothFlags.ZValue | SmoothFlags.IgnoreWrap;
			m_Border.Width = 1;
			m_Border.Color = Color.Empty;
			m_clrLabel = Color.Empty;
			m_nSeries = -1;
			m_nPoint = -1;
		}

		/// <summary>
		/// The chart these attributes belong to. Only the chart's GlobalAttributes knows it; its
		/// clones are GlobalAttributes too and so share it.
		/// </summary>
		internal ChartCore auv
		{
			get
			{
				GlobalAttributes global = this as GlobalAttributes;
				return global != null ? global.Chart : null;
			}
		}

		GlobalAttributes Global
		{
			get { return (GlobalAttributes)this; }
		}

		internal bool IsType(ChartType type)
		{
			return (m_dwTypeMask & type) != 0;
		}

		internal void SetTypeFlag(ChartType type, bool bSet)
		{
			if (bSet)
				m_dwTypeMask |= type;
			else
				m_dwTypeMask &= ~type;
		}

		/// <summary>
		/// A shallow copy: the line settings (a struct) are copied, fonts, images, axis and gallery
		/// objects are shared.
		/// </summary>
		internal AttributesBase GetClone()
		{
			return (AttributesBase)MemberwiseClone();
		}

		public virtual int GetReqSeries()
		{
			return m_pGalleryType != null ? m_pGalleryType.GetNumSeries(m_nGalleryIndex) : 1;
		}

		internal void GetGalleryType(Gallery gallery, out IGalleryType galleryType, out IGalleryTypeEx galleryTypeEx)
		{
			Global.ResolveGalleryType(gallery, out galleryType, out galleryTypeEx);
		}

		internal void MX(Gallery gallery, out IGalleryType galleryType, out IGalleryTypeEx galleryTypeEx)
		{
			Global.ResolveGalleryType(gallery, out galleryType, out galleryTypeEx);
		}

		internal void MY(int series, Gallery gallery, bool bCheck, bool bReset)
		{
			Global.SetSeriesGallery(series, gallery, bCheck, bReset);
		}

		internal void MZ(SeriesAttributes series, int index, Gallery gallery, bool bCheck, bool bReset)
		{
			Global.SetSeriesGalleryCore(series, index, gallery, bCheck, bReset);
		}

		/// <summary>
		/// The multi flag that marks the attribute as set for some series or point.
		/// </summary>
		internal MultiFlag MT(AttributeCode code)
		{
			return GlobalAttributes.FlagFor(code);
		}

		/// <summary>
		/// Series per cluster: the gallery's pie count, else its required series.
		/// </summary>
		internal int MV()
		{
			return Global.GetSeriesCountAttribute();
		}

		/// <summary>
		/// True when colors go by point rather than by series.
		/// </summary>
		internal bool N0()
		{
			return Global.HasMultipleColors();
		}

		internal Color N1(int series, int point)
		{
			return Global.GetSeriesColor(series, point);
		}
	}
}
