/*
 * Property-page UI for the chart: a base tab-page contract, a page for one axis and a two-option
 * prompt dialog. The axis page builds its controls the first time it becomes visible, fills them
 * from the axis in LoadValues, and in ApplyChanges writes them back with a single OnSetProp notice
 * to the chart. SetTarget must run before the page is first shown, because building the controls
 * reads chart and axis. A working grid colour is kept apart from the axis, so the owner-drawn
 * style and weight previews show a colour that is not yet applied. The prompt dialog stores which
 * option was chosen in a public field when OK is clicked.
 */
namespace SysaVo.ChartFX.UI {
  using SysaVo.ChartFX.Base;
  using System;
  using System.Drawing;
  using System.Drawing.Design;
  using System.Resources;
  using System.Windows.Forms;

  /// <summary>
  /// By default a page accepts every value and changes nothing, so subclasses override only what
  /// they need.
  /// </summary>
  internal class PropertyTabPage : TabPage {
    public virtual void ApplyChanges() {}
    public virtual bool IsValid() { return true; }
    public virtual void SetTarget(object target, IUIObject uiObject, PropertyPagesDialog dialog) {}
  }

  internal sealed class AxisPropertyPage : PropertyTabPage {
    private ResourceSet resources;
    private ChartCore chart;
    private Axis axis;
    private GroupBox gridlinesGroup;
    private Label tickmarkLabel;
    private Label gridColorLabel;
    private Label gridStyleLabel;
    private Label gridWeightLabel;
    private CommandDropDown gridColorCombo;
    private ComboBox tickmarkCombo;
    private ComboBox gridStyleCombo;
    private ComboBox gridWeightCombo;
    private CheckBox gridlinesCheck;
    private TextBox stepText;
    private Label stepLabel, minLabel, maxLabel, decimalsLabel, formatLabel;
    private ComboBox formatCombo;
    private CheckBox interlacedCheck;
    private CheckBox twoLevelsCheck;
    private ComboBox labelAngleCombo;
    private System.Windows.Forms.Label labelAngleLabel;
    private CheckBox logCheck;
    private CommandDropDown interlacedColorCombo;
    private GroupBox labelsGroup;
    private GroupBox scaleGroup;
    private Label interlacedColorLabel;
    private TextBox minText, maxText;
    private NumericUpDown decimalsUpDown;
    /// <summary>
    /// A see-through highlight (alpha 64) for selected items in owner-drawn lists. It is created
    /// once and disposed when the handle is destroyed.
    /// </summary>
    private Brush highlightBrush;
    /// <summary>
    /// The grid colour waiting to be applied. It can differ from axis.Grid.Color until ApplyChanges
    /// copies it.
    /// </summary>
    private System.Drawing.Color gridColor;

    public AxisPropertyPage(ResourceSet resSet) {
      resources = resSet;
    }

    /// <summary>
    /// The target is cast straight to ChartCore. A uiObject that is not an Axis falls back to
    /// chart.ada. The tab caption is the text for "YAxis" or "XAxis" looked up through chart.F9.
    /// </summary>
    public override void SetTarget(object target, IUIObject uiObject, PropertyPagesDialog dialog) {
      chart = (ChartCore) target;
      Axis targetAxis = uiObject as Axis;
      if (targetAxis != null) {
        axis = targetAxis;
      } else {
        axis = chart.ada;
      }
      this.Text = chart.F9(axis.isYAxis ? "YAxis" : "XAxis");
    }

    public override bool IsValid() { return true; }

    protected override void OnVisibleChanged(EventArgs ev) {
      // Builds controls only when the page is visible and still empty. Later changes of visibility
      // do nothing, so values are not reloaded when the user switches tabs.
      if (base.Visible && base.Controls.Count == 0) {
        CreateControls();
      }
    }

    protected override void OnHandleDestroyed(EventArgs e) {
      base.OnHandleDestroyed(e);
      // The brush exists only if CreateControls ran, so a page that was never shown has nothing to
      // dispose.
      if (highlightBrush != null) {
        highlightBrush.Dispose();
      }
    }

