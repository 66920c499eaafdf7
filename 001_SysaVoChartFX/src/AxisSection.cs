/*
 * Holds one axis range with the background, font style and tick settings that apply inside it.
 * Each setter stores the value and then calls Changed, which asks the attached display info for a
 * repaint. IPersistable.Serialize reads or writes the section's own four fields and then hands the
 * shared settings to SerializeSettings.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Design;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// A range From..To of an axis drawn with its own background, font style, text colour,
	/// gridlines and tick marks.
	/// </summary>
	public partial class AxisSection : AxisSectionBase, IPersistable, IRequiresDisplayInfo
	{
		internal double fromValue;
		internal double toValue;
		internal Color backColorValue;
		internal FontStyle fontStyleValue;
		internal AxisBase parentAxis;

		/// <summary>
		/// Tick marks start NotSet, which AxisSectionCollection reads as "keep the axis's own".
		/// </summary>
		public AxisSection()
		{
			MajorTickMark = TickMark.NotSet;
			MinorTickMarkKind = TickMark.NotSet;
			fontStyleValue = FontStyle.Regular;
			// Color.Empty means the section has no background of its own; ShouldSerializeBackColor
			// tests for it.
			backColorValue = Color.Empty;
		}

		void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo displayInfo)
		{
			AttachDisplayInfo(displayInfo);
		}

		void IPersistable.Serialize(bool bSaving, IPersistBase pb)
		{
			// The same ref calls serve saving and loading, with the third argument as each value's
			// default.
			pb.Serialize("From", ref fromValue, 0.0);
			pb.Serialize("To", ref toValue, 0.0);
			pb.Serialize("BackColor", ref backColorValue, Color.Empty);
			// FontStyle goes through the Enum overload, so the returned value is cast back and
			// stored.
			fontStyleValue = (FontStyle)pb.Serialize("FontStyle", (Enum)fontStyleValue, (Enum)FontStyle.Regular);
			SerializeSettings(bSaving, pb);
		}

		/// <summary>
		/// Until a display info is attached, a setter only stores the value and nothing is
		/// repainted.
		/// </summary>
		private void Changed()
		{
			if (DisplayInfo != null)
				DisplayInfo.NotifySetProp(SetPropFlag.Repaint);
		}

		[NotifyParentProperty(true)]
		[EldevexDescription("AxisSection.From")]
		[DefaultValue(0.0)]
		public double From
		{
			// From and To are stored as given; nothing here checks that From is not above To.
			get { return fromValue; }
			set
			{
				fromValue = value;
				Changed();
			}
		}

		[NotifyParentProperty(true)]
		[EldevexDescription("AxisSection.To")]
		[DefaultValue(0.0)]
		public double To
		{
			get { return toValue; }
			set
			{
				toValue = value;
				Changed();
			}
		}

		[NotifyParentProperty(true)]
		[EldevexDescription("AxisSection.BackColor")]
		public Color BackColor
		{
			get { return backColorValue; }
			set
			{
				backColorValue = value;
				Changed();
			}
		}

		/// <summary>
		/// Designers skip writing BackColor while it is still Color.Empty.
		/// </summary>
		public bool ShouldSerializeBackColor()
		{
			return !backColorValue.IsEmpty;
		}

		[NotifyParentProperty(true)]
		[EldevexDescription("AxisSection.FontStyle")]
		[DefaultValue(FontStyle.Regular)]
		public FontStyle FontStyle
		{
			get { return fontStyleValue; }
			set
			{
				fontStyleValue = value;
				Changed();
			}
		}

		/// <summary>The axis the section was last applied to.</summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public AxisBase Axis
		{
			get { return parentAxis; }
		}
	}
}
