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
	/// Makes the automatic brushes and pens of a painter from its current series attributes
	/// (m_attributesThis), and keeps those it handed out until they are popped.
	/// </summary>
	internal partial class BrushPenProvider
	{
		private PaintMarkBase m_paint;
		private ArrayList m_brushes = new ArrayList();
		private ArrayList m_pens = new ArrayList();

		internal BrushPenProvider(PaintMarkBase paint)
		{
			m_paint = paint;
		}

		/// <summary>
		/// Takes back the brushes handed out so far. They are disposed unless bKeep, when the
		/// caller goes on using (and later disposes) them.
		/// </summary>
		internal void PopBrush(bool bKeep)
		{
			if (!bKeep)
				foreach (Brush brush in m_brushes)
					brush.Dispose();
			m_brushes.Clear();
		}

		internal void PopPen(bool bKeep)
		{
			if (!bKeep)
				foreach (Pen pen in m_pens)
					pen.Dispose();
			m_pens.Clear();
		}

		/// <summary>
		/// The series fill: its fore colour, white for the white-out scheme.
		/// </summary>
		internal Brush GetBrush()
		{
			return Push(new SolidBrush(FillColor));
		}

		/// <summary>
		/// The depth faces take the darker bevel shade of the fill, as 3D sides do.
		/// </summary>
		internal Brush GetDepthBrush()
		{
			return Push(new SolidBrush(Darker(FillColor)));
		}

		/// <summary>
		/// The series border line in the colour MarkerPaint gives borders: black for white-out,
		/// the border effect's shade of the fore colour, else the line's own colour.
		/// </summary>
		internal Pen GetPen()
		{
			return Push(m_paint.m_attributesThis.m_Border.CreatePen(BorderColor));
		}

		internal Pen GetDepthPen()
		{
			Color color = BorderColor;
			return Push(m_paint.m_attributesThis.m_Border.CreatePen(color.IsEmpty ? color : Darker(color)));
		}

		private Color FillColor
		{
			get
			{
				AttributesBase attr = m_paint.m_attributesThis;
				return attr.m_nScheme == Scheme.WhiteOut ? Color.White : attr.m_clrFore;
			}
		}

		private Color BorderColor
		{
			get
			{
				AttributesBase attr = m_paint.m_attributesThis;
				if (attr.m_nScheme == Scheme.WhiteOut)
					return Color.Black;
				if (attr.m_nBorderEffect != BorderEffect.None)
					return DrawingUtils.GetBorderEffectColor(attr.m_nBorderEffect, attr.m_clrFore);
				return attr.m_Border.Color;
			}
		}

		private static Color Darker(Color color)
		{
			Color clrMidLight, clrMidDark;
			DrawingUtils.GetBevelShades(color, out clrMidLight, out clrMidDark);
			return clrMidDark;
		}

		private Brush Push(Brush brush)
		{
			m_brushes.Add(brush);
			return brush;
		}

		private Pen Push(Pen pen)
		{
			m_pens.Add(pen);
			return pen;
		}
	}
}
