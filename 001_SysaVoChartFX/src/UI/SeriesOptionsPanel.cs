/*
 * Builds and runs a property page that edits the drawing attributes of one chart series, or of all
 * series at once when no single series is given. SetTarget picks the SeriesAttributes object and
 * index. The controls are built the first time the page becomes visible, and LoadValues then
 * copies the attributes into the controls and into working fields such as fillColor, scheme and
 * gallery. Change handlers update those fields, enable or disable dependent controls and repaint
 * the owner-drawn combo boxes, which draw their previews from the same fields. ApplyChanges writes
 * the controls and fields back to the chart and notifies it once.
 */
#region Using directives
using System;
using System.Globalization;
using System.Resources;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using SysaVo.ChartFX.Base;
#endregion

namespace SysaVo.ChartFX.UI
{
/// <summary>
/// Holds working copies of colours, scheme, gallery, border effect and cylinder sides, so previews
/// and enabling rules react at once while nothing reaches the chart until ApplyChanges.
/// </summary>
internal sealed class SeriesOptionsPanel : PropertyTabPage
	{
	private GroupBox groupBorder;
	private GroupBox groupMarker;
	private CheckBox checkPointLabels;
	private Label lbMarkerShape;
	private GroupBox groupFill;
	private Label lbFillColor;
	private CheckBox checkColorLine;
	private Label lbSeries;
	private ComboBox cbBorderStyle;
	private Label lbBorderWeight;
	private ComboBox cbBorderWeight;
	private Label lbMarkerSize;
	private Label lbBorderStyle;
	private Label lbBorderColor;
	private Label lbGallery;
	private Label lbScheme;
	private Label lbPattern;
	private Label lbAlternateColor;
	private Label lbBorderEffect;
	private ComboBox cbMarkerShape;
	private ComboBox cbPattern;
	private ComboBox cbBorderEffect;
	private NumericUpDown udMarkerSize;
	private CheckBox checkBorder;
	private RadioButton radioSquare;
	private RadioButton radioCylinder;
	private RadioButton radioCone;
	private Label lbGapWidth;
	private NumericUpDown udGapWidth;
	private GroupBox groupBar;
	private CommandDropDown cbAlternateColor;
	private CommandDropDown cbFillColor;
	private CommandDropDown cbBorderColor;
	private CommandComboBox cbGallery;
	private CommandComboBox cbScheme;

	/// <summary>
	/// Supplies localized control text through ResourceBinder in CreateControls.
	/// </summary>
	private ResourceSet resourceSet;
	private ChartCore chart;
	/// <summary>
	/// Attributes shown by the page; when a single series is edited, ApplyChanges writes to the
	/// chart's own Series entry at seriesIndex instead.
	/// </summary>
	private SeriesAttributes series;
	/// <summary>
	/// Translucent highlight brush for selected combo items, created in CreateControls and disposed
	/// with the handle.
	/// </summary>
	private Brush hbrushBorder;
	/// <summary>
	/// -1 means all series; otherwise the index of the edited series.
	/// </summary>
	private int seriesIndex;
	private Gallery gallery;
	/// <summary>
	/// Set from the gallery's NotScheme property; while true, every fill control stays disabled.
	/// </summary>
	private bool notScheme;
	/// <summary>
	/// Signed side count as loaded: 0 means square bars, negative means cone and positive means
	/// cylinder. Its magnitude is reused when writing back.
	/// </summary>
	private int cylSides;
	private Scheme scheme;
	private Color fillColor, alternateColor, borderColor;
	private BorderEffect borderEffect;

	public SeriesOptionsPanel (ResourceSet resSet): base()
		{
		this.resourceSet = resSet;
		}