    private void CreateControls() {
      ResourceBinder binder = new ResourceBinder(resources, typeof(AxisPropertyPage));
      CommandBar commands = chart.Commands;
      base.SuspendLayout();
      tickmarkLabel = PropertyPagesDialog.CreateLabel(binder, "lbTickmark");
      gridColorLabel = PropertyPagesDialog.CreateLabel(binder, "lbGridColor");
      gridStyleLabel = PropertyPagesDialog.CreateLabel(binder, "lbGridStyle");
      gridWeightLabel = PropertyPagesDialog.CreateLabel(binder, "lbGridWeight");
      tickmarkCombo = PropertyPagesDialog.CreateComboBox(binder, "cbTickmark");
      // Each colour picker starts from the axis's current colour as an ARGB value.
      gridColorCombo = PropertyPagesDialog.CreateCommandButton(binder, "cbGridColor", commands, 22, axis.Grid.Color.ToArgb());
      gridStyleCombo = PropertyPagesDialog.CreateComboBox(binder, "cbGridStyle");
      gridWeightCombo = PropertyPagesDialog.CreateComboBox(binder, "cbGridWeight");
      gridlinesCheck = PropertyPagesDialog.CreateCheckBox(binder, "checkGridlines");
      interlacedCheck = PropertyPagesDialog.CreateCheckBox(binder, "checkInterlaced");
      interlacedColorLabel = PropertyPagesDialog.CreateLabel(binder, "lbInterlacedColor");
      interlacedColorCombo = PropertyPagesDialog.CreateCommandButton(binder, "cbInterlacedColor", commands, 22, axis.AlternateColor.ToArgb());
      // The control array decides which controls sit in each group box.
      gridlinesGroup = PropertyPagesDialog.CreateGroupBox(binder, "groupGridlines", new Control[] { gridlinesCheck, tickmarkLabel, tickmarkCombo, gridColorLabel, gridColorCombo, gridStyleLabel, gridStyleCombo, gridWeightLabel, gridWeightCombo, interlacedCheck, interlacedColorLabel, interlacedColorCombo });
      stepLabel = PropertyPagesDialog.CreateLabel(binder, "lbStep");
      minLabel = PropertyPagesDialog.CreateLabel(binder, "lbMin");
      maxLabel = PropertyPagesDialog.CreateLabel(binder, "lbMax");
      formatLabel = PropertyPagesDialog.CreateLabel(binder, "lbFormat");
      decimalsLabel = PropertyPagesDialog.CreateLabel(binder, "lbDecimals");
      stepText = PropertyPagesDialog.CreateTextBox(binder, "textStep");
      minText = PropertyPagesDialog.CreateTextBox(binder, "textMin");
      maxText = PropertyPagesDialog.CreateTextBox(binder, "textMax");
      decimalsUpDown = PropertyPagesDialog.CreateNumericUpDown(binder, "udDecimals");
      formatCombo = PropertyPagesDialog.CreateComboBox(binder, "cbFormat");
      logCheck = PropertyPagesDialog.CreateCheckBox(binder, "checkLog");
      scaleGroup = PropertyPagesDialog.CreateGroupBox(binder, "groupScale", new Control[] { stepLabel, stepText, minLabel, minText, maxLabel, maxText, decimalsLabel, decimalsUpDown, formatLabel, formatCombo, logCheck });
      twoLevelsCheck = PropertyPagesDialog.CreateCheckBox(binder, "check2Levels");
      labelAngleCombo = PropertyPagesDialog.CreateComboBox(binder, "cbLabelAngle");
      labelAngleLabel = PropertyPagesDialog.CreateLabel(binder, "lbLabelAngle");
      labelsGroup = PropertyPagesDialog.CreateGroupBox(binder, "groupLabels", new Control[] { twoLevelsCheck, labelAngleLabel, labelAngleCombo });
      DrawingUtils.FillComboFromEnum(gridStyleCombo, typeof(System.Drawing.Drawing2D.DashStyle));
      // Drops the last DashStyle value, Custom. The item index is cast straight back to DashStyle
      // in ApplyChanges and OnDrawGridStyle, so the list must stay in enum order.
      gridStyleCombo.Items.RemoveAt(gridStyleCombo.Items.Count - 1);
      // Weights 1 to 5: index i stands for width i+1.
      DrawingUtils.FillComboFromRange(gridWeightCombo, 1, 5);
      DrawingUtils.FillComboFromEnum(tickmarkCombo, typeof(TickMark));
      DrawingUtils.FillComboFormatted(labelAngleCombo, chart, "Label{0}", 3);
      // These lists are owner-drawn so the handlers below can paint previews or text from the
      // chart's resources.
      gridStyleCombo.DrawMode = DrawMode.OwnerDrawFixed;
      gridWeightCombo.DrawMode = DrawMode.OwnerDrawFixed;
      formatCombo.DrawMode = DrawMode.OwnerDrawFixed;
      labelAngleCombo.DrawMode = DrawMode.OwnerDrawFixed;
      tickmarkCombo.DrawMode = DrawMode.OwnerDrawFixed;
      gridStyleCombo.DrawItem += new DrawItemEventHandler(OnDrawGridStyle);
      gridWeightCombo.DrawItem += new DrawItemEventHandler(OnDrawGridWeight);
      formatCombo.DrawItem += new DrawItemEventHandler(OnDrawFormat);
      labelAngleCombo.DrawItem += new DrawItemEventHandler(OnDrawLabelAngle);
      tickmarkCombo.DrawItem += new DrawItemEventHandler(OnDrawTickmark);
      gridColorCombo.ValueChanged += new System.EventHandler(OnGridColorChanged);
      interlacedCheck.CheckedChanged += new System.EventHandler(OnInterlacedChanged);
      if (highlightBrush == null) {
        highlightBrush = new System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(64, System.Drawing.SystemColors.Highlight.R, System.Drawing.SystemColors.Highlight.G, System.Drawing.SystemColors.Highlight.B));
      }
      base.Controls.AddRange(new Control[] {
        gridlinesGroup, scaleGroup, labelsGroup
      });
      // Called after the lists are filled, because it selects items by index.
      LoadValues();
      base.ResumeLayout(false);
    }

