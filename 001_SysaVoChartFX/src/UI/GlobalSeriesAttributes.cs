/*
 * Routes the attribute reads and writes of a SeriesAttributes to the chart-wide GlobalAttributes
 * fields instead of to a per-series attribute table. SetAttribute and GetAttribute are overridden
 * as a pair over the same AttributeCode switch, so the base property getters and setters (Stacked,
 * MarkerStep, SmoothFlags, Gallery and others) act on the chart defaults when used through this
 * object. Values are read live from GlobalAttributes on each call, so nothing is cached here.
 */
namespace SysaVo.ChartFX.UI
{
	using System;
	using System.Xml.Serialization;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using SysaVo.ChartFX;
	using SysaVo.ChartFX.Base;

	/// <summary>
	/// Series attributes that read and write the chart's global attributes.
	/// </summary>
	internal sealed class GlobalSeriesAttributes : SeriesAttributes
	{
		/// <summary>
		/// Passing -1 as the series index means this entry stands for no particular series; the
		/// base ToString returns "New Series" for it.
		/// </summary>
		internal GlobalSeriesAttributes(GlobalAttributes globalAttributes) : base(globalAttributes, -1) {}

		/// <summary>
		/// Each value must be boxed as the exact type its case unboxes to, such as short for
		/// eMarkerSize or bool for eStacked; unboxing a boxed int as short throws
		/// InvalidCastException. Every path returns false, whether or not a global field was
		/// written.
		/// </summary>
		protected internal override bool SetAttribute(AttributeCode nAttributeCode, object thisValue) 
		{
			// Null is dropped before any write, so base setters that pass null to mean default,
			// such as Color with an empty color or Visible set to true, leave the global value as
			// it was.
			if (thisValue == null)
				return false;
			// Compares against the current global value; for example, setting eMarkerSize to
			// (short)8 when m_nMarkerSize already boxes to (short)8 returns before the switch.
			if (thisValue.Equals(GetAttribute(nAttributeCode)))
				return false;
			switch (nAttributeCode)
			{
				case AttributeCode.eFlags:							// 0
					// Bits inside the mask are kept from the old type mask and all bits outside it
					// are taken from the new value, so the masked bits cannot be changed through
					// eFlags.
					GlobalAttributes.m_dwTypeMask &= (ChartType)0x70700000;		// remove everything we support
					GlobalAttributes.m_dwTypeMask |= (ChartType)thisValue & ~(ChartType)0x70700000;
					break;

				case AttributeCode.eCylindrSides:					// 1
					GlobalAttributes.m_nCylSides = (short)thisValue;
					break;

				case AttributeCode.eMarkerShape:					// 2
					GlobalAttributes.m_nMarkerShape = (MarkerShape)thisValue;
					break;

				case AttributeCode.eMarkerSize:						// 3
					GlobalAttributes.m_nMarkerSize = (short)thisValue;
					break;

				case AttributeCode.eBackImage:						// 4
					GlobalAttributes.m_image = (Image)thisValue;
					break;

				case AttributeCode.eVolume:							// 5
					GlobalAttributes.m_nVolume = (short)thisValue;
					break;

				case AttributeCode.eBorderWidth:					// 6
					GlobalAttributes.m_Border.Width = (short)thisValue;
					break;

				case AttributeCode.eBorderStyle:					// 7
					GlobalAttributes.m_Border.DashStyle = (DashStyle)thisValue;
					break;

				case AttributeCode.eBorderColor:						// 8
					GlobalAttributes.m_Border.Color = (Color)thisValue;
					break;

				case AttributeCode.eLabelAlign:						// 9
					GlobalAttributes.m_wLabelAlign = (DT)thisValue;
					break;

				case AttributeCode.eLabelAngle:						// 10
					GlobalAttributes.m_nLabelAngle = (short)thisValue;
					break;

				case AttributeCode.eScheme:							// 11
					GlobalAttributes.m_nScheme = (Scheme)thisValue;
					break;

				case AttributeCode.eBorderEffect:						// 12
					GlobalAttributes.m_nBorderEffect = (BorderEffect)thisValue;
					break;

				case AttributeCode.eColor:							// 13
					GlobalAttributes.m_clrFore = (Color)thisValue;
					break;

				case AttributeCode.eBackColor:						// 14
					GlobalAttributes.m_clrBack = (Color)thisValue;
					break;


				case AttributeCode.eSmoothFlags:						// 16
					GlobalAttributes.m_nSmoothFlags = (SmoothFlags)thisValue;
					break;

				case AttributeCode.eMarkerStep:						// 17
					GlobalAttributes.m_nMarkerStep = (short)thisValue;
					break;

				case AttributeCode.eStacked:							// 18
					GlobalAttributes.m_nStacked = (bool)thisValue ? SysaVo.ChartFX.Stacked.Stacked : SysaVo.ChartFX.Stacked.NotStacked;
					break;

				case AttributeCode.eAxis:							// 19
					// The stored short is resolved to an Axis object through auv.adc.KB, and that
					// object replaces m_axis.
					GlobalAttributes.m_axis = GlobalAttributes.auv.adc.KB ((short)thisValue);
					break;

				case AttributeCode.eGallery:						// 20
					// Gallery changes go through MY with series -1 rather than a direct field
					// write.
					GlobalAttributes.MY (-1, (Gallery)thisValue, true, false);
					break;

				case AttributeCode.ePattern:							// 21
					GlobalAttributes.m_nPattern = (short)thisValue;
					break;

				case AttributeCode.eVisible:							// 22
					// Visible and MarkerVisible are stored as inverted type flags, so true clears
					// eNoDraw or eNoMarkers and false sets it.
					GlobalAttributes.SetTypeFlag(ChartType.eNoDraw, !(bool)thisValue);
					break;

				case AttributeCode.eMarkerVisible:					// 23
					GlobalAttributes.SetTypeFlag(ChartType.eNoMarkers, !(bool)thisValue);
					break;

				case AttributeCode.eLess3DAngle:						// 24
					GlobalAttributes.SetTypeFlag(ChartType.eLess3DAngle, (bool)thisValue);
					break;

				case AttributeCode.eLabelOutside:					// 25
					GlobalAttributes.m_nSeparateSlice = (short)thisValue;
					break;

				case AttributeCode.eLabelColor:						// 26
					GlobalAttributes.m_clrLabel = (Color)thisValue;
					break;

				case AttributeCode.eLabelFont:						// 27
					GlobalAttributes.m_fontLabel = (Font)thisValue;
					break;

				case AttributeCode.eLineStartCap:					// 30
					GlobalAttributes.m_Border.StartCap = (LineCap)thisValue;
					break;

				case AttributeCode.eLineEndCap:						// 31
					GlobalAttributes.m_Border.EndCap = (LineCap)thisValue;
					break;

				// Codes with no case here, such as eLeg (28) or 15 and 29, are ignored.
				default:
					return false;
			}
			return false;
		}