	/// <summary>
	/// Must run before the page is shown, since CreateControls and LoadValues read series and
	/// seriesIndex. A point hit uses the chart's adg entry when adg exists, and otherwise a new
	/// SeriesAttributes over chart.ade. A SeriesAttributes item is used as is. Anything else edits
	/// all series through GlobalSeriesAttributes with index -1.
	/// </summary>
	public override void SetTarget (
		object target,
		IUIObject item,
		PropertyPagesDialog dialog)
		{
		chart = (ChartCore)target;

		this.Text = chart.F9 ("Series");

		PointHitTarget hitTarget = item as PointHitTarget;
		if (hitTarget != null)
			{
			series = (chart.adg != null) ? chart.adg[hitTarget.SeriesIndex] : new SeriesAttributes (chart.ade, hitTarget.SeriesIndex);
			seriesIndex = hitTarget.SeriesIndex;
			}
		else
			{
			SeriesAttributes sa = item as SeriesAttributes;
			if (sa != null)
				{
				series = sa;
				seriesIndex = sa.SeriesIndex;
				}
			else
				{
				series = new GlobalSeriesAttributes (chart.ade);
				seriesIndex = -1;
				}
			}
		}

	public override bool IsValid()
		{
		return true;
		}

	/// <summary>
	/// Controls are built on the first show only; the Controls.Count check stops later visibility
	/// changes from building them again.
	/// </summary>
	protected override void OnVisibleChanged (EventArgs ev)
		{
		if (this.Visible && this.Controls.Count == 0)
			CreateControls();
		}

	/// <summary>
	/// Releases the selection brush used by DrawItemBackground.
	/// </summary>
	protected override void OnHandleDestroyed (EventArgs e)
		{
		base.OnHandleDestroyed (e);
		if (hbrushBorder != null)
			hbrushBorder.Dispose();
		}