    public override void ApplyChanges() {
      // The colours are assigned only when they differ from the axis values.
      if (gridColor != axis.Grid.Color) {
        axis.Grid.Color = gridColor;
      }
      int colorId = interlacedColorCombo.SelectedId;
      // A negative SelectedId means a custom colour taken from Parameter as ARGB. Otherwise the
      // palette colour chart.acd.Colors[id] is used, keeping the axis colour's alpha.
      System.Drawing.Color alternateColor = colorId < 0 ? System.Drawing.Color.FromArgb(interlacedColorCombo.Parameter) : System.Drawing.Color.FromArgb(axis.AlternateColor.A, chart.acd.Colors[colorId]);
      if (alternateColor != axis.AlternateColor) {
        axis.AlternateColor = alternateColor;
      }
      axis.TickMark = (TickMark) tickmarkCombo.SelectedIndex;
      axis.Grid.Style = (System.Drawing.Drawing2D.DashStyle) gridStyleCombo.SelectedIndex;
      axis.Grid.Width = (short) (gridWeightCombo.SelectedIndex + 1);
      axis.Gridlines = gridlinesCheck.Checked;
      axis.Interlaced = interlacedCheck.Checked;
      axis.Staggered = twoLevelsCheck.Checked;
      System.Globalization.CultureInfo culture = System.Globalization.CultureInfo.CurrentCulture;
      ValueFormat valueFormat = axis.GetValueFormat(false);
      valueFormat.Decimals = System.Convert.ToInt16(decimalsUpDown.Value, culture);
      // formatCombo holds AxisFormat values (5–8 for dates, 0–4 otherwise), so the selected item
      // is cast rather than its index.
      valueFormat.Format = (AxisFormat) formatCombo.Items[formatCombo.SelectedIndex];
      string text;
      // A box that is empty, or matches this word in any case, counts as automatic.
      string autoText = chart.F9("Auto").ToLower(culture);
      double unit = axis.scaleUnit;
      try {
        text = stepText.Text;
        if (text.Length != 0 && text.ToLower(culture) != autoText) {
          if (valueFormat.IsDateFormat) {
            // Time formats parse a TimeSpan and use its days; other date formats parse a whole
            // number. The result is multiplied by scaleUnit, so "1.12:00:00" gives 1.5 × unit. An
            // automatic entry sets Step to 0. Text that fails to parse leaves Step unchanged.
            axis.Step = (valueFormat.IsTimeFormat ? TimeSpan.Parse(text).TotalDays : Int32.Parse(text)) * unit;
          } else {
            axis.Step = System.Double.Parse(text, culture) * unit;
          }
        } else {
          axis.Step = 0;
        }
      } catch (FormatException) { }
      try {
        text = minText.Text;
        if (text.Length != 0 && text.ToLower(culture) != autoText) {
          // An automatic or unparsable entry leaves Min unchanged, where Step is reset to 0.
          axis.Min = valueFormat.ParseNumber(text) * unit;
        }
      } catch (FormatException) { }
      try {
        text = maxText.Text;
        if (text.Length != 0 && text.ToLower(culture) != autoText) {
          axis.Max = valueFormat.ParseNumber(text) * unit;
        }
      } catch (FormatException) { }
      // Indeterminate means a log base other than 0 or 10 was loaded; it is left as it is.
      if (logCheck.CheckState != CheckState.Indeterminate) {
        axis.logBase = logCheck.CheckState == CheckState.Checked ? 10 : 0;
      }
      int angleIndex = labelAngleCombo.SelectedIndex;
      // Index 0 gives 0°, index 1 gives 90°, index 2 gives 45°.
      axis.LabelAngle = (short) (angleIndex == 1 ? 90 : angleIndex == 0 ? 0 : 45);
      // One notice to the chart after all properties have been set.
      chart.OnSetProp((SetPropFlag) 1561568);
    }

