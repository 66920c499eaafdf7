/*
 * Draws straight lines at a fixed value of a chart axis, and for ConstantLine also a text label
 * next to the line. Line keeps pen settings in a LineInfo value and resolves its color through the
 * attached display info. Setters repaint only once attached. ConstantLine adds the axis, value,
 * flag bits, label text, font, alignment and link. It is attached through SetDisplayInfo, which
 * resolves the axis from the stored axis number, and it is drawn by DrawLabel in two passes split
 * by the Front flag. ConstantLineCollection draws every line, reports which chart margins need
 * room for outside labels, and finds the first line whose label is hit.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Text;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Design;
using Font = System.Drawing.Font;

namespace SysaVo.ChartFX 
{
	/// <summary>
	/// Describes the appearance of a line.
	/// </summary>
	[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
	public class Line : MarshalByRefObject, IPersistable, IRequiresDisplayInfo
	{
		/// <summary>
		/// Null until the line is attached. Color and the setters check it before using it.
		/// </summary>
		internal IDisplayInfo displayInfo;
		/// <summary>
		/// Element color key passed with the stored color to the display info when Color is
		/// resolved.
		/// </summary>
		internal ElementColor elementColor;
		internal LineInfo lineInfo;

		#region Construction

		public Line()
		{
			lineInfo.Width = 1;
		}

		public Line(IDisplayInfo displayInfo, ElementColor clr)
		{
			this.displayInfo = displayInfo;
			this.elementColor = clr;
			this.lineInfo.Width = 1;
		}                           

		#endregion

		#region Implementation of IRequiresDisplayInfo

		void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo displayInfo)
		{
			this.displayInfo = displayInfo;
		}

		protected void SetDisplayInfo(IDisplayInfo displayInfo)
		{
			this.displayInfo = displayInfo;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the line color.
		/// </summary>
		[NotifyParentProperty(true), EldevexDescription("Line.Color")]
		public Color Color
		{
			get 
			{ 
				// Without display info the stored color is returned as is. Once attached, the
				// display info decides the effective color from the element key and the stored
				// color.
				return displayInfo == null ? 
					lineInfo.Color :
					displayInfo.GetElementColor(elementColor, lineInfo.Color);   
			}
			set 
			{ 
				lineInfo.Color = value;
				if (displayInfo != null)
					displayInfo.Repaint();
			}
		}
                    
		/// <summary>
		/// The width of the line. Default is 1. 
		/// </summary>
		[NotifyParentProperty(true), DefaultValue(1), EldevexDescription("Line.Width")]
		public int Width
		{
			get { return lineInfo.Width; }
			set 
			{ 
				lineInfo.Width = value; 
				if (displayInfo != null)
					displayInfo.Repaint();
			}
		}

		/// <summary>
		/// The dash style of the line. Default is solid.
		/// </summary>
		[NotifyParentProperty(true), DefaultValue(DashStyle.Solid), EldevexDescription("Line.Style")]
		public DashStyle Style
		{
			get { return lineInfo.DashStyle; }
			set 
			{
				lineInfo.DashStyle = value;
				if (displayInfo != null)
					displayInfo.Repaint();
			}
		}

		/// <summary>
		/// The cap style of the beginning of the line.
		/// </summary>
		[NotifyParentProperty(true), DefaultValue(LineCap.Flat), EldevexDescription("Line.StartCap")]
		public LineCap StartCap
		{
			get { return lineInfo.StartCap; }
			set 
			{ 
				lineInfo.StartCap = value; 
				if (displayInfo != null)
					displayInfo.Repaint();
			}
		}

		/// <summary>
		/// The cap style of the end of the line. 
		/// </summary>
		[NotifyParentProperty(true), DefaultValue(LineCap.Flat), EldevexDescription("Line.EndCap")]
		public LineCap EndCap
		{
			get { return lineInfo.EndCap; }
			set 
			{ 
				lineInfo.EndCap = value; 
				if (displayInfo != null)
					displayInfo.Repaint();
			}
		}

		#endregion
		              
		/// <summary>Should the Color be serialized in the designer.</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeColor()
		{
			// An empty color means "not set", so nothing is written to the designer.
			return !lineInfo.Color.IsEmpty;
		}
			
		#region Implementation of IPersistable

		void IPersistable.Serialize(bool saving, IPersistBase pers)
		{
			Serialize(saving, pers);
		}

		protected void Serialize(bool saving, IPersistBase pers)
		{
			lineInfo.Serialize(saving, pers); 
		}

		#endregion

		#region Creation and clone

		/// <summary>Creates a new GDI+ Pen object with style and width identical to this object.</summary>
		/// <param name="clr">The Color to use for the pen; when empty, Color is used.</param>
		/// <returns>Returns a new created and populated <b>Pen</b> object.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public Pen CreatePen(Color clr)
		{
			// An empty clr falls back to the resolved Color, so the pen uses the same color the
			// line reports.
			return lineInfo.CreatePen(clr.IsEmpty ? this.Color : clr);
		}
	    
		/// <summary>Creates a copy of this object.</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public Line Clone()
		{
			// A shallow copy: the copy shares displayInfo and any other reference held by the
			// fields.
			return (Line)this.MemberwiseClone();
		}

		#endregion
	}

	/// <summary>
	///	A line drawn at a constant value of an axis.
	///	
	///	A ConstantLine supports appearance properties for drawing
	///	a text label along with the line indicating its location, and
	///	hyperlink information for the constant.
	/// </summary>
	[DefaultProperty("Value")]
	[TypeConverter("SysaVo.ChartFX.Designer.InstanceDescriptorConverter,ChartFX.Designer, Version=6.2.1342.0")]
	public class ConstantLine : Line, IRequiresDisplayInfo, IPersistable, IUIObject, IPositionable, IDisposable
	{
		Axis axis;
		int axisnumber;
		double value;
		ConstantFlag cflags;
		string text;
		Color textColor;
		/// <summary>
		/// Null means no own font; ResolvedFont then falls back to the chart or a default font.
		/// Only a font held here is disposed by this object.
		/// </summary>
		Font fontText;
		Link link;
		StringAlignment align;
		StringAlignment alignLine;
		/// <summary>
		/// Zero-based slot assigned through IPositionable; used to build the Idname string.
		/// </summary>
		int position;
		int series, point;

		ChartDisplayInfo chart;

		#region Construction

		/// <summary>Constructor.</summary>
		public ConstantLine()
		{
			value = 0;
			cflags = 0;
			text = String.Empty;
			elementColor = ElementColor.Font;
			// The same -3 defaults are used for Series when reading or writing, and both values
			// are passed on to PaintGridLine and DimIfNotHighlighted.
			series = point = -3;
		}

		#endregion

		#region Implementation of IDisposable

		void IDisposable.Dispose()
		{
			DrawingUtils.DisposeFont(ref fontText, false);
		}

		#endregion

		#region Implementation of IRequiresDisplayInfo

		void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo displayInfo)
		{
			// The cast throws unless a ChartDisplayInfo is passed. The axis is looked up from
			// axisnumber, so a persisted axis number must be valid for the chart.
			chart = (ChartDisplayInfo)displayInfo;
			if (link != null) { link.Initialize(this, chart); }
			axis = chart.OwnerChart.axes[axisnumber];
			SetDisplayInfo(displayInfo);
			// Set again after the base SetDisplayInfo so the line color always resolves through
			// the Font element key.
			elementColor = ElementColor.Font;
		}

		#endregion
	    
		#region Implementation of IPersistable

		void IPersistable.Serialize(bool saving, IPersistBase pers)
		{
			// Reading and writing follow this exact field order, so any new field must go at the
			// end, behind a file-version check, to keep older data readable.
			pers.Serialize("Axis", ref axisnumber, 0);
			pers.Serialize("Value", ref value, 0d);
			cflags = (ConstantFlag)pers.Serialize("Flags", cflags, ConstantFlag.Default);

			// From file version 28 the NoLabel, LineHidden and InsideText bits are also written
			// and read as separately named values.
			if (pers.FileVersion >= 28)
			{
				uint n = (uint)cflags;
				n = DrawingUtils.SerializeFlag(pers, "ShowText", n, (uint)ConstantFlag.NoLabel, true, false);
				n = DrawingUtils.SerializeFlag(pers, "ShowLine", n, (uint)ConstantFlag.LineHidden, true, false);
				n = DrawingUtils.SerializeFlag(pers, "OutsideText", n, (uint)ConstantFlag.InsideText, false, true);
				cflags = (ConstantFlag)n;
			}

			pers.Serialize("Text", ref text, String.Empty);
			fontText = (Font)pers.SerializeAsFont("Font", fontText, 0);
			pers.Serialize("TextColor", ref textColor, Color.Empty);
			align = (StringAlignment)pers.Serialize("Alignment", align, StringAlignment.Near);
			alignLine = (StringAlignment)pers.Serialize("LineAlignment", alignLine, StringAlignment.Near);

			bool newLink = DrawingUtils.ReadPostbackFlag(saving, pers);
			link = DrawingUtils.ReadLink(saving, pers, link, newLink, 9);
			// Series exists only from file version 24. Point is never persisted.
			if (pers.FileVersion >= 24)
				pers.Serialize("Series", ref series, -3);
			// The inherited line appearance comes last in the stream.
			Serialize(saving, pers);
		}

		#endregion

		#region Implementation of IUIObject

		string IUIObject.GetString(UIString id)
		{
			switch (id)
			{
				case UIString.Type:
					return GetDisplayText();

				case UIString.Idname:
					// For example, position 2 yields "ConstantLine2", formatted with the owning
					// chart's culture.
					return string.Format(chart.OwnerChart.Culture, "ConstantLine{0}", position);
			}
			return null;
		}

		object IUIObject.GetValue(UIValue id)
		{
			switch (id)
			{
				case UIValue.Link:
					return link;
				case UIValue.Line:
					// Line and Font requests return the line color and the label color, so menus
					// can show the current choice.
					return Color;
				case UIValue.Font:
					return TextColor;
			}
			return null;
		}
		
		void IUIObject.OnCommandEvent(object sender, CommandsEventArgs e)
		{
			switch ((CommandID)e.nID)
			{
				case CommandID.Font:
					this.Font = DrawingUtils.ShowFontDialog(this.Font);
					break;

				case CommandID.Line:
					// Takes the palette color picked by e.nID2 but keeps the current alpha. The
					// label color below does the same.
					Color = Color.FromArgb(Color.A, chart.OwnerChart.acd.Colors[e.nID2]);
					break;
				
				case CommandID.Text:
					TextColor = Color.FromArgb(TextColor.A, chart.OwnerChart.acd.Colors[e.nID2]);
					break;
				
				case CommandID.ShowText:
					this.ShowText = !this.ShowText;
					break;

				default:
					// Commands not handled here set bContinue so other handlers can process them.
					e.bContinue = true;
					break;
			}
		}
		int IUIObject.GetCommandMenu(object sender, int x, int y)
		{
			ICommandBar c = chart.OwnerChart.Commands;
			Command after = c.GetCommandFromPos(108);
			// Syncs that command's checked state with ShowText before returning the fixed menu
			// value.
			after.Checked = this.ShowText;
			return 42; 
		}
		HitType IUIObject.HitType
		{
			get { return HitType.ConstantLine; }
		}
		bool IUIObject.MouseTrack(int x, int y)	{return false;}

		int IPositionable.Position	{ set {position = value;}}
			
		#endregion

		internal string GetDisplayText()
		{
			// With DrawValue set, the formatted value is appended, joined with "=" only when there
			// is text. Text "Limit" and value 50 give "Limit=" plus the axis' formatting of 50;
			// empty text gives the number alone. Without an axis only the text is returned.
			if ((cflags & ConstantFlag.DrawValue) != 0)
			{
				StringBuilder sb = new StringBuilder(text);
				if (axis != null)
				{
					if (sb.Length != 0)
						sb.Append("=");
					sb.Append(axis.GetValueFormat(true).FormatNumber(value));
				}
				return sb.ToString();
			}
			return text;
		}

		internal void DrawLabel(MarkerPaint paint, bool bCheck)
		{
			if ((cflags & ConstantFlag.Hide) != 0)	// don't even bother
				return;

			if ((cflags & ConstantFlag.CheckBounds) != 0)	// see if outside constant
			{
				double begin, end;
				axis.GetScrollView(out begin, out end);
				// With CheckBounds set, a value outside the axis' current scroll view draws
				// nothing.
				if (value < begin || value > end)
					return;
			}

			IGraphicsEx gx = paint.m_gx;
			gx.CurrentObject = this;

			bool horiz;
			int y;

			#region GetPosY
			horiz = axis.IsHorizontal();
			y = -1;
			// Lines without Front are drawn in the pass with bCheck false. Front lines, and every
			// line on Surface charts, are drawn in the pass with bCheck true. PaintGridLine
			// returns the screen coordinate of the line, and -1 means there is nothing to label.
			if ((bCheck == false && (cflags & ConstantFlag.Front) == 0) || (bCheck == true && ((cflags & ConstantFlag.Front) != 0 || paint.IsType(ChartType.Surface))))
                y = paint.PaintGridLine(bCheck, value, axis, horiz, this, ElementColor.Font, (cflags & ConstantFlag.LineHidden) == 0, series, point);
			#endregion

			// No label in 3D views, when NoLabel is set, or when no coordinate came back.
			if (!paint.m_b3DViewVal && (cflags & ConstantFlag.NoLabel) == 0 && y != -1)
			{
				Rectangle rc;
				Font font = ResolvedFont;
				int nDL = horiz ? 900 : 0;

				Color clrText;
				// Candle charts always use black text. Otherwise ColorLine makes the label reuse
				// the line color instead of TextColor.
				if (paint.IsTypeEx(ChartTypeEx.Candle)) clrText = Color.Black;
				else clrText = (cflags & ConstantFlag.ColorLine) == 0 ? TextColor : this.Color;
				if (paint.m_modeHighlight != HighlightModes.None)
					clrText = paint.DimIfNotHighlighted(clrText, series, point, false);
					
				StringAlignment align2 = this.align;

				// With InsideText set and Near or Far alignment, the label goes into a margin
				// rectangle and the alignment is flipped so the text hugs the plot edge. Near uses
				// rects[3] for horizontal axes and rects[0] otherwise; Far uses rects[1] or
				// rects[2].
				if ((cflags & ConstantFlag.InsideText) != 0 && this.align != StringAlignment.Center)
				{
					Rectangle[] rects = chart.GetMarginRects();
					if (this.align == StringAlignment.Near)
					{
						align2 = StringAlignment.Far;
						if (horiz)
							rc = rects[3];
						else
							rc = rects[0];
					}
					else 
					{
						align2 = StringAlignment.Near;
						if (horiz)
							rc = rects[1];
						else
							rc = rects[2];
					}
				}
				else 
					rc = chart.m_rcChart;

				DrawText dt = new DrawText(clrText, align2, alignLine, DT.NoClip, nDL, nDL, true);

				string str = GetDisplayText();
				Size sz = gx.MeasureString(str, font).ToSize();
				// Two screen pixels converted to device units; used as a small inset on the label
				// rectangle.
				int nOffset = chart.XScrToPrn(2);
				// The label band is centred on the line: it starts one text height before the
				// coordinate and spans two text heights. For a horizontal axis this is along X,
				// and the inset then trims the Y extent instead.
				if (horiz)
				{
					rc.X = y - sz.Height;
					rc.Width = sz.Height * 2;
					rc.Inflate(0, -nOffset);
				}
				else
				{
					rc.Y = y - sz.Height;
					rc.Height = sz.Height * 2;
					rc.Inflate(-nOffset, 0);
				}
				// In hit-detection mode the aligned label area is filled with the detection brush
				// instead of drawing text. The size is swapped first for horizontal axes because
				// that text is drawn rotated.
				if (paint.m_bDetecting)
				{
					if (horiz)
						DrawingUtils.SwapSize(ref sz);
					Rectangle rcHit = DrawingUtils.AlignRectangle(ref rc, ref sz, horiz ? alignLine : align2, horiz ? align2 : alignLine, horiz, false);
					gx.FillRectangle(paint.m_brushFill, rcHit);
				}
				else 
				{
					// The rectangle's dimensions are swapped before drawing so the rotated text is
					// laid out against the swapped sides.
					if (horiz)
						DrawingUtils.SwapRectangleDimensions(ref rc);
					dt.DrawString(gx, font, str, ref rc);
				}
				dt.Dispose();
			}
			// Resets the current object in both the early-exit and the drawing paths after it was
			// set above.
			gx.CurrentObject = null;
		}

		void ApplyChange()
		{
			// A plain repaint, for changes that cannot move the label into or out of a margin.
			if (chart != null)
				chart.NotifySetProp(SetPropFlag.Repaint);
		}

		void DesignChange()
		{
			if (chart != null)
				chart.NotifySetProp(SetPropFlag.Repaint | this.GetRefreshFlags());
		}

		internal SetPropFlag GetRefreshFlags()
		{
			SetPropFlag sf = 0;
			// Only a shown, non-hidden label placed by InsideText with Near or Far alignment
			// claims a margin. Near maps to Bottom for horizontal axes and Left otherwise; Far
			// maps to Top or Right.
			if ((cflags & (ConstantFlag.NoLabel | ConstantFlag.Hide)) == 0 && align != StringAlignment.Center && (cflags & ConstantFlag.InsideText) != 0)
			{
				bool horiz = axis.IsHorizontal();
				if (align == StringAlignment.Near)
					sf = horiz ? SetPropFlag.Bottom : SetPropFlag.Left;
				else
					sf = horiz ? SetPropFlag.Top : SetPropFlag.Right;
			}
			return sf;
		}

		internal Font ResolvedFont
		{
			get 
			{ 
				// Order of preference: own font, the owning chart's default font, then a newly
				// created default font when not attached.
				return fontText != null ? fontText : (chart == null ? DrawingUtils.CreateDefaultFont() : chart.OwnerChart.defaultFont);
			}
		}

		#region Public

		/// <summary>Axis associated with the constant.</summary>
		[DefaultValue(AxisItem.AxisX)]
		public AxisItem Axis
		{
			get { return (AxisItem)this.axisnumber; }
			set
			{
				// The number is stored even while unattached. Once attached, the axis switches
				// only when the chart has an axis for it.
				this.axisnumber = (int)value;
				if (chart == null)
					return;
				Axis axisnew = chart.OwnerChart.axes.Item((int)value);
				if (axisnew != null)
				{
					this.axis = axisnew;
					this.DesignChange();
				}	
			}
		}

		/// <summary>The position of the constant.</summary>
		[DefaultValue(0d)]
		public double Value
		{
			get { return this.value; }
			set
			{
				this.value = value;
				this.DesignChange();
			}
		}

		/// <summary>See the remarks for the ConstantFlag enumeration for details.
		/// Default is ConstantFlag.Default.</summary>
		[Editor("SysaVo.ChartFX.Designer.ExternalEditor,ChartFX.Designer, Version=6.2.1342.0", typeof(UITypeEditor))]
		[DefaultValue(ConstantFlag.Default)]
		public ConstantFlag Flags
		{
			get { return cflags; }
			set
			{
				this.cflags = value;
				this.ApplyChange();
			}
		}

		/// <summary>The color to draw the constant label.</summary>
		public Color TextColor
		{
			get 
			{ 
				return (chart != null) ?
					chart.GetElementColor(ElementColor.PixelLine, textColor) :
					textColor;
			}
			set 
			{ 
				textColor = value;
				this.ApplyChange();
			}
		}

		/// <summary>The text for the constant label.</summary>
		[DefaultValue("")]
		public string Text
		{
			get { return text; }
			set
			{
				text = value;
				this.DesignChange();
			}
		}

		/// <summary>String alignment due to horizontal.</summary>
		[DefaultValue(StringAlignment.Near)]
		public StringAlignment Alignment
		{
			get { return align; }
			set 
			{
				align = value;
				this.DesignChange();
			}
		}

		/// <summary>String alignment due to vertical.</summary>
		[DefaultValue(StringAlignment.Near)]
		public StringAlignment LineAlignment
		{
			get { return alignLine; }
			set 
			{	
				alignLine = value;
				ApplyChange();
			}
		}		
        
		/// <summary>The font to draw the constant label.</summary>
		public System.Drawing.Font Font
		{
			get { return ResolvedFont; }
			set
			{
				// The previous own font is disposed before replacement, so a font passed in here
				// becomes owned by this line.
				DrawingUtils.DisposeFont(ref fontText, false);
				fontText = value;
				this.DesignChange();
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int Series
		{
			get { return series; }
			set { series = value; }
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int Point
		{
			get { return point; }
			set { point = value; }
		}

		/// <summary>Should the constant draw its label.</summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DefaultValue(true)]
		public bool ShowText
		{
			get { return (cflags & ConstantFlag.NoLabel) == 0; }
			set 
			{
				if (value == true)
					cflags &= ~ConstantFlag.NoLabel;
				else cflags |= ConstantFlag.NoLabel;
				this.DesignChange();
			}
		}

		/// <summary>Should the constant draw its line.</summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DefaultValue(true)]
		public bool ShowLine
		{
			get { return (cflags & ConstantFlag.LineHidden) == 0; }
			set 
			{
				if (value == true)
					cflags &= ~ConstantFlag.LineHidden;
				else cflags |= ConstantFlag.LineHidden;
				this.ApplyChange();
			}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DefaultValue(false)]
		public bool OutsideText
		{
			// True when the InsideText bit is set; this property and the bit refer to the same
			// state.
			get { return !((cflags & ConstantFlag.InsideText) == 0); }
			set 
			{
				if (value == true)
					cflags |= ConstantFlag.InsideText;
				else cflags &= ~ConstantFlag.InsideText;
				this.DesignChange();
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
		Obsolete("Use Link.Url")]
		public string URL
		{
			get { return Link.Url; }
			set { Link.Url = value; }	
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Link Link
		{
			get 
			{ 
				// Created on first access, so reading Link or URL always allocates a link.
				if (this.link == null)
					this.link = new Link(this, chart, false);
				return this.link;
			}
		}

		#endregion

		#region Object

		/// <summary>Converts to string.</summary>
		public override string ToString()
		{
			if (text	== null || text.Length == 0)
			{
				// An unlabelled constant shows its value, for example "Constant 5", in the current
				// culture.
				return string.Format(CultureInfo.CurrentCulture, "Constant {0}", value);
			}
			return text;
		}

		#endregion

		/// <summary>Should the Font be serialized in the designer.</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeFont()
		{
			return !(fontText == null);
		}
            
		/// <summary>Should the TextColor be serialized in the designer.</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeTextColor()
		{
			return !textColor.IsEmpty;
		}
	}

	/// <summary>
	///	A collection of ConstantLine instances. Members are accessed
	///	using a zero-based index.
	/// </summary>
	public sealed partial class ConstantLineCollection : DisplayBaseCollection
	{
		protected override object NewItem()
		{
			return new ConstantLine();
		}

		internal void DrawAll(MarkerPaint paint, bool bCheck)
		{
			// Each line decides for itself, from bCheck and its Front flag, whether it draws in
			// this pass.
			foreach (ConstantLine c in List)
				c.DrawLabel(paint, bCheck);
		}

		internal void ComputeLabelBounds(SetPropFlag sf, ref Rectangle rc, IGraphicsEx gx)
		{
			foreach (ConstantLine c in List)
			{
				if (c == null)
					continue;
				// Only lines whose margin flags overlap the requested sides add to the bounds.
				SetPropFlag sf2 = c.GetRefreshFlags();
				if ((sf2 & sf) != 0)
				{
					Rectangle rc2 = new Rectangle(0, 0, 0, 0);
					Size sz = gx.MeasureString(c.GetDisplayText(), c.ResolvedFont).ToSize();
					// The margin is the measured text width plus 4. A 40-unit-wide label grows a
					// zero rectangle by 44 on its side, and rc keeps the largest value of each
					// component across all lines.
					DrawingUtils.InflateByFlag(ref rc2, sf2, sz.Width + 4);
					rc.X = System.Math.Max(rc.X, rc2.X);
					rc.Y = System.Math.Max(rc.Y, rc2.Y);
					rc.Width = System.Math.Max(rc.Width, rc2.Width);
					rc.Height = System.Math.Max(rc.Height, rc2.Height);
				}
			}
		}

		internal IUIObject DetectHit(MarkerPaint paint, bool bCheck)
		{
			foreach (ConstantLine c in List)
			{
				// Each label is drawn in detection mode and checked right away. The first hit in
				// list order is returned, so earlier lines take precedence where labels overlap.
				c.DrawLabel(paint, bCheck);
				if (paint.DetectCheck())
					return c;
			}
			return null;
		}

		public ConstantLine this[int n] 
		{ 
			get 
			{ 
				EnsureCount(n);
				return (ConstantLine)List[n]; 
			}
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public void AddRange(ConstantLine[] items)
		{
			AddItems(items);
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public void Add(ConstantLine constLine)
		{
			ConstantLine[] items = new ConstantLine[1];
			items[0] = constLine;
			AddRange(items);
		}

		public void CopyTo(ConstantLine[] items, int index)
		{
			List.CopyTo(items, index);
		}

		public int IndexOf(ConstantLine constantLine)
		{
			return base.IndexOf (constantLine);
		}
	}
}