	/// <summary>
	/// Layout is suspended while controls are created, grouped and filled. LoadValues runs before
	/// layout resumes, so the first layout already sees the loaded values and group visibility.
	/// </summary>
	private void CreateControls()
		{
		this.SuspendLayout();

		ResourceBinder res = new ResourceBinder (resourceSet, typeof (SeriesOptionsPanel));
		CommandBar cb = chart.Commands;

		lbBorderColor = PropertyPagesDialog.CreateLabel (res, "lbBorderColor");
		checkColorLine = PropertyPagesDialog.CreateCheckBox (res, "checkColorLine");
		lbFillColor = PropertyPagesDialog.CreateLabel (res, "lbFillColor");
		// The colour buttons start from the series' current ARGB values.
		cbFillColor = PropertyPagesDialog.CreateCommandButton (res, "cbFillColor", cb, 22, series.Color.ToArgb());
		checkPointLabels = PropertyPagesDialog.CreateCheckBox (res, "checkPointLabels");
		udMarkerSize = PropertyPagesDialog.CreateNumericUpDown (res, "udMarkerSize");
		lbMarkerSize = PropertyPagesDialog.CreateLabel (res, "lbMarkerSize");
		cbMarkerShape = PropertyPagesDialog.CreateComboBox (res, "cbMarkerShape");
		lbMarkerShape = PropertyPagesDialog.CreateLabel (res, "lbMarkerShape");
		lbGallery = PropertyPagesDialog.CreateLabel (res, "lbGallery");
		cbGallery = PropertyPagesDialog.CreateCommandComboBox (res, "cbGallery", cb, 30, 44, -1);
		cbBorderStyle = PropertyPagesDialog.CreateComboBox (res, "cbBorderStyle");
		cbBorderColor = PropertyPagesDialog.CreateCommandButton (res, "cbBorderColor", cb, 22, series.BorderColor.ToArgb());
		lbBorderWeight = PropertyPagesDialog.CreateLabel (res, "lbBorderWeight");
		lbBorderStyle = PropertyPagesDialog.CreateLabel (res, "lbBorderStyle");
		cbBorderWeight = PropertyPagesDialog.CreateComboBox (res, "cbBorderWeight");
		lbSeries = PropertyPagesDialog.CreateLabel (res, "lbSeries");
		lbBorderEffect = PropertyPagesDialog.CreateLabel (res, "lbBorderEffect");
		cbBorderEffect = PropertyPagesDialog.CreateComboBox (res, "cbBorderEffect");
		lbScheme = PropertyPagesDialog.CreateLabel (res, "lbScheme");
		cbScheme = PropertyPagesDialog.CreateCommandComboBox (res, "cbScheme", cb, -1, 71, -1);
		lbPattern = PropertyPagesDialog.CreateLabel (res, "lbPattern");
		cbPattern = PropertyPagesDialog.CreateComboBox (res, "cbPattern");
		lbAlternateColor = PropertyPagesDialog.CreateLabel (res, "lbAlternateColor");
		cbAlternateColor = PropertyPagesDialog.CreateCommandButton (res, "cbAlternateColor", cb, 22, series.AlternateColor.ToArgb());
		checkBorder = PropertyPagesDialog.CreateCheckBox (res, "checkBorder");
		lbGapWidth = PropertyPagesDialog.CreateLabel (res, "lbGapWidth");
		udGapWidth = PropertyPagesDialog.CreateNumericUpDown (res, "udGapWidth");
		radioSquare = PropertyPagesDialog.CreateRadioButton (res, "radioSquare");
		radioCylinder = PropertyPagesDialog.CreateRadioButton (res, "radioCylinder");
		radioCone = PropertyPagesDialog.CreateRadioButton (res, "radioCone");

		// Marker sizes start at 1; LoadValues lowers this when a stored size is smaller.
		udMarkerSize.Minimum = 1;
		// Gap width moves in steps of 10.
		udGapWidth.Increment = 10;

		groupFill = PropertyPagesDialog.CreateGroupBox (res, "groupFill", new Control[] {lbFillColor,cbFillColor,lbScheme,cbScheme,lbPattern,cbPattern,lbAlternateColor,cbAlternateColor});
		groupMarker = PropertyPagesDialog.CreateGroupBox (res, "groupMarker", new Control[] { udMarkerSize, lbMarkerSize, cbMarkerShape, lbMarkerShape, checkColorLine });
		groupBar = PropertyPagesDialog.CreateGroupBox (res, "groupBar", new Control[] { lbGapWidth, udGapWidth, radioSquare, radioCylinder, radioCone });
		groupBorder = PropertyPagesDialog.CreateGroupBox (res, "groupBorder", new Control[] { cbBorderStyle, cbBorderColor, lbBorderWeight, lbBorderStyle, lbBorderColor, cbBorderWeight, lbBorderEffect, cbBorderEffect, checkBorder });

		DrawingUtils.FillComboFromEnum (cbMarkerShape, typeof (MarkerShape));
		DrawingUtils.FillComboFromEnum (cbPattern, typeof (HatchStyle));
		DrawingUtils.FillComboFromEnum (cbBorderStyle, typeof (DashStyle));
		// The last DashStyle entry is dropped, so the remaining indices still cast straight to
		// DashStyle in DrawLine and ApplyChanges.
		cbBorderStyle.Items.RemoveAt (cbBorderStyle.Items.Count - 1);
		// Weights 1 to 5 occupy indices 0 to 4, so a weight is always the selected index plus one.
		DrawingUtils.FillComboFromRange (cbBorderWeight, 1, 5);
		DrawingUtils.FillComboFromEnum (cbBorderEffect, typeof (BorderEffect));

		// These five lists are drawn by hand, so each entry previews its shape, pattern, line or
		// effect in the current colours.
		cbMarkerShape.DrawMode = DrawMode.OwnerDrawFixed;
		cbPattern.DrawMode = DrawMode.OwnerDrawFixed;
		cbBorderStyle.DrawMode = DrawMode.OwnerDrawFixed;
		cbBorderWeight.DrawMode = DrawMode.OwnerDrawFixed;
		cbBorderEffect.DrawMode = DrawMode.OwnerDrawFixed;
		cbMarkerShape.DrawItem += new DrawItemEventHandler (DrawMarkerShape);
		cbPattern.DrawItem += new DrawItemEventHandler (DrawPattern);
		cbBorderStyle.DrawItem += new DrawItemEventHandler (DrawLine);
		cbBorderWeight.DrawItem += new DrawItemEventHandler (DrawLineWeight);
		cbBorderEffect.DrawItem += new DrawItemEventHandler (DrawEffect);

		// Handlers only update working fields and dependent controls; the series itself changes
		// only in ApplyChanges.
		cbBorderEffect.SelectionChangeCommitted += new EventHandler (OnChangeEffect);
		cbScheme.SelectionChangeCommitted += new EventHandler (OnChangeScheme);
		cbGallery.SelectionChangeCommitted += new EventHandler (OnChangeGallery);
		cbFillColor.ValueChanged += new EventHandler (OnFillColorChanged);
		cbAlternateColor.ValueChanged += new EventHandler (OnAlternateColorChanged);
		cbBorderColor.ValueChanged += new EventHandler (OnBorderColorChanged);
		checkBorder.CheckedChanged += new EventHandler (OnCheckBorderChanged);

		// Selected items are painted in the system highlight colour at alpha 64 out of 255.
		if (hbrushBorder == null)
			hbrushBorder = new SolidBrush (Color.FromArgb (64, System.Drawing.SystemColors.Highlight.R, System.Drawing.SystemColors.Highlight.G, System.Drawing.SystemColors.Highlight.B));

		this.Controls.AddRange (new Control[] { checkPointLabels, groupMarker, groupBar, groupBorder, groupFill, lbSeries, lbGallery, cbGallery });

		LoadValues();

		this.ResumeLayout (false);
		}