    private void LoadValues() {
      gridColor = axis.Grid.Color;
      tickmarkCombo.SelectedIndex = (int) axis.TickMark;
      gridStyleCombo.SelectedIndex = (int) axis.Grid.Style;
      gridWeightCombo.SelectedIndex = axis.Grid.Width - 1;
      gridlinesCheck.Checked = axis.Gridlines;
      interlacedCheck.Checked = axis.Interlaced;
      twoLevelsCheck.Checked = axis.Staggered;
      ValueFormat valueFormat = axis.GetValueFormat(false);
      bool isDate = valueFormat.IsDateFormat;
      if (isDate) {
        DrawingUtils.FillComboFromRange(formatCombo, 5, 8);
      } else {
        DrawingUtils.FillComboFromRange(formatCombo, 0, 4);
      }
      // Date formats take AxisFormat 5–8, so 5 is subtracted: format 6 selects index 1.
      formatCombo.SelectedIndex = (int) (isDate ? valueFormat.Format - 5 : valueFormat.Format);
      // Decimals do not apply to date formats, so the box is disabled.
      decimalsUpDown.Enabled = !isDate;
      decimalsUpDown.Value = valueFormat.Decimals;
      if (valueFormat.IsDateFormat) {
        // A step of 0 or less is shown as Auto. For time formats the step in days becomes ticks
        // (days × 24 × 3600 × 10⁷), so 0.5 shows as 12:00:00.
        if (axis.stepBase <= 0) {
          stepText.Text = FormatValue(0, true, null);
        } else if (valueFormat.IsTimeFormat) {
          stepText.Text = new TimeSpan((long) (axis.stepBase * 24 * 3600 * 10000000)).ToString();
        } else {
          stepText.Text = ((int) axis.stepBase).ToString(chart.acr);
        }
      } else {
        // FormatValue divides by scaleUnit, which undoes the multiplication in ApplyChanges.
        stepText.Text = FormatValue(axis.stepBase, axis.stepBase <= 0, valueFormat);
      }
      // MaxValue for min, or -MaxValue for max, marks an unset bound and shows Auto, as does
      // AutoScale.
      minText.Text = FormatValue(axis.minValue, axis.minValue == System.Double.MaxValue || axis.AutoScale, valueFormat);
      maxText.Text = FormatValue(axis.maxValue, axis.maxValue == -System.Double.MaxValue || axis.AutoScale, valueFormat);
      logCheck.Enabled = chart.EY(ChartStyle.XY);
      logCheck.CheckState = axis.logBase == 0 ? CheckState.Unchecked : axis.logBase == 10 ? CheckState.Checked : CheckState.Indeterminate;
      // Three-state only when the loaded value was indeterminate, so otherwise the user can choose
      // only on or off.
      logCheck.ThreeState = logCheck.CheckState == CheckState.Indeterminate;
      int labelAngle = axis.LabelAngle;
      labelAngleCombo.SelectedIndex = labelAngle == 90 ? 1 : labelAngle == 0 ? 0 : 2;
      // Each group of controls is enabled by chart.EY for its own ChartStyle flag.
      bool enabled = chart.EY(ChartStyle.NoRange);
      gridlinesCheck.Enabled = enabled;
      interlacedCheck.Enabled = enabled;
      stepText.Enabled = chart.EY(ChartStyle.Stacked);
      enabled = chart.EY(ChartStyle.TickMarks);
      minText.Enabled = enabled;
      maxText.Enabled = enabled;
      UpdateInterlacedColorState();
    }