		/// <summary>
		/// Returns boxed copies of the same global fields SetAttribute writes, except where noted,
		/// and null for any code not handled.
		/// </summary>
		protected internal override object GetAttribute(AttributeCode nAttributeCode)
		{
			switch (nAttributeCode)
			{
				case AttributeCode.eFlags:							// 0
					return GlobalAttributes.m_dwTypeMask;

				case AttributeCode.eCylindrSides:					// 1
					return GlobalAttributes.m_nCylSides;

				case AttributeCode.eMarkerShape:					// 2
					return GlobalAttributes.m_nMarkerShape;

				case AttributeCode.eMarkerSize:						// 3
					return GlobalAttributes.m_nMarkerSize;

				case AttributeCode.eBackImage:						// 4
					return GlobalAttributes.m_image;

				case AttributeCode.eVolume:							// 5
					return GlobalAttributes.m_nVolume;

				case AttributeCode.eBorderWidth:						// 6
					// Boxed as short so that the Equals test in SetAttribute matches a short value
					// passed in.
					return (short)GlobalAttributes.m_Border.Width;

				case AttributeCode.eBorderStyle:						// 7
					return GlobalAttributes.m_Border.DashStyle;

				case AttributeCode.eBorderColor:						// 8
					// Read through auv.BorderColor, while SetAttribute writes m_Border.Color; the
					// equality test compares against this value.
					return GlobalAttributes.auv.BorderColor;

				case AttributeCode.eLabelAlign:						// 9
					return GlobalAttributes.m_wLabelAlign;

				case AttributeCode.eLabelAngle:						// 10
					return GlobalAttributes.m_nLabelAngle;

				case AttributeCode.eScheme:							// 11
					return GlobalAttributes.m_nScheme;

				case AttributeCode.eBorderEffect:						// 12
					return GlobalAttributes.m_nBorderEffect;

				case AttributeCode.eColor:							// 13
					return GlobalAttributes.m_clrFore;

				case AttributeCode.eBackColor:						// 14
					return GlobalAttributes.m_clrBack;

				case AttributeCode.eSmoothFlags:						// 16
					return GlobalAttributes.m_nSmoothFlags;

				case AttributeCode.eMarkerStep:						// 17
					return GlobalAttributes.m_nMarkerStep;

				case AttributeCode.eStacked:							// 18
					// Maps the Stacked enum back to the bool that SetAttribute accepts.
					return (GlobalAttributes.m_nStacked == SysaVo.ChartFX.Stacked.Stacked) ? true : false;

				case AttributeCode.eAxis:							// 19
					// Always (short)0, so setting eAxis to (short)0 stops at the equality test and
					// leaves m_axis unchanged.
					return (short)0;

				case AttributeCode.eGallery:						// 20
					return GlobalAttributes.m_nGallery;

				case AttributeCode.ePattern:							// 21
					return GlobalAttributes.m_nPattern;

				case AttributeCode.eVisible:							// 22
					return !GlobalAttributes.IsType(ChartType.eNoDraw);

				case AttributeCode.eMarkerVisible:					// 23
					return !GlobalAttributes.IsType(ChartType.eNoMarkers);

				case AttributeCode.eLess3DAngle:						// 24
					return GlobalAttributes.IsType(ChartType.eLess3DAngle);

				case AttributeCode.eLabelOutside:					// 25
					return GlobalAttributes.m_nSeparateSlice;

				case AttributeCode.eLabelColor:						// 26
					return GlobalAttributes.auv.PointLabelColor;

				case AttributeCode.eLabelFont:						// 27
					return GlobalAttributes.m_fontLabel;

				case AttributeCode.eLeg:							// 28
					// Returns an empty string for the legend code, which SetAttribute has no case
					// for.
					return String.Empty;//UI gets the leg from other place

				case AttributeCode.eLineStartCap:					// 30
					return GlobalAttributes.m_Border.StartCap;

				case AttributeCode.eLineEndCap:						// 31
					return GlobalAttributes.m_Border.EndCap;
	
				default:
					// Null tells the base property getters that no value is held for this code.
					return null;
			}
		}
	}
}