	/// <summary>
	/// For one series the target is the chart's own Series entry; for all series it is the
	/// GlobalSeriesAttributes made in SetTarget. Colours, gallery, pattern and the type mask are
	/// assigned only when they differ, while the other attributes are always written.
	/// </summary>
	public override void ApplyChanges()
		{
		CultureInfo ci = CultureInfo.CurrentCulture;
		SeriesAttributes target;

		if (seriesIndex >= 0)
			target = chart.Series [seriesIndex];
		else
			target = series;
		// Gallery changes go through chart.EG with the series index, not through the Gallery
		// property.
		if ((target.Gallery != gallery))
			chart.EG (seriesIndex, (int)gallery);
		// An empty (automatic) colour was loaded as black, so black leaves it empty.
		if (((target.Color.IsEmpty ? Color.Black : target.Color) != fillColor))
			target.Color = fillColor;
		if ((target.AlternateColor != alternateColor))
			target.AlternateColor = alternateColor;
		if ((target.BorderColor != borderColor))
			target.BorderColor = borderColor;
		target.BorderEffect = borderEffect;
		// With no marker selection, the stored shape stays as it was.
		int i = cbMarkerShape.SelectedIndex;
		if (i >= 0)
			target.MarkerShape = (MarkerShape)i;
		// Selected index 2 gives width 3.
		target.LineWidth = (short)(cbBorderWeight.SelectedIndex + 1);
		target.Scheme = scheme;
		HatchStyle hs = (HatchStyle)cbPattern.SelectedIndex;
		if ((target.Pattern != hs))
			target.Pattern = hs;
		target.LineStyle = (DashStyle)cbBorderStyle.SelectedIndex;
		target.Border = checkBorder.Checked;
		target.PointLabels = checkPointLabels.Checked;
		target.MarkerSize = Convert.ToInt16 (udMarkerSize.Value, ci);
		// Volume is the complement of gap width: a gap of 20 stores volume 80.
		target.Volume = (short)(100 - Convert.ToInt16 (udGapWidth.Value, ci));
		// A loaded side count keeps its size, so -12 becomes 12, and 64 is used when none was
		// loaded. Cylinder stores the count as positive, cone as negative and square as 0.
		int sides = (cylSides != 0) ? Math.Abs (cylSides) : 64;
		target.CylSides = radioSquare.Checked ? (short)0 : radioCylinder.Checked ? (short)sides : (short)(-sides);
		ChartType ct, ctOld;
		ct = ctOld = target.TypeMask;
		// Only the Line flag of the type mask is touched; the other flags keep their values.
		if (checkColorLine.Checked)
			ct |= ChartType.Line;
		else
			ct &= ~ChartType.Line;
		if (ct != ctOld)
			target.TypeMask = ct;
		// For a single series, each attribute equal to the all-series default is reset to null.
		// Codes run from 0 up to the count of AttributeCode values minus one. chart.FQ is then
		// called with IdFrame.
		if (seriesIndex != -1)
			{
			// remove duplicate default values from series attributes
			AttributeCode lastAC = (AttributeCode)(Enum.GetValues(typeof (AttributeCode)).Length - 1);
			GlobalSeriesAttributes SANull = new GlobalSeriesAttributes (chart.ade);
			for (AttributeCode ac = 0; ac <= lastAC; ac++)
				{
				object oNull = SANull.GetAttribute (ac);
				object o = target.GetAttribute (ac);
				if (o != null && oNull != null && oNull.Equals (o))
					target.SetAttribute (ac, null);
				}
			chart.FQ (AttributeCode.IdFrame);
			}
		// The chart is notified once after all writes, with flags covering series, gallery,
		// layout, legend, title and axis, plus NoInvalidate.
		chart.OnSetProp (SetPropFlag.Series | SetPropFlag.Gallery | SetPropFlag.Layout | SetPropFlag.Legend | SetPropFlag.Title | SetPropFlag.Axis | SetPropFlag.NoInvalidate);
		}