    private void UpdateInterlacedColorState() {
      interlacedColorCombo.Enabled = interlacedCheck.Checked;
    }

    /// <summary>
    /// When isAuto is set, valueFormat is not used, which lets the date branch pass null.
    /// </summary>
    private string FormatValue(double value, bool isAuto, ValueFormat valueFormat) {
      return isAuto ? chart.F9("Auto") : valueFormat.FormatWithCurrentCulture(value / axis.scaleUnit);
    }

    private void DrawItemBackground(object sender, DrawItemEventArgs args) {
      // Disabled lists use the Control colour; a selected item uses the highlight brush; any other
      // item uses Window.
      args.Graphics.FillRectangle(((Control) sender).Enabled ? ((args.State & DrawItemState.Selected) != 0 ? highlightBrush : SystemBrushes.Window) : SystemBrushes.Control, args.Bounds);
    }

    private void OnDrawGridStyle(object sender, DrawItemEventArgs args) {
      DrawItemBackground(sender, args);
      // The preview line uses the pending gridColor and the dash style whose value equals the item
      // index.
      Pen pen = new Pen(gridColor, 2);
      pen.DashStyle = (System.Drawing.Drawing2D.DashStyle) args.Index;
      // Vertical middle of the item.
      int y = (args.Bounds.Y + args.Bounds.Bottom) / 2;
      args.Graphics.DrawLine(pen, args.Bounds.X + 2, y, args.Bounds.Right - 2, y);
      pen.Dispose();
    }

    private void OnDrawGridWeight(object sender, DrawItemEventArgs args) {
      DrawItemBackground(sender, args);
      // Pen width index+1, the same mapping ApplyChanges uses.
      Pen pen = new Pen(gridColor, (float) (args.Index + 1));
      int y = (args.Bounds.Y + args.Bounds.Bottom) / 2;
      args.Graphics.DrawLine(pen, args.Bounds.X + 2, y, args.Bounds.Right - 2, y);
      pen.Dispose();
    }

    private void OnGridColorChanged(object sender, System.EventArgs args) {
      int colorId = gridColorCombo.SelectedId;
      // Derives the colour the same way as the interlaced colour in ApplyChanges, then repaints
      // both preview lists.
      gridColor = colorId < 0 ? System.Drawing.Color.FromArgb(gridColorCombo.Parameter) : System.Drawing.Color.FromArgb(gridColor.A, chart.acd.Colors[colorId]);
      gridWeightCombo.Invalidate();
      gridStyleCombo.Invalidate();
    }

