/*
 * Turns numbers into text and back for an axis, using either one of several AxisFormat kinds or a
 * custom .NET format string. customFormatText holds the active format string in both cases. When
 * no custom format is set, UpdateFormatString rebuilds it from the kind and decimal count; the
 * Format, Decimals and CustomFormat setters all call it, which also asks the owning axis to
 * repaint. The culture comes from an explicit setting or, failing that, from the owning axis's
 * container. Date kinds go through DrawingUtils' OA date conversions when formatting and parsing.
 */
namespace SysaVo.ChartFX
{
	using System;
	using System.Windows.Forms;
	using System.Drawing.Design;
	using System.ComponentModel;
	using System.Globalization;

	using SysaVo.ChartFX.Base;
	using SysaVo.ChartFX.Design;

	[TypeConverter(typeof(ExpandableObjectConverter))]
	public sealed partial class ValueFormat : IValueFormat, IPersistable
	{
		[ Flags ]
		private enum ValueFormatFlags 
		{
			UseCustomFormat	= 0x0001
		}

		private ValueFormatFlags m_Flags;
		internal AxisFormat formatKind;
		internal string customFormatText;
		internal int decimalPlaces;

		internal AxisBase owningAxis;
		/// <summary>
		/// Index of the first ';' in the custom format, or -1. FormatDateTime uses only the part
		/// before it for dates. The CustomFormat setter and Serialize keep it in step with
		/// customFormatText.
		/// </summary>
		private int m_nSemicolon;
		private CultureInfo m_culture;

		/// <summary>
		/// The order matters: decimals must already be 2 when UpdateFormatString builds the default
		/// string from them. owningAxis is still null here, so no repaint is requested.
		/// </summary>
		internal ValueFormat()
		{
			decimalPlaces = 2;
			UpdateFormatString(false);
			m_nSemicolon = -1;
		}

		internal ValueFormat(AxisBase axis) : this()
		{
			owningAxis = axis;
		}

		void IPersistable.Serialize(bool bWriting, IPersistBase pe)
		{
			formatKind = (AxisFormat)pe.Serialize("Format", formatKind, AxisFormat.FreeFloatingPoint);
			// Default decimals for persistence are 0 for a dependent axis and 2 otherwise or when
			// there is no axis; ShouldSerializeDecimals uses the same rule.
			int n = (owningAxis != null) ? ((owningAxis.IsDependent()) ? 0 : 2) : 2;
			pe.Serialize("Decimals", ref decimalPlaces, n);
			// When writing without a custom format, the else branch serializes a null local in
			// place of the generated string. When reading, the custom state is reset first and is
			// set again only for a non-empty stored value.
			if( bWriting == false || (m_Flags & ValueFormatFlags.UseCustomFormat) != 0 )
			{
				if( !bWriting )
				{
					customFormatText = null;
					m_nSemicolon = -1;
					m_Flags &= ~ValueFormatFlags.UseCustomFormat;
				}
				pe.Serialize("CustomFormat", ref customFormatText, null);
				if( !bWriting && customFormatText != null && customFormatText.Length != 0 )
				{
					m_Flags |= ValueFormatFlags.UseCustomFormat;
					m_nSemicolon = customFormatText.IndexOf(';');
				}
			}
			else 
			{
				string str = null;
				pe.Serialize("CustomFormat", ref str, null);
			}
			// The culture entry exists only from file version 10 on.
			if( pe.FileVersion >= 10 ) 
			{
				DrawingUtils.SerializeCulture(pe, bWriting, ref m_culture);
			}

			if( !bWriting )
			{
				UpdateFormatString(false);
			}
		}

		[EldevexDescription("ValueFormat.CustomFormat")]
		[NotifyParentProperty(true)]
		[System.ComponentModel.DefaultValue("")]
		public string CustomFormat
		{
			get
			{
				// Returns "" rather than the generated string when no custom format is active,
				// which matches the DefaultValue of "".
				if( (m_Flags & ValueFormatFlags.UseCustomFormat) != 0 )
				{
					return customFormatText;
				}
				return "";
			}
			// A null or empty value switches back to the generated format, which
			// UpdateFormatString then writes into customFormatText. Example: "yyyy;0.00" sets
			// m_nSemicolon to 4.
			set
			{
				customFormatText = value;
				if( customFormatText != null && customFormatText.Length != 0 )
				{
					m_Flags |= ValueFormatFlags.UseCustomFormat;
					m_nSemicolon = customFormatText.IndexOf(';');
				}
				else 
				{
					m_Flags &= ~ValueFormatFlags.UseCustomFormat;
					m_nSemicolon = -1;
				}
				UpdateFormatString(true);
			}
		}