	/// <summary>
	/// Working fields are filled before the update helpers run at the end, since those helpers read
	/// gallery, scheme, borderEffect and the checkboxes.
	/// </summary>
	private void LoadValues()
		{
		// set label text
		if (seriesIndex >= 0)
			lbSeries.Text = series.ToString();
		else
			lbSeries.Text = chart.F9 ("AllSeries");

		// get original values
		scheme = series.Scheme;
		fillColor = series.Color;
		// This gives the previews a colour they can draw; ApplyChanges maps it back as its own
		// comment describes.
		if (fillColor.IsEmpty)
			fillColor = Color.Black;
		alternateColor = series.AlternateColor;
		borderEffect = series.BorderEffect;
		borderColor = series.BorderColor;
		gallery = series.Gallery;

		// initialize buttons
		cbBorderWeight.SelectedIndex = series.LineWidth - 1;
		cbScheme.SelectedIndex = (int)scheme;
		cbPattern.SelectedIndex = (int)series.Pattern;
		cbBorderEffect.SelectedIndex = (int)borderEffect;
		cbBorderStyle.SelectedIndex = (int)series.LineStyle;

		int itemToSelect;
		// Galleries 1 to 20 map to command IDs 44 to 63, so gallery 3 gives 46. Others come from
		// the command bar's position lookup. The result is then searched among cbGallery's items.
		if ((int)gallery <= 20)
			itemToSelect = (int)gallery - 1 + 44;
		else
			{
			ICommandBar cb = chart.aeb;
			itemToSelect = cb.GetCommandPosFromID ((int)gallery);
			}

		cbGallery.SelectedIndex = cbGallery.Items.IndexOf (itemToSelect);
		checkBorder.Checked = series.Border;
		checkPointLabels.Checked = series.PointLabels;
		int i = (int)series.MarkerShape;
		if (i >= 0)
			cbMarkerShape.SelectedIndex = i;
		int n = series.MarkerSize;
		// NumericUpDown rejects a Value outside Minimum and Maximum, so the range is widened to
		// take the stored size; a size of 0 lowers Minimum to 0.
		if (n < (int)udMarkerSize.Minimum)
			udMarkerSize.Minimum = n;
		else if (n > (int)udMarkerSize.Maximum)
			udMarkerSize.Maximum = n;
		udMarkerSize.Value = n;
		checkColorLine.Checked = (series.TypeMask & ChartType.Line) != 0;
		// The gap width shown is 100 minus the volume.
		udGapWidth.Value = 100 - series.Volume;
		// The sign of the side count picks which bar shape radio is checked.
		cylSides = series.CylSides;
		if (cylSides == 0)
			radioSquare.Checked = true;
		else if (cylSides < 0)
			radioCone.Checked = true;
		else
			radioCylinder.Checked = true;
		// Whether the gallery list is enabled comes from chart.EY, passed the style that matches
		// all series or one series.
		cbGallery.Enabled = chart.EY ( seriesIndex == -1 ? ChartStyle.UseDefaultGalleryForData : ChartStyle.UseDefaultGalleryForSeries);
		UpdateGalleryProperties();
		UpdateFillControls();
		UpdateBorderControls();
		}

