/*
 * Shows a modal dialog of tabbed property pages for a chart object, and supplies factory helpers
 * that build WinForms controls whose layout and text come from resources. Each helper looks up
 * keys of the form "component.Property" through a ResourceBinder and sets a property only when a
 * value is found, apart from a few fixed overrides. The dialog hands each page its target and
 * records which tabs have been selected. On OK or Apply it validates those pages before applying
 * any of them, then sends a command to the chart. BinaryResourceSet fills a ResourceSet from a
 * compact binary stream using the same key form, so the binder can read from it like any other
 * resource set.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Data;
using System.IO;
using System.Resources;
using System.Windows.Forms;
using System.Reflection;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.UI {

	internal sealed class PropertyPagesDialog : System.Windows.Forms.Form {
		#region Instance Properties and Variables

		private System.Windows.Forms.TabControl tabPages;
		private System.Windows.Forms.Button btnOk;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnApply;
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// One flag per page, in the same order as pages. A set flag means the page has been the
		/// selected tab and takes part in validation and apply. At first only the starting page is
		/// set.
		/// </summary>
		private bool[] pageInitialized;
		private object target;
		private PropertyTabPage[] pages;
		private DialogState state;
		private System.Resources.ResourceSet resourceSet;
		private SysaVo.ChartFX.Base.IUIObject hitObject;
		private int initialPage;
		#endregion

		public PropertyPagesDialog(object obj, SysaVo.ChartFX.Base.IUIObject objHit, IItemProvider specifyPages, ResourceSet resSet, int currentPage) {
			// Pages are fetched before currentPage is checked so that the count is known. An index
			// past the end falls back to the first page: with 3 pages, a request for page 5 opens
			// page 0. At this point state is still null.
			pages = specifyPages.GetItems(this, state);
			if (currentPage >= pages.Length) {
				currentPage = 0;
			}
			resourceSet = resSet;
			initialPage = currentPage;
			// InitializeComponent reads resourceSet and initialPage, so both must be assigned
			// before this call.
			InitializeComponent();
			state = null;

			pageInitialized = new bool[pages.Length];
			target = obj;
			hitObject = objHit;

			// Every page is added as a tab and given the target, the hit object and this dialog.
			// The starting page is then flagged, since it is the one shown first.
			foreach (System.Windows.Forms.Control c in pages) {
				tabPages.Controls.Add(c);
				((PropertyTabPage) c).SetTarget(target, hitObject, this);
			}
			pageInitialized[currentPage] = true;

			FormBorderStyle = FormBorderStyle.FixedDialog;
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing ) {
			if( disposing ) {
				if(components != null) {
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		// Component Designer code
		private void InitializeComponent() {
			ResourceBinder resources = new ResourceBinder(resourceSet, typeof(PropertyPagesDialog));
			SuspendLayout();
			btnOk = PropertyPagesDialog.CreateButton(resources, "btnOk");
			btnCancel = PropertyPagesDialog.CreateButton(resources, "btnCancel");
			btnApply = PropertyPagesDialog.CreateButton(resources, "btnApply");
			tabPages = PropertyPagesDialog.CreateTabControl(resources, "tabPages");
			tabPages.SelectedIndex = initialPage;
			btnOk.Click += new EventHandler(this.OnOkClick);
			btnCancel.Click += new EventHandler(this.OnCancelClick);
			btnApply.Click += new EventHandler(this.OnApplyClick);
			tabPages.SelectedIndexChanged += new EventHandler(this.OnSelectedPageChanged);
			PropertyPagesDialog.ApplyFormProperties(resources, this);
			Controls.AddRange(new System.Windows.Forms.Control[]{
						 this.btnCancel,
						 this.btnOk,
						 this.btnApply,
						 this.tabPages});
			MaximizeBox = false;
			ShowInTaskbar = false;
			ResumeLayout(false);
		}

		/// <summary>
		/// Does nothing for a negative page index or for a provider that is not an IItemProvider.
		/// ShowDialog blocks until the dialog closes, and the form is disposed right after.
		/// </summary>
		internal static void Show(object provider, object obj, SysaVo.ChartFX.Base.IUIObject objHit, ResourceSet resSet, int currentPage) {
			if (currentPage < 0) {
				return;
			}
			IItemProvider itemProvider = provider as IItemProvider;
			if (itemProvider == null) {
				return;
			}
			PropertyPagesDialog dialog = new PropertyPagesDialog(obj, objHit, itemProvider, resSet, currentPage);
			dialog.ShowDialog();
			dialog.Dispose();
		}

		protected override void OnLoad(EventArgs e) {
			base.OnLoad(e);
			// Runs the page-change handler once at load so the tab selected at that moment is set
			// up and flagged, whether or not a change event fired for it.
			OnSelectedPageChanged(null, null);
		}

		/// <summary>
		/// The first time a tab becomes selected, its flag is set and SetTarget is called on it.
		/// Later selections of the same tab do nothing. The sender and arguments are ignored, which
		/// lets OnLoad call it with nulls.
		/// </summary>
		private void OnSelectedPageChanged(object sender, EventArgs e) {
			int index = tabPages.SelectedIndex;
			if (!pageInitialized[index]) {
				pageInitialized[index] = true;
				((PropertyTabPage) pages[index]).SetTarget(target, hitObject, this);
			}
		}

		#region Control Creation Routines
		/// <summary>
		/// Sets the prefix to "$this", so form keys read as "$this.ClientSize" and so on. It then
		/// applies the common control keys, followed by the form-only ones. Because ResourceBinder
		/// is a struct, the prefix lives on this method's copy, which is passed by value to
		/// ApplyControlProperties.
		/// </summary>
		internal static void ApplyFormProperties(ResourceBinder binder, System.Windows.Forms.Form form) {
			object value;
			binder.ComponentPrefix = "$this";
			ApplyControlProperties(binder, form);
			value = binder.GetObjectValue("AutoScaleBaseSize");
			if (value != null) {
				form.AutoScaleBaseSize = (Size) value;
			}
			value = binder.GetObjectValue("AutoScroll");
			if (value != null) {
				form.AutoScroll = (Boolean) value;
			}
			value = binder.GetObjectValue("AutoScrollMargin");
			if (value != null) {
				form.AutoScrollMargin = (Size) value;
			}
			value = binder.GetObjectValue("AutoScrollMinSize");
			if (value != null) {
				form.AutoScrollMinSize = (Size) value;
			}
			value = binder.GetObjectValue("BackgroundImage");
			if (value != null) {
				form.BackgroundImage = (Image) value;
			}
			value = binder.GetObjectValue("ClientSize");
			if (value != null) {
				form.ClientSize = (Size) value;
			}
			value = binder.GetObjectValue("Icon");
			if (value != null) {
				form.Icon = (Icon) value;
			}
			value = binder.GetObjectValue("MaximumSize");
			if (value != null) {
				form.MaximumSize = (Size) value;
			}
			value = binder.GetObjectValue("MinimumSize");
			if (value != null) {
				form.MinimumSize = (Size) value;
			}
			value = binder.GetObjectValue("StartPosition");
			if (value != null) {
				form.StartPosition = (FormStartPosition) value;
			}
		}

		/// <summary>
		/// Expects the caller to have set ComponentPrefix on the binder copy it passes. Each object
		/// value is cast straight to the property's type, so a resource of another type throws
		/// InvalidCastException. At the end the control's Name becomes the prefix itself, such as
		/// "btnOk".
		/// </summary>
		internal static void ApplyControlProperties(ResourceBinder binder, System.Windows.Forms.Control control) {
			object value;
			value = binder.GetObjectValue("Location");
			if (value != null) {
				control.Location = (Point) value;
			}
			value = binder.GetObjectValue("Size");
			if (value != null) {
				control.Size = (Size) value;
			}
			value = binder.GetObjectValue("TabIndex");
			if (value != null) {
				control.TabIndex = (int) value;
			}
			// Unlike the other keys, the two accessible strings are assigned even when their keys
			// are missing, so they end up null instead of keeping their previous values.
			control.AccessibleDescription = binder.GetStringValue("AccessibleDescription");
			control.AccessibleName = binder.GetStringValue("AccessibleName");
			value = binder.GetStringValue("Text");
			if (value != null) {
				control.Text = (string) value;
			}
			value = binder.GetObjectValue("Anchor");
			if (value != null) {
				control.Anchor = (AnchorStyles) value;
			}
			value = binder.GetObjectValue("Cursor");
			if (value != null) {
				control.Cursor = (Cursor) value;
			}
			value = binder.GetObjectValue("Dock");
			if (value != null) {
				control.Dock = (DockStyle) value;
			}
			value = binder.GetObjectValue("Enabled");
			if (value != null) {
				control.Enabled = (bool) value;
			}
			value = binder.GetObjectValue("Font");
			if (value != null) {
				control.Font = (Font) value;
			}
			value = binder.GetObjectValue("ImeMode");
			if (value != null) {
				control.ImeMode = (ImeMode) value;
			}
			value = binder.GetObjectValue("RightToLeft");
			if (value != null) {
				control.RightToLeft = (RightToLeft) value;
			}
			value = binder.GetObjectValue("Visible");
			if (value != null) {
				control.Visible = (bool) value;
			}
			control.Name = binder.componentName;
		}

		/// <summary>
		/// The given controls are added inside a Suspend/ResumeLayout pair, so layout runs once
		/// after all of them are added. FlatStyle and TabStop are fixed here and not read from
		/// resources.
		/// </summary>
		internal static GroupBox CreateGroupBox(ResourceBinder binder, string name, System.Windows.Forms.Control[] controls) {
			GroupBox groupBox = new GroupBox();
			object value;
			binder.ComponentPrefix = name;
			PropertyPagesDialog.ApplyControlProperties(binder, groupBox);
			value = binder.GetObjectValue("BackgroundImage");
			if (value != null) {
				groupBox.BackgroundImage = (Image) value;
			}
			groupBox.FlatStyle = FlatStyle.System;
			groupBox.TabStop = false;
			groupBox.SuspendLayout();
			groupBox.Controls.AddRange(controls);
			groupBox.ResumeLayout();
			return groupBox;
		}

		internal static Label CreateLabel(ResourceBinder binder, string name) {
			object value;
			Label label = new Label();
			binder.ComponentPrefix = name;
			// AutoSize is applied before the common keys, so any stored Size is set after AutoSize
			// is already in effect.
			value = binder.GetObjectValue("AutoSize");
			if (value != null) {
				label.AutoSize = (System.Boolean) value;
			}
			PropertyPagesDialog.ApplyControlProperties(binder, label);
			value = binder.GetObjectValue("Image");
			if (value != null) {
				label.Image = (Image) value;
			}
			value = binder.GetObjectValue("ImageAlign");
			if (value != null) {
				label.ImageAlign = (ContentAlignment) value;
			}
			value = binder.GetObjectValue("ImageIndex");
			if (value != null) {
				label.ImageIndex = (int) value;
			}
			value = binder.GetObjectValue("TextAlign");
			if (value != null) {
				label.TextAlign = (ContentAlignment) value;
			}
			return label;
		}

		internal static Button CreateButton(ResourceBinder binder, string name) {
			object value;
			Button button = new Button();
			binder.ComponentPrefix = name;
			PropertyPagesDialog.ApplyControlProperties(binder, button);
			value = binder.GetObjectValue("BackgroundImage");
			if (value != null) {
				button.BackgroundImage = (Image) value;
			}
			value = binder.GetObjectValue("FlatStyle");
			if (value != null) {
				button.FlatStyle = (FlatStyle) value;
			}
			value = binder.GetObjectValue("Image");
			if (value != null) {
				button.Image = (Image) value;
			}
			value = binder.GetObjectValue("ImageAlign");
			if (value != null) {
				button.ImageAlign = (ContentAlignment) value;
			}
			value = binder.GetObjectValue("ImageIndex");
			if (value != null) {
				button.ImageIndex = (int) value;
			}
			value = binder.GetObjectValue("TextAlign");
			if (value != null) {
				button.TextAlign = (ContentAlignment) value;
			}
			return button;
		}

		/// <summary>
		/// Any SelectedIndex found in the resources is applied here. InitializeComponent then sets
		/// SelectedIndex to the starting page after this returns, so that later value is the one
		/// kept.
		/// </summary>
		private static TabControl CreateTabControl(ResourceBinder binder, string name) {
			object value;
			TabControl tabControl = new TabControl();
			binder.ComponentPrefix = name;
			PropertyPagesDialog.ApplyControlProperties(binder, tabControl);
			value = binder.GetObjectValue("Alignment");
			if (value != null) {
				tabControl.Alignment = (TabAlignment) value;
			}
			value = binder.GetObjectValue("Appearance");
			if (value != null) {
				tabControl.Appearance = (TabAppearance) value;
			}
			value = binder.GetObjectValue("BackgroundImage");
			if (value != null) {
				tabControl.BackgroundImage = (Image) value;
			}
			value = binder.GetObjectValue("ItemSize");
			if (value != null) {
				tabControl.ItemSize = (Size) value;
			}
			value = binder.GetObjectValue("Padding");
			if (value != null) {
				tabControl.Padding = (Point) value;
			}
			value = binder.GetObjectValue("SelectedIndex");
			if (value != null) {
				tabControl.SelectedIndex = (int) value;
			}
			value = binder.GetObjectValue("ShowToolTips");
			if (value != null) {
				tabControl.ShowToolTips = (bool) value;
			}
			return tabControl;
		}

		/// <summary>
		/// Shared by both combo box factories. DropDownStyle is forced to DropDownList last, so the
		/// user can only pick listed items and no resource can change that.
		/// </summary>
		private static void ApplyComboBoxProperties(System.Windows.Forms.ComboBox comboBox, ResourceBinder binder, string name) {
			object value;
			binder.ComponentPrefix = name;
			PropertyPagesDialog.ApplyControlProperties(binder, comboBox);
			value = binder.GetObjectValue("BackgroundImage");
			if (value != null) {
				comboBox.BackgroundImage = (Image) value;
			}
			value = binder.GetObjectValue("IntegralHeight");
			if (value != null) {
				comboBox.IntegralHeight = (System.Boolean) value;
			}
			value = binder.GetObjectValue("MaxLength");
			if (value != null) {
				comboBox.MaxLength = (int) value;
			}
			value = binder.GetObjectValue("ItemHeight");
			if (value != null) {
				comboBox.ItemHeight = (int) value;
			}
			value = binder.GetObjectValue("MaxDropDownItems");
			if (value != null) {
				comboBox.MaxDropDownItems = (int) value;
			}
			comboBox.DropDownStyle = ComboBoxStyle.DropDownList;
		}

		internal static System.Windows.Forms.ComboBox CreateComboBox(ResourceBinder binder, string name) {
			System.Windows.Forms.ComboBox comboBox = new System.Windows.Forms.ComboBox();
			PropertyPagesDialog.ApplyComboBoxProperties(comboBox, binder, name);
			return comboBox;
		}

		/// <summary>
		/// Resource properties are applied before FillItems adds the items. The three integers are
		/// passed to FillItems unchanged.
		/// </summary>
		internal static CommandComboBox CreateCommandComboBox(ResourceBinder binder, string name, CommandBar commandBar, int first, int second, int third) {
			CommandComboBox comboBox = new CommandComboBox(commandBar);
			PropertyPagesDialog.ApplyComboBoxProperties(comboBox, binder, name);
			comboBox.FillItems(first, second, third);
			return comboBox;
		}

		/// <summary>
		/// The command bar and the two integers go to the CommandDropDown constructor. Only the
		/// common control keys are applied.
		/// </summary>
		internal static CommandDropDown CreateCommandButton(ResourceBinder binder, string name, CommandBar commandBar, int first, int second) {
			CommandDropDown button = new CommandDropDown(commandBar, first, second);
			binder.ComponentPrefix = name;
			PropertyPagesDialog.ApplyControlProperties(binder, button);
			return button;
		}

		/// <summary>
		/// Items are read from resSet directly, not through the binder. Keys are keyPrefix followed
		/// by 0, 1, 2 and so on, and the loop stops at the first missing key. With keyPrefix "Mode"
		/// and keys "Mode0" and "Mode1" present, two items are added and the lookup of "Mode2" ends
		/// the loop. If "Mode1" were missing, every entry after it would be skipped.
		/// </summary>
		internal static System.Windows.Forms.ComboBox CreateComboBoxFromResources(ResourceBinder binder, string name, System.Resources.ResourceSet resSet, string keyPrefix) {
			System.Windows.Forms.ComboBox comboBox = PropertyPagesDialog.CreateComboBox(binder, name);
			System.Windows.Forms.ComboBox.ObjectCollection items = comboBox.Items;
			System.Text.StringBuilder key = new System.Text.StringBuilder(keyPrefix);
			string text;
			int prefixLength = keyPrefix.Length;
			for (int index = 0; ; index++) {
				// Cuts the builder back to the bare prefix before appending the next number.
				// Without this, the numbers would pile up, as in "Mode01".
				key.Length = prefixLength;
				key.Append(index);
				if ((text = resSet.GetString(key.ToString())) == null) {
					break;
				}
				items.Add(text);
			}
			return comboBox;
		}

		internal static CheckBox CreateCheckBox(ResourceBinder binder, string name) {
			CheckBox checkBox = new CheckBox();
			object value;
			binder.ComponentPrefix = name;
			PropertyPagesDialog.ApplyControlProperties(binder, checkBox);
			value = binder.GetObjectValue("Appearance");
			if (value != null) {
				checkBox.Appearance = (Appearance) value;
			}
			value = binder.GetObjectValue("BackgroundImage");
			if (value != null) {
				checkBox.BackgroundImage = (Image) value;
			}
			value = binder.GetObjectValue("CheckAlign");
			if (value != null) {
				checkBox.CheckAlign = (ContentAlignment) value;
			}
			value = binder.GetObjectValue("FlatStyle");
			if (value != null) {
				checkBox.FlatStyle = (FlatStyle) value;
			}
			value = binder.GetObjectValue("Image");
			if (value != null) {
				checkBox.Image = (Image) value;
			}
			value = binder.GetObjectValue("ImageAlign");
			if (value != null) {
				checkBox.ImageAlign = (ContentAlignment) value;
			}
			value = binder.GetObjectValue("ImageIndex");
			if (value != null) {
				checkBox.ImageIndex = (int) value;
			}
			value = binder.GetObjectValue("TextAlign");
			if (value != null) {
				checkBox.TextAlign = (ContentAlignment) value;
			}
			return checkBox;
		}

		internal static RadioButton CreateRadioButton(ResourceBinder binder, string name) {
			RadioButton radioButton = new RadioButton();
			object value;
			binder.ComponentPrefix = name;
			PropertyPagesDialog.ApplyControlProperties(binder, radioButton);
			value = binder.GetObjectValue("Appearance");
			if (value != null) {
				radioButton.Appearance = (Appearance) value;
			}
			value = binder.GetObjectValue("BackgroundImage");
			if (value != null) {
				radioButton.BackgroundImage = (Image) value;
			}
			value = binder.GetObjectValue("CheckAlign");
			if (value != null) {
				radioButton.CheckAlign = (ContentAlignment) value;
			}
			value = binder.GetObjectValue("FlatStyle");
			if (value != null) {
				radioButton.FlatStyle = (FlatStyle) value;
			}
			value = binder.GetObjectValue("Image");
			if (value != null) {
				radioButton.Image = (Image) value;
			}
			value = binder.GetObjectValue("ImageAlign");
			if (value != null) {
				radioButton.ImageAlign = (ContentAlignment) value;
			}
			value = binder.GetObjectValue("ImageIndex");
			if (value != null) {
				radioButton.ImageIndex = (int) value;
			}
			value = binder.GetObjectValue("TextAlign");
			if (value != null) {
				radioButton.TextAlign = (ContentAlignment) value;
			}
			return radioButton;
		}

		internal static TextBox CreateTextBox(ResourceBinder binder, string name) {
			TextBox textBox = new TextBox();
			object value;
			binder.ComponentPrefix = name;
			// As in CreateLabel, AutoSize is set before the common keys apply Size.
			value = binder.GetObjectValue("AutoSize");
			if (value != null) {
				textBox.AutoSize = (bool) value;
			}
			PropertyPagesDialog.ApplyControlProperties(binder, textBox);
			value = binder.GetObjectValue("BackgroundImage");
			if (value != null) {
				textBox.BackgroundImage = (Image) value;
			}
			value = binder.GetObjectValue("TextAlign");
			if (value != null) {
				textBox.TextAlign = (HorizontalAlignment) value;
			}
			value = binder.GetObjectValue("MaxLength");
			if (value != null) {
				textBox.MaxLength = (int) value;
			}
			value = binder.GetObjectValue("Multiline");
			if (value != null) {
				textBox.Multiline = (bool) value;
			}
			value = binder.GetObjectValue("PasswordChar");
			if (value != null) {
				textBox.PasswordChar = (char) value;
			}
			value = binder.GetObjectValue("ScrollBars");
			if (value != null) {
				textBox.ScrollBars = (ScrollBars) value;
			}
			value = binder.GetObjectValue("WordWrap");
			if (value != null) {
				textBox.WordWrap = (bool) value;
			}
			return textBox;
		}

		internal static Panel CreatePanel(ResourceBinder binder, string name) {
			Panel panel = new Panel();
			object value;
			binder.ComponentPrefix = name;
			PropertyPagesDialog.ApplyControlProperties(binder, panel);
			value = binder.GetObjectValue("AutoScroll");
			if (value != null) {
				panel.AutoScroll = (bool) value;
			}
			value = binder.GetObjectValue("AutoScrollMargin");
			if (value != null) {
				panel.AutoScrollMargin = (Size) value;
			}
			value = binder.GetObjectValue("AutoScrollMinSize");
			if (value != null) {
				panel.AutoScrollMinSize = (Size) value;
			}
			value = binder.GetObjectValue("BackgroundImage");
			if (value != null) {
				panel.BackgroundImage = (Image) value;
			}
			return panel;
		}

		internal static NumericUpDown CreateNumericUpDown(ResourceBinder binder, string name) {
			NumericUpDown upDown = new NumericUpDown();
			object value;
			binder.ComponentPrefix = name;
			PropertyPagesDialog.ApplyControlProperties(binder, upDown);
			value = binder.GetObjectValue("TextAlign");
			if (value != null) {
				upDown.TextAlign = (HorizontalAlignment) value;
			}
			value = binder.GetObjectValue("ThousandsSeparator");
			if (value != null) {
				upDown.ThousandsSeparator = (bool) value;
			}
			value = binder.GetObjectValue("UpDownAlign");
			if (value != null) {
				upDown.UpDownAlign = (LeftRightAlignment) value;
			}
			return upDown;
		}

		internal static PictureBox CreatePictureBox(ResourceBinder binder, string name) {
			PictureBox pictureBox = new PictureBox();
			object value;
			binder.ComponentPrefix = name;
			PropertyPagesDialog.ApplyControlProperties(binder, pictureBox);
			value = binder.GetObjectValue("BackgroundImage");
			if (value != null) {
				pictureBox.BackgroundImage = (Image) value;
			}
			value = binder.GetObjectValue("Image");
			if (value != null) {
				pictureBox.Image = (Image) value;
			}
			value = binder.GetObjectValue("SizeMode");
			if (value != null) {
				pictureBox.SizeMode = (PictureBoxSizeMode) value;
			}
			// TabStop is forced off, so the picture never takes keyboard focus through tabbing.
			pictureBox.TabStop = false;
			return pictureBox;
		}
		#endregion

		/// <summary>
		/// Makes two passes over the visited pages. First every page must report IsValid, and the
		/// first invalid page ends the method with nothing applied. Only then does each page apply
		/// its changes. Pages never selected are skipped in both passes.
		/// </summary>
		private bool ApplyAllPages() {
			int index, count;
			ChartWinForms chart = this.target as ChartWinForms;
			chart.ael.mn();
			count = this.pages.Length;
			for (index = 0; index < count; index++) {
				if (!(this.pageInitialized[index])) {
					continue;
				}
				if (!(((PropertyTabPage) this.pages[index]).IsValid())) {
					return false;
				}
			}
			for (index = 0; index < count; index++) {
				if (this.pageInitialized[index]) {
					((PropertyTabPage) this.pages[index]).ApplyChanges();
				}
			}
			if (chart != null) {
				// After applying, a command with a fixed id is sent to the chart. It carries the
				// hit object's HitType, or HitType.None when there is no hit object. If a handler
				// sets HandledFlag the method returns false, which keeps the dialog open on OK.
				CommandUIEventArgs args = new CommandUIEventArgs(29696, this.hitObject == null ? HitType.None : this.hitObject.HitType, this.hitObject);
				chart.OnInternalCommand(args);
				if (args.HandledFlag) {
					return false;
				}
			}
			return true;
		}

		/// <summary>
		/// Closes only when every visited page passed validation and the command was not marked
		/// handled. Otherwise the dialog stays open.
		/// </summary>
		private void OnOkClick(object sender, EventArgs e) {
			// OK event handler
			if (ApplyAllPages()) {
				Close();
			}
		}

		/// <summary>
		/// Applies the changes and leaves the dialog open. The result is ignored, so an invalid
		/// page just leaves everything unapplied.
		/// </summary>
		private void OnApplyClick(object sender, EventArgs e) {
			// Apply event handler
			ApplyAllPages();
		}

		/// <summary>
		/// Closes without applying anything. Changes already applied through Apply are not reverted
		/// here.
		/// </summary>
		private void OnCancelClick(object sender, EventArgs e) {
			// Cancel event handler
			Close();
		}
	}

	internal class DialogState {
		// Instance Properties and Variables
		private int currentPage;

		public int CurrentPage {
			get { return currentPage; }
			set { currentPage = value; }
		}
		// Instance Constructors
		public DialogState() {
		}
	}

	/// <summary>
	/// A private helper structure used for loading resources at runtime.
	/// </summary>
	internal struct ResourceBinder {
		/// <summary>
		/// Holds "prefix." followed by the last property name looked up. The builder is a reference
		/// shared by every copy of this struct, while prefixLength and componentName belong to each
		/// copy. So each copy must set its own prefix before doing lookups.
		/// </summary>
		private System.Text.StringBuilder keyBuilder;
		/// <summary>
		/// Length of the prefix including the dot. It is 0 until ComponentPrefix is set, and until
		/// then lookups use the bare property name.
		/// </summary>
		private int prefixLength;
		private System.Resources.ResourceSet resources;
		internal string componentName;

		// Instance Constructors
		internal ResourceBinder(System.Resources.ResourceSet resSet, System.Type type) {
			keyBuilder = new System.Text.StringBuilder(20);
			// When no resource set is given, one is loaded for the type through ResourceManager
			// for the current UI culture, creating it if needed and falling back to parent
			// cultures.
			if(resSet == null) {
                ResourceManager resMgr = new ResourceManager(type);
				resources = resMgr.GetResourceSet(System.Threading.Thread.CurrentThread.CurrentUICulture, true, true);
			}
			else {
				resources = resSet;
			}
			prefixLength = 0;
			componentName = null;
		}

		internal string ComponentPrefix {
			get { return componentName; }
			// Setting "btnOk" stores the name, sets prefixLength to 6 and leaves "btnOk." in the
			// builder. A null value throws NullReferenceException at componentName.Length.
			set {
				componentName = value;
				prefixLength = componentName.Length + 1;
				keyBuilder.Length = 0;
				keyBuilder.Append(componentName);
				keyBuilder.Append('.');
			}
		}


		/// <summary>
		/// Truncates the builder back to the prefix and appends the name, so "btnOk." plus "Size"
		/// looks up "btnOk.Size". A missing key returns null, which every caller takes to mean that
		/// the property is left alone.
		/// </summary>
		internal object GetObjectValue(string propertyName) {
			keyBuilder.Length = prefixLength;
			keyBuilder.Append(propertyName);
			return resources.GetObject(keyBuilder.ToString());
		}


		/// <summary>
		/// Builds the key the same way but reads it through GetString, which throws
		/// InvalidOperationException when the stored value is not a string.
		/// </summary>
		internal string GetStringValue(string propertyName) {
			keyBuilder.Length = prefixLength;
			keyBuilder.Append(propertyName);
			return resources.GetString(keyBuilder.ToString());
		}
	}

	/// <summary>
	/// Reads resources from a binary stream into the base class's Table, under "control.Property"
	/// keys that ResourceBinder can look up.
	/// </summary>
	internal class BinaryResourceSet : ResourceSet {
			/// <summary>
			/// Bits of the per-control flags word. For each of Location, Size, TabIndex, Text and
			/// Properties whose bit is set, its data follows in that order. No data is read for the
			/// two reserved bits.
			/// </summary>
			private enum PropertyFlags {
			Location = 1,
			Size = 2,
			TabIndex = 4,
			Text = 8,
			Reserved1 = 16,
			Reserved2 = 32,
			Properties = 64
		}
		public BinaryResourceSet():base() {}
		public BinaryResourceSet(Stream stream):base() {
			this.Read(stream);
		}
		public BinaryResourceSet(IResourceReader reader):base(reader) {}

		/// <summary>
		/// Sections follow in this order, each starting with an Int16 count: assembly names, then
		/// types as an assembly index plus a type name, then a names table, then controls. Later
		/// sections refer to earlier ones by index, so the order is required.
		/// </summary>
		private void Read(Stream stream) {
			BinaryReader binaryReader = new BinaryReader(stream);
			Hashtable loadedObjects = Table;
			System.Globalization.CultureInfo invariantCulture = System.Globalization.CultureInfo.InvariantCulture;
			String name;
			short i, j, objectCount;
			short typeIndex;

			// Load assemblies
			objectCount = binaryReader.ReadInt16();
			Assembly[] asms = new Assembly[objectCount];
			for (i = 0; i < objectCount; i++) {
				name = binaryReader.ReadString();
				// Names starting with "System," map to the assembly that defines Boolean. All
				// other names are resolved through ReflectionHelper.
				if (name.StartsWith("System,")) {
					asms[i] = typeof(Boolean).Assembly;
				}
				else {
					asms[i] = ReflectionHelper.ResolveAssemblyName(name, true, false, null);
				}
			}
			// Load types
			objectCount = binaryReader.ReadInt16();
			Type[] types = new Type[objectCount];
			System.ComponentModel.TypeConverter[] typeConverters =
				new System.ComponentModel.TypeConverter[objectCount];
			for (i = 0; i < objectCount; i++) {
				typeIndex = binaryReader.ReadInt16();
				name = binaryReader.ReadString();
				// Assembly.GetType returns null for a name it cannot find, and GetConverter then
				// throws ArgumentNullException.
				types[i] = asms[typeIndex].GetType(name);
				// A converter is kept for each type so that property strings in the control
				// section can be parsed with the matching converter.
				typeConverters[i] = TypeDescriptor.GetConverter(types[i]);
			}
			// Load names
			objectCount = binaryReader.ReadInt16();
			string[] namesTable = new string[objectCount];
			for (i = 0; i < objectCount; i++) {
				namesTable[i] = binaryReader.ReadString();
			}

			// Load controls
			objectCount = binaryReader.ReadInt16();
			for (i = 0; i < objectCount; i++) {
				String control = binaryReader.ReadString();
				// For example, flags 5 sets Location and TabIndex. The code reads x and y, then
				// one Int16, and adds "name.Location" and "name.TabIndex".
				PropertyFlags flags = (PropertyFlags) binaryReader.ReadInt16();
				if ((flags & PropertyFlags.Location) != 0) {
					Int16 x = binaryReader.ReadInt16();
					Int16 y = binaryReader.ReadInt16();
					// Hashtable.Add throws ArgumentException if the same control and property
					// appear twice.
					loadedObjects.Add(control + ".Location", new Point(x,y));
				}
				if ((flags & PropertyFlags.Size) != 0) {
					Int16 cx = binaryReader.ReadInt16();
					Int16 cy = binaryReader.ReadInt16();
					loadedObjects.Add(control + ".Size", new Size(cx,cy));
				}
				if ((flags & PropertyFlags.TabIndex) != 0) {
					Int16 tabIndex = binaryReader.ReadInt16();
					// Widened to int because ApplyControlProperties unboxes TabIndex as int, and
					// unboxing a boxed Int16 as int would throw.
					loadedObjects.Add(control + ".TabIndex", (int) tabIndex);
				}
				if ((flags & PropertyFlags.Text) != 0) {
					String value = binaryReader.ReadString();
					loadedObjects.Add(control + ".Text", value);
				}
				if ((flags & PropertyFlags.Properties) != 0) {
					Int16 propertyCount = binaryReader.ReadInt16();
					for (j = 0; j < propertyCount; j++) {
						Int16 typeIndex2 = binaryReader.ReadInt16();
						Int16 namesIndex = binaryReader.ReadInt16();
						String value = binaryReader.ReadString();

						// Each value is converted with the converter of its listed type under the
						// invariant culture, so the stream text is read the same way whatever the
						// UI culture is.
						loadedObjects.Add(control + "." + namesTable[namesIndex],
							typeConverters[typeIndex2].ConvertFromString(null, invariantCulture, value));
					}
				}
			}

			// The stream is closed only after the last control has been read.
			stream.Close();
		}
	}
}
