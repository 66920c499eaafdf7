namespace SysaVo.ChartFX
{
	using System;
	using System.Drawing;
	using SysaVo.ChartFX.Base;


	/// <summary>
	/// A collection of <see cref="AxisSection"></see> objects.
	/// This class is a collection of regions for an axis.  These <see cref="SysaVo.ChartFX.AxisSection"></see> objects determine special properties for regions of an <see cref="SysaVo.ChartFX.AxisBase"></see> object.
	/// </summary>
	/// <seealso cref="DisplayBaseCollection"></seealso>
	/// <seealso cref="SysaVo.ChartFX.AxisBase.Sections"></seealso>
	public class AxisSectionCollection : DisplayBaseCollection, IRequiresDisplayInfo
	{
		int m_nCurSection;
		double m_dNextFrom;
		double m_dNextThrough;

		AxisSection m_currentSection;
		Font m_currentFont;
		Font m_currentFontModified;
		DrawText m_currentDrawText;
		DrawText m_currentDrawTextModified;
		Pen m_currentPen;
		Pen m_currentPenModified;
		TickMark m_currentTickMark;
		bool m_bCurrentInterlaced;
		Color m_currentTickColor;

		AxisBase m_axis;
		bool m_bForXAxes;

		/// <summary>
		/// Initializes a new instance of the <see cref="AxisSectionCollection"></see> class.
		/// </summary>
		public AxisSectionCollection()
		{
		}

		internal AxisSectionCollection(AxisBase axis)
		{
		}

		void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo displayInfo)
		{
			this.displayInfo = displayInfo;

			foreach(object o in items)
				((IRequiresDisplayInfo)o).SetDisplayInfo(displayInfo);
		}

		/// <summary>
		/// Creates a new <see cref="AxisSection"></see>.
		/// </summary>
		/// <returns>A new <see cref="AxisSection"></see>.</returns>
		protected override object NewItem()
		{
			return new AxisSection();
		}
		
		/// <summary>
		/// Gets the <see cref="AxisSection"></see> object at the index specified.
		/// </summary>
		public AxisSection this[int n]
		{
			get
			{
				EnsureCount(n);
				return (AxisSection)List[n];
			}
		}

		/// <summary>
		/// Moves the objects in the array specified by items into the collection.
		/// </summary>
		/// <param name="items">An array of <see cref="AxisSection"></see> objects to add to the collection.</param>
		/// <seealso cref="SysaVo.ChartFX.Base.Collection.CopyTo"></seealso>
		[System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
		public void AddRange(AxisSection[] items)
		{
			AddItems(items);
		}

		/// <summary>
		/// Moves the objects in the array specified by items into the collection.
		/// </summary>
		/// <param name="items">An <see cref="AxisSection"></see> objects to add to the collection.</param>
		/// <seealso cref="SysaVo.ChartFX.Base.Collection.CopyTo"></seealso>
		[System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
		public void Add(AxisSection axisSections)
		{
			AxisSection[] items = new AxisSection[1];
			items[0] = axisSections;
			AddRange(items);
		}

		/// <summary>
		/// Copies all values in the collection to the array specified.
		/// </summary>
		/// <param name="items">Array to receive the contents of the collection.</param>
		/// <param name="index">Starting point for the elements in the collection.</param>
		public void CopyTo(AxisSection[] items, int index)
		{
			List.CopyTo(items, index);
		}

		/// <summary>
		/// Returns the index of an <see cref="AxisSection"></see> in the collection.
		/// </summary>
		/// <param name="axisSection">The <see cref="AxisSection"></see> collection.</param>
		/// <returns>The index of the value of type <see cref="AxisSection"></see> in the collection.</returns>
		public int IndexOf(AxisSection axisSection)
		{
			return base.IndexOf(axisSection);
		}

		internal void ResetState(AxisBase axis, bool bForXAxes)
		{
			m_nCurSection = -1;
			// Both bounds start at negative infinity so the first lookup always walks forward into
			// the section list rather than reusing a stale section.
			m_dNextFrom = m_dNextThrough = Double.NegativeInfinity;

			m_axis = axis;

			// Invalidate existing font
			m_currentFontModified = null;
			m_currentDrawTextModified = null;

			m_currentSection = null;
			m_bForXAxes = bForXAxes;
		}

		/// <summary>
		/// Walks sections forward only, so callers must ask for offsets in increasing order after
		/// ResetState; a smaller offset than the current section's start gives null and the axis
		/// style.
		/// </summary>
		internal AxisSection FindSectionForValue(MarkerPaint paint, bool bApply, double dOffset, ref Font fnt, ref DrawText textStyle, ref bool bInterlaced, ref Pen pen, ref TickMark tickMark, ref Color tickColor)
		{
			int ctSections = items.Count;
			bool breturn = true;
			int nDirPos;

			// The first call after ResetState captures the axis defaults, so every later section
			// change restores from them rather than from a previous section's overrides.
			if (m_nCurSection == -1)
			{
				m_currentFont = fnt;
				m_currentDrawText = textStyle;
				m_currentPen = pen;
				m_bCurrentInterlaced = bInterlaced;
				m_currentTickMark = tickMark;
				m_currentTickColor = tickColor;
			}

			if (!m_bForXAxes)
				nDirPos = 1;
			else
				nDirPos = -1;

			// For X axes offsets are negated and each section's bounds are swapped and negated, so
			// the same increasing-offset walk works when values run the other way; From 2, To 5
			// becomes -5 through -2.
			dOffset *= nDirPos;

			if (dOffset < m_dNextFrom)
				breturn = false;
			else
			{
				if (dOffset <= m_dNextThrough)
					return m_currentSection;

				while (dOffset > m_dNextThrough)
				{
					// Past the last section the walk stops and the axis defaults apply for every
					// larger offset.
					if (m_nCurSection >= ctSections - 1)
					{
						breturn = false;
						break;
					}

					m_nCurSection++;
					m_currentSection = (AxisSection)items[m_nCurSection];
					m_dNextFrom = m_bForXAxes ? -m_currentSection.To : m_currentSection.From;

					double dNextTo = m_bForXAxes ? -m_currentSection.From : m_currentSection.To;

					if (dOffset < m_dNextFrom)
					{
						// The offset falls in a gap before this section, so the index steps back
						// so the same section is tried again on the next larger offset.
						m_nCurSection--;
						breturn = false;
						break;
					}

					Color sectColor = m_currentSection.BackColor;
					// The background stripe is drawn once per section as it is entered, on the
					// minor pass or when the axis has no minor step, so it is not painted twice.
					if (!sectColor.IsEmpty)
						if (!bApply || m_axis.minorStep <= 0)
						{
							Stripe newStripe = new Stripe();
							newStripe.Color = m_currentSection.BackColor;
							newStripe.AssignedAxis = m_axis;
							newStripe.DrawRange(paint, nDirPos * m_dNextFrom, nDirPos * dNextTo, false);
						}
					m_dNextThrough = dNextTo;
				}
			}

			// Fonts and text styles built for the previous section are disposed before new ones
			// replace them; callers must not keep them across calls.
			RemoveResources();

			fnt = m_currentFont;
			textStyle = m_currentDrawText;
			pen = m_currentPen;
			bInterlaced = m_bCurrentInterlaced;
			tickMark = m_currentTickMark;
			tickColor = m_currentTickColor;

			if (!breturn)
				paint.m_gx.CurrentObject = m_axis;
			else
			{
				paint.m_gx.CurrentObject = m_currentSection;

				if (bApply)
				{
					FontStyle fs = m_currentSection.FontStyle;
					if (fs != fnt.Style)
					{
						m_currentFontModified = fnt = new Font(fnt.Name, fnt.Size, fs);
					}
					Color textColor = m_currentSection.TextColor;
					if (!textColor.IsEmpty)
					{
						m_currentDrawTextModified = textStyle = new DrawText(textStyle, textColor);
					}
				}

				// bApply selects the major-step properties; otherwise the minor gridline and tick
				// settings of the section are used.
				bInterlaced = bApply ? m_currentSection.gridlinesValue : m_currentSection.minorGridlinesValue;

				Line line = bApply ? m_currentSection.GridLine : m_currentSection.MinorGridLine;

				if (line != null)
				{
					m_currentPenModified = pen = paint.CreateAxisPenHighlighted(line, ElementColor.Grid, -3, -3);
				}

				TickMark sectTickMark = bApply ? m_currentSection.MajorTickMark : m_currentSection.MinorTickMarkKind;

				if (sectTickMark != TickMark.NotSet)
				{
					tickMark = sectTickMark;
				}

				if (m_currentSection.alternateColorValue != System.Drawing.Color.Empty)
				{
					tickColor = m_currentSection.alternateColorValue;
				}

				m_currentSection.parentAxis = m_axis;
				return m_currentSection;
			}
			return null;
		}

		internal void ReleaseResources()
		{
			RemoveResources();
		}

		/// <summary>
		/// Disposes only objects this collection created itself, never the fonts, pens or text
		/// styles passed in by the caller.
		/// </summary>
		void RemoveResources()
		{
			if (m_currentFontModified != null)
			{
				m_currentFontModified.Dispose();
				m_currentFontModified = null;
			}
			if (m_currentDrawTextModified != null)
			{
				m_currentDrawTextModified.Dispose();
				m_currentDrawTextModified = null;
			}
			if (m_currentPenModified != null)
			{
				m_currentPenModified.Dispose();
				m_currentPenModified = null;
			}
		}
	}	// class AxisSectionCollection
}