	/// <summary>
	/// Gallery values up to 20 are resolved through chart.ade.MX, with the gallery itself as the
	/// client value. Larger values go through chart.adr.FindGalleryByIndex, which also yields the
	/// client value. The Points property shows the marker group and hides the bar group. The Shape
	/// property shows the bar group only when Points is absent.
	/// </summary>
	private void UpdateGalleryProperties()
		{
		IGalleryType gt;
		IGalleryTypeEx gtEx;
		GalleryProp gp;
		int gtClient;

		// get available properties
		if ((int)gallery <= 20)
			{
			chart.ade.MX (gallery, out gt, out gtEx);
			gtClient = (int)gallery;
			}
		else
			gt = chart.adr.FindGalleryByIndex ((int)gallery, out gtClient);
		gp = gt.GetProperties (gtClient);

		bool bPoints = (gp & GalleryProp.Points) != 0;
		bool bTstd = (gp & GalleryProp.Shape) != 0;
		groupMarker.Visible = bPoints;
		groupBar.Visible = bPoints ? false : bTstd;
		notScheme = (gp & GalleryProp.NotScheme) != 0;
		}

	/// <summary>
	/// All three fill controls stay disabled when editing all series or when the gallery sets
	/// NotScheme. Otherwise pattern needs OpenPattern or ClosedPattern, fill colour needs anything
	/// but OpenPattern, and alternate colour needs ClosedPattern or Gradient.
	/// </summary>
	private void UpdateFillControls()
		{
		cbPattern.Enabled = seriesIndex>=0 && (scheme==Scheme.OpenPattern || scheme==Scheme.ClosedPattern) && !notScheme;
		cbFillColor.Enabled = seriesIndex>=0 && scheme!=Scheme.OpenPattern && !notScheme;
		cbAlternateColor.Enabled = seriesIndex>=0 && (scheme==Scheme.ClosedPattern||scheme==Scheme.Gradient) && !notScheme;
		}

	/// <summary>
	/// Every border control follows the border checkbox. Colour is also disabled while a border
	/// effect is chosen, because GetBrushPen then derives the line colour from the fill.
	/// </summary>
	private void UpdateBorderControls()
		{
		bool checkBorderEnabled = this.checkBorder.Checked;
		this.cbBorderEffect.Enabled = checkBorderEnabled;
		this.cbBorderColor.Enabled = (checkBorderEnabled && (borderEffect == BorderEffect.None));
		this.cbBorderWeight.Enabled = checkBorderEnabled;
		this.cbBorderStyle.Enabled = checkBorderEnabled;
		}