		[ NotifyParentProperty(true) ]
		[EldevexDescription("ValueFormat.Format")]
		[System.ComponentModel.DefaultValue(AxisFormat.FreeFloatingPoint)]
		public AxisFormat Format
		{
			get
			{
				return formatKind;
			}
			set
			{
				formatKind = value;
				UpdateFormatString(true);
			}
		}

		[ NotifyParentProperty(true) ]
		[EldevexDescription("ValueFormat.Decimals")]
		public int Decimals
		{
			get
			{
				return decimalPlaces;
			}
			set
			{
				decimalPlaces = value;
				UpdateFormatString(true);
			}
		}

		public string FormatNumber(double d)
		{
			// The three free kinds format with customFormatText directly; every other kind goes
			// through FormatNumberX, which adds percent scaling and date conversion.
			switch( formatKind )
			{
				default:
					return FormatNumberX(d, Culture);

				case AxisFormat.FreeFloatingPoint:
				case AxisFormat.FreeDecimal:
				case AxisFormat.Currency:
					return d.ToString( customFormatText, Culture );
			}
		}

		public string FormatDateTime(DateTime dt)
		{
			return FormatDateTime(dt, Culture);
		}

		public string FormatDateTime(DateTime dt, CultureInfo culture)
		{
			// The text before ';' is used only when the semicolon is past position 0; when it is
			// at 0 or absent, the whole string is used. Example: "d;0.0" formats dates with "d".
			if( m_nSemicolon > 0 )
			{
				return dt.ToString(customFormatText.Substring(0, m_nSemicolon), culture.DateTimeFormat);
			}
			else 
			{
				return dt.ToString(customFormatText, culture.DateTimeFormat);
			}
		}

		/// <summary>
		/// Temporarily swaps in the culture's short date or time pattern and clears the semicolon
		/// index, formats the value, then restores both fields. For kinds below ShortDate the
		/// swapped-in text is null, so double.ToString uses its general format.
		/// </summary>
		internal string FormatWithCurrentCulture(double b)
		{
			string format = customFormatText;
			int semicolon = m_nSemicolon;
			CultureInfo loc = Culture ?? CultureInfo.CurrentCulture;
			customFormatText = DateLocaleFormatString(loc);
			m_nSemicolon = -1;
			string o = FormatNumber(b);
			customFormatText = format;
			m_nSemicolon = semicolon;
			return o;
		}

		internal double ParseNumber(string s)
		{
			switch( formatKind )
			{
				default:
					return ParseNumberDate(s, Culture);

				case AxisFormat.FreeFloatingPoint:
				case AxisFormat.FreeDecimal:
				case AxisFormat.Currency:
					// Parse failures surface as exceptions from double.Parse or DateTime.Parse.
					return double.Parse(s, Culture);
			}
		}

		internal char FirstFormatChar()
		{
			return (customFormatText != null && customFormatText.Length != 0) ? customFormatText[0] : '_';
		}