    private void OnDrawFormat(object sender, System.Windows.Forms.DrawItemEventArgs args) {
      DrawItemBackground(sender, args);
      StringFormat format = new StringFormat();
      format.LineAlignment = StringAlignment.Center;
      AxisFormat axisFormat = (AxisFormat) formatCombo.Items[args.Index];
      // The format name is shown as localized text through chart.F9.
      args.Graphics.DrawString(chart.F9(axisFormat.ToString(chart.acr)), args.Font, SystemBrushes.WindowText, args.Bounds, format);
    }

    private void OnDrawLabelAngle(object sender, System.Windows.Forms.DrawItemEventArgs args) {
      DrawItemBackground(sender, args);
      StringFormat format = new StringFormat();
      format.LineAlignment = StringAlignment.Center;
      args.Graphics.DrawString(labelAngleCombo.Items[args.Index].ToString(), args.Font, SystemBrushes.WindowText, args.Bounds, format);
    }

    private void OnDrawTickmark(object sender, System.Windows.Forms.DrawItemEventArgs args) {
      DrawItemBackground(sender, args);
      StringFormat format = new StringFormat();
      format.LineAlignment = StringAlignment.Center;
      args.Graphics.DrawString(chart.F9(tickmarkCombo.Items[args.Index].ToString()), args.Font, SystemBrushes.WindowText, (RectangleF) args.Bounds, format);
    }

    private void OnInterlacedChanged(object sender, System.EventArgs args) {
      UpdateInterlacedColorState();
    }
  }

  /// <summary>
  /// OK stays disabled until either option is clicked. moreInfoSelected is set only when OK is
  /// clicked, and is true only if the more-info option is checked.
  /// </summary>
  internal sealed class DevStudioPromptForm : Form {
    private RadioButton showChartRadio;
    private RadioButton moreInfoRadio;
    private Button okButton;
    public bool moreInfoSelected;

    public DevStudioPromptForm(ChartCore chart) {
      // The prompt's resources are loaded as a BinaryResourceSet.
      ResourceSet resources = chart.F7("UI.DevStudioPrompt", typeof(BinaryResourceSet));
      ResourceBinder binder = new ResourceBinder(resources, typeof(DevStudioPromptForm));
      PropertyPagesDialog.ApplyFormProperties(binder, this);
      base.FormBorderStyle = FormBorderStyle.FixedDialog;
      base.MinimizeBox = false;
      base.MaximizeBox = false;
      base.StartPosition = FormStartPosition.CenterParent;
      base.SuspendLayout();
      // Adds the four message labels lbMsg1 to lbMsg4.
      for (int line = 1; line <= 4; line++) {
        base.Controls.Add(PropertyPagesDialog.CreateLabel(binder, string.Format("lbMsg{0}", line)));
      }
      showChartRadio = PropertyPagesDialog.CreateRadioButton(binder, "rbShowChart");
      moreInfoRadio = PropertyPagesDialog.CreateRadioButton(binder, "rbMoreInfo");
      okButton = PropertyPagesDialog.CreateButton(binder, "");
      okButton.Enabled = false;
      // One shared handler: clicking either option enables OK.
      EventHandler optionClick = new EventHandler(OnOptionClick);
      showChartRadio.Click += optionClick;
      moreInfoRadio.Click += optionClick;
      okButton.Click += new System.EventHandler(OnOkClick);
      base.Controls.AddRange(new Control[] {
        showChartRadio, moreInfoRadio, okButton
      });
      base.ResumeLayout();
    }

    private void OnOptionClick(object sender, EventArgs args) {
      okButton.Enabled = true;
    }

    private void OnOkClick(object sender, EventArgs args) {
      moreInfoSelected = moreInfoRadio.Checked;
      base.DialogResult = DialogResult.OK;
      base.Close();
    }
  }
}