	/// <summary>
	/// Disabled lists paint in the Control colour. Enabled lists paint the highlight brush behind
	/// the selected item and the Window colour elsewhere.
	/// </summary>
	private void DrawItemBackground (object sender, DrawItemEventArgs ev)
		{
		ev.Graphics.FillRectangle (((Control)sender).Enabled ? (ev.State & DrawItemState.Selected) != 0 ? hbrushBorder : System.Drawing.SystemBrushes.Window : System.Drawing.SystemBrushes.Control, ev.Bounds);
		}

	private void DrawEffect (object sender, DrawItemEventArgs ev)
		{
		DrawItemBackground (sender, ev);
		StringFormat format = new StringFormat();
		format.LineAlignment = StringAlignment.Center;
		// The item's text passes through chart.F9 before it is drawn.
		ev.Graphics.DrawString (chart.F9 (cbBorderEffect.Items [ev.Index].ToString()), ev.Font, System.Drawing.SystemBrushes.WindowText, ev.Bounds, format);
		}

	private void DrawPattern (object sender, DrawItemEventArgs ev)
		{
		DrawItemBackground (sender, ev);
		if (ev.Index < 0)
			return;

		// The item index is taken modulo 53 before the cast to HatchStyle.
		HatchStyle hs = (HatchStyle)(ev.Index % 53);

		// OpenPattern previews black on white; other schemes preview the fill colour over the
		// alternate colour.
		Brush brush = new HatchBrush (hs, scheme == Scheme.OpenPattern ? Color.Black : fillColor, scheme == Scheme.OpenPattern ? Color.White : alternateColor);

		Rectangle rc = ev.Bounds;
		// Shrinks the swatch by 3 pixels on each side to leave a margin inside the item.
		rc.Inflate (-3, -3);

		ev.Graphics.FillRectangle (brush, rc);
		ev.Graphics.DrawRectangle (System.Drawing.SystemPens.ControlDarkDark, rc);

		brush.Dispose();
		}

	/// <summary>
	/// With a border effect, the line colour is derived from the fill colour by
	/// GetBorderEffectColor, using black when the fill is empty. Without an effect it is
	/// borderColor. The caller disposes the returned pen.
	/// </summary>
	private Pen GetBrushPen (int nWidth, DashStyle ds)
		{
		Color cr = fillColor;
		if (cr.IsEmpty)
			cr = Color.Black;
		if (borderEffect != BorderEffect.None)
			cr = DrawingUtils.GetBorderEffectColor (borderEffect, cr);
		else
			cr = borderColor;
		Pen pen = new Pen (cr, nWidth);
		pen.DashStyle = ds;
		return pen;
		}

	private void DrawLine (object sender, DrawItemEventArgs ev)
		{
		DrawItemBackground (sender, ev);

		// The item index is the dash style, matching the list trimmed in CreateControls.
		Pen pen = GetBrushPen (2, (DashStyle)ev.Index);
		int m = (ev.Bounds.Y + ev.Bounds.Bottom) / 2;
		ev.Graphics.DrawLine (pen, ev.Bounds.X + 2, m, ev.Bounds.Right - 2, m);
		pen.Dispose();
		}

	private void DrawLineWeight (object sender, DrawItemEventArgs ev)
		{
		DrawItemBackground (sender, ev);
		// Item index 0 draws width 1, matching the weight that ApplyChanges stores.
		Pen pen = GetBrushPen (ev.Index + 1, DashStyle.Solid);
		int m = (ev.Bounds.Y + ev.Bounds.Bottom) / 2;
		ev.Graphics.DrawLine (pen, ev.Bounds.X + 2, m, ev.Bounds.Right - 2, m);
		pen.Dispose();
		}