		/// <summary>
		/// Reads the first format character before rebuilding, then tells the owning axis to
		/// repaint, passing whether that character changed. With a custom format active, nothing is
		/// rebuilt. Example: FreeDecimal with 3 decimals yields "N3"; switching to Currency makes
		/// it "C3", and the changed first letter is reported.
		/// </summary>
		internal void UpdateFormatString(bool bUpdate)
		{
			char format = FirstFormatChar();
			if( (m_Flags & ValueFormatFlags.UseCustomFormat) == 0 )
			{
				switch( formatKind )
				{
					case AxisFormat.FreeFloatingPoint:
						customFormatText = "f" + decimalPlaces;
						break;

					case AxisFormat.FreeDecimal:
						customFormatText = "N" + decimalPlaces;
						break;

					case AxisFormat.Currency:
						customFormatText = "C" + decimalPlaces;
						break;

					default:
						customFormatText = FormatGlobal();
						break;
				}
			}
			if( owningAxis != null )
			{
				owningAxis.RequestRepaint(bUpdate, (format != FirstFormatChar()));
			}
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeDecimals()
		{
			int n = owningAxis.IsDependent() ? 0 : 2;
			return decimalPlaces != n;
		}

		[ Browsable(false) ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public CultureInfo Culture 
		{
			// An explicit culture wins; otherwise the container's culture is read through
			// owningAxis, which must then be set.
			get 
			{
				return (m_culture == null) ? owningAxis.DisplayInfo.m_Container.CultureInfo : m_culture;
			}

			set 
			{
				m_culture = value;
			}
		}

		private string DateLocaleFormatString(CultureInfo ci)
		{
			// Relies on AxisFormat ordering: every value at or above ShortDate counts as a date
			// kind, as it does in IsDateFormat.
			if( formatKind < AxisFormat.ShortDate )
			{
				return null;
			}
			if( formatKind == AxisFormat.Time )
			{
				return ci.DateTimeFormat.ShortTimePattern;
			}
			else if( formatKind == AxisFormat.Both )
			{
				return ci.DateTimeFormat.ShortDatePattern + " " + ci.DateTimeFormat.ShortTimePattern;
			}
			return ci.DateTimeFormat.ShortDatePattern;
		}

		private double ParseNumberDate(string s, CultureInfo loc)
		{
			switch (formatKind)
			{
				case AxisFormat.Percent:
					// Percent input is divided by 100, so "25" parses to 0.25.
					return double.Parse(s, loc) / 100.0;

				case AxisFormat.ShortDate:
				case AxisFormat.LongDate:
				case AxisFormat.Time:
				case AxisFormat.Both:
					// Date text is parsed with loc and then converted to its double OA value.
					return DrawingUtils.ToOADateValue(DateTime.Parse(s, loc));

				case AxisFormat.DoublePrecision:
				default:
					return double.Parse(s, Culture);
			}
		}

		/// <summary>
		/// Builds the format string for the non-free kinds: scientific with the decimal count for
		/// DoublePrecision, fixed-point for Percent, and the standard specifiers d, D, T and G for
		/// the date kinds.
		/// </summary>
		private string FormatGlobal()
		{
			string str;
			switch( formatKind )
			{
				case AxisFormat.DoublePrecision:
					str = "E" + decimalPlaces;
					break;

				case AxisFormat.Percent:
					str = "f" + decimalPlaces;
					break;

				case AxisFormat.ShortDate:
					str = "d";
					break;

				case AxisFormat.LongDate:
					str = "D";
					break;

				case AxisFormat.Time:
					str = "T";
					break;

				case AxisFormat.Both:
					str = "G";
					break;

				default:
					str = "f" + decimalPlaces;
					break;
			}
			return str;
		}

		#region -- Extension.Internals --

		private string FormatNumberX(double d, CultureInfo loc)
		{
			switch (formatKind)
			{
				case AxisFormat.Percent:
					// Percent scales by 100 and appends '%' after formatting. Example: 0.125 with
					// "f1" becomes "12.5%" in a culture that uses '.' as the decimal separator.
					d *= 100.0;
					return d.ToString(customFormatText, loc) + "%";

				case AxisFormat.ShortDate:
				case AxisFormat.LongDate:
				case AxisFormat.Time:
				case AxisFormat.Both:
					return FormatDateTime(DrawingUtils.FromOADateValue(d));

				case AxisFormat.DoublePrecision:
				default:
					return d.ToString(customFormatText, loc);
			}
		}

		internal bool IsDateFormat
		{
			get
			{
				return formatKind >= AxisFormat.ShortDate;
			}
		}

		internal bool IsTimeFormat
		{
			get
			{
				return formatKind == AxisFormat.Both || formatKind == AxisFormat.Time;
			}
		}

		internal bool IsPercentFormat
		{
			get
			{
				return formatKind == AxisFormat.Percent;
			}
		}

		#endregion
	}
}