	private void DrawMarkerShape (object sender, DrawItemEventArgs ev)
		{
		DrawItemBackground (sender, ev);
		if (ev.Index < 0)
			return;

		Brush brush = new SolidBrush (fillColor);
		Pen pen = GetBrushPen (1, DashStyle.Solid);
		ev.Graphics.SmoothingMode = SmoothingMode.AntiAlias;

		GraphicsEx ge = new GraphicsEx (ev.Graphics);
		// The marker is centred in the item, with a size of half the item height minus 2; a height
		// of 16 gives 6.
		MarkerPaint.DrawMarkerShape (ge, ev.Bounds.X + ev.Bounds.Width / 2, ev.Bounds.Y + ev.Bounds.Height / 2,
			ev.Bounds.Height / 2 - 2, (MarkerShape)ev.Index, brush, pen, pen,
			false, null, null);

		pen.Dispose();
		brush.Dispose();
		}

	private void OnChangeGallery (object sender, EventArgs ev)
		{
		// Items hold command IDs. IDs 44 to 63 map back to galleries 1 to 20, so 50 gives 7. Any
		// other value is passed to chart.aeb as a position, and the command found there supplies
		// the gallery.
		int i = (int)cbGallery.SelectedItem;
		if (i >= 44 && i <= 63)
			gallery = (Gallery)(i - 44 + 1);
		else
			{
			ICommandBar cbParent = chart.aeb;
			gallery = (Gallery)cbParent.GetCommandFromPos (i).ID;
			}
		// A gallery change can show or hide the marker and bar groups and alter NotScheme, so fill
		// enabling is recomputed.
		UpdateGalleryProperties();
		UpdateFillControls();
		}

	private void OnChangeScheme (object sender, EventArgs ev)
		{
		// The scheme is the combo index cast directly.
		scheme = (Scheme)cbScheme.SelectedIndex;
		UpdateFillControls();
		}

	private void OnChangeEffect (object sender, EventArgs ev)
		{
		// The effect changes the colour that GetBrushPen picks, so the line and marker previews
		// are repainted.
		borderEffect = (BorderEffect)cbBorderEffect.SelectedIndex;

		// Let these guys redraw themselves
		cbMarkerShape.Invalidate();
		cbBorderWeight.Invalidate();
		cbBorderStyle.Invalidate();

		UpdateBorderControls();
		}

	private void OnFillColorChanged (object sender, EventArgs ev)
		{
		int i = cbFillColor.SelectedId;
		// A negative SelectedId means a custom colour held as ARGB in Parameter. Otherwise palette
		// entry i from chart.acd.Colors is used with the current alpha kept, so a fill at alpha
		// 128 stays at 128.
		this.fillColor = (i < 0) ? Color.FromArgb(cbFillColor.Parameter) : Color.FromArgb(fillColor.A, chart.acd.Colors[i]);

		// Let these guys redraw themselves
		cbPattern.Invalidate();
		cbMarkerShape.Invalidate();
		cbBorderWeight.Invalidate();
		cbBorderStyle.Invalidate();
		}

	private void OnAlternateColorChanged (object sender, EventArgs ev)
		{
		int i = cbAlternateColor.SelectedId;
		// The alternate colour appears only in the pattern preview.
		this.alternateColor = (i < 0) ? Color.FromArgb(cbAlternateColor.Parameter) : Color.FromArgb(alternateColor.A, chart.acd.Colors[i]);

		// Let these guys redraw themselves
		cbPattern.Invalidate();
		}

	private void OnBorderColorChanged (object sender, EventArgs ev)
		{
		int i = cbBorderColor.SelectedId;
		// The border colour appears in previews only while no border effect is set.
		this.borderColor = (i < 0) ? Color.FromArgb(cbBorderColor.Parameter) : Color.FromArgb(borderColor.A, chart.acd.Colors[i]);

		// Let these guys redraw themselves
		cbMarkerShape.Invalidate();
		cbBorderWeight.Invalidate();
		cbBorderStyle.Invalidate();
		}

	private void OnCheckBorderChanged (object sender, EventArgs ev)
		{
		// Enables or disables the border controls to follow the checkbox.
		UpdateBorderControls();
		}
	}
}
