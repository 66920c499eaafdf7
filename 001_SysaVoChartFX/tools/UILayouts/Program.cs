/*
 * Builds the property dialog layouts in memory through chained calls and writes each to its own
 * resources file under the directory given as the first argument. C appends a positioned control
 * and gives it the next tab index, P attaches a property to whichever control was appended last,
 * and Form appends a "$this" entry with size and start-position properties but no location, size
 * or tab index. Write has to come last in each chain: it first collects distinct assemblies, types
 * and property names into tables in first-seen order, then writes those tables and the controls,
 * with each property stored as indices into them.
 */
using System;
using System.Collections.Generic;
using System.IO;

// Writes the property dialog's layouts (src/UI/*.resources) in the compact binary form that
// SysaVo.ChartFX.UI.BinaryResourceSet reads: assemblies, types, property names, then the controls
// with Location, Size, TabIndex, Text and typed properties (strings read through the type's
// converter with the invariant culture). Run: mono UILayouts.exe <dir of src/UI>
class Layout
{
	/// <summary>
	/// Full assembly names written into the assembly table; each distinct string becomes one table
	/// entry.
	/// </summary>
	const string Drawing = "System.Drawing, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a";
	const string Forms = "System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089";

	class Prop { public string Asm, Type, Name, Value; }
	/// <summary>
	/// A null Loc, Size or Text, or a Tab of -1, means the field is left out of the file and its
	/// flag bit is not set.
	/// </summary>
	class Ctl { public string Name, Text; public int[] Loc, Size; public int Tab = -1; public List<Prop> Props = new List<Prop>(); }

	List<Ctl> controls = new List<Ctl>();
	/// <summary>
	/// Tab counter per Layout, so tab order equals the order of C calls starting at 0; Form does
	/// not use one (in the main dialog tabPages gets 0 and btnApply 3).
	/// </summary>
	int tab;

	// A control of the page; a null text leaves the control's own text (the page sets it).
	Layout C(string name, int x, int y, int w, int h, string text)
	{
		controls.Add(new Ctl { Name = name, Loc = new[] { x, y }, Size = new[] { w, h }, Tab = tab++, Text = text });
		return this;
	}

	// A typed property of the last control, read through the type's converter.
	Layout P(string asm, string type, string name, string value)
	{
		// Must follow a C or Form call: with no control yet the index is -1 and the list indexer
		// throws ArgumentOutOfRangeException.
		controls[controls.Count - 1].Props.Add(new Prop { Asm = asm, Type = type, Name = name, Value = value });
		return this;
	}

	Layout Form(string text, int w, int h)
	{
		Ctl c = new Ctl { Name = "$this", Text = text };
		// The size goes in as text such as "544, 408", to be parsed by the Size converter when
		// read.
		c.Props.Add(new Prop { Asm = Drawing, Type = "System.Drawing.Size", Name = "ClientSize", Value = w + ", " + h });
		c.Props.Add(new Prop { Asm = Forms, Type = "System.Windows.Forms.FormStartPosition", Name = "StartPosition", Value = "CenterParent" });
		controls.Add(c);
		return this;
	}

	void Write(string path)
	{
		// First pass: each distinct assembly, type and property name is stored once; a type is
		// keyed by its assembly's index and its name, and KeyValuePair compares both fields by
		// value.
		List<string> asms = new List<string>(), names = new List<string>();
		List<KeyValuePair<int, string>> types = new List<KeyValuePair<int, string>>();
		foreach (Ctl c in controls)
			foreach (Prop p in c.Props) {
				if (!asms.Contains(p.Asm)) asms.Add(p.Asm);
				KeyValuePair<int, string> t = new KeyValuePair<int, string>(asms.IndexOf(p.Asm), p.Type);
				if (!types.Contains(t)) types.Add(t);
				if (!names.Contains(p.Name)) names.Add(p.Name);
			}
		// File.Create overwrites an existing file; BinaryWriter writes each string length-prefixed
		// as UTF-8.
		using (BinaryWriter w = new BinaryWriter(File.Create(path))) {
			// Counts and indices are written as 16-bit values, so they read back correctly only up
			// to 32767.
			w.Write((short) asms.Count);
			foreach (string a in asms) w.Write(a);
			w.Write((short) types.Count);
			foreach (KeyValuePair<int, string> t in types) { w.Write((short) t.Key); w.Write(t.Value); }
			w.Write((short) names.Count);
			foreach (string n in names) w.Write(n);
			w.Write((short) controls.Count);
			foreach (Ctl c in controls) {
				// Bits: 1 Location, 2 Size, 4 TabIndex, 8 Text, 64 properties; 16 and 32 are never
				// set here. A C control with text gives 15, one with null text 7, pictureRotate
				// with its property 71, and a Form entry 72.
				short flags = (short) ((c.Loc != null ? 1 : 0) | (c.Size != null ? 2 : 0) | (c.Tab >= 0 ? 4 : 0) | (c.Text != null ? 8 : 0) | (c.Props.Count != 0 ? 64 : 0));
				w.Write(c.Name);
				w.Write(flags);
				// Fields follow in flag-bit order, the order in which a reader has to consume
				// them.
				if (c.Loc != null) { w.Write((short) c.Loc[0]); w.Write((short) c.Loc[1]); }
				if (c.Size != null) { w.Write((short) c.Size[0]); w.Write((short) c.Size[1]); }
				if (c.Tab >= 0) w.Write((short) c.Tab);
				if (c.Text != null) w.Write(c.Text);
				if (c.Props.Count != 0) {
					w.Write((short) c.Props.Count);
					foreach (Prop p in c.Props) {
						// The first pass already added every property's type and name, so these
						// lookups find their entries instead of returning -1.
						w.Write((short) types.IndexOf(new KeyValuePair<int, string>(asms.IndexOf(p.Asm), p.Type)));
						w.Write((short) names.IndexOf(p.Name));
						w.Write(p.Value);
					}
				}
			}
		}
	}

	/// <summary>
	/// Writes five files; each new Layout restarts its tab counter and tables, so indices are local
	/// to one file.
	/// </summary>
	static void Main(string[] args)
	{
		// Without an argument the files go to the current directory.
		string dir = args.Length > 0 ? args[0] : ".";

		// The dialog: tab control over OK, Cancel, Apply.
		new Layout().Form("Properties", 544, 408)
			.C("tabPages", 8, 8, 528, 360, null)
			.C("btnOk", 299, 376, 75, 24, "OK")
			.C("btnCancel", 380, 376, 75, 24, "Cancel")
			.C("btnApply", 461, 376, 75, 24, "Apply")
			.Write(Path.Combine(dir, "PropertyFrame.resources"));

		// General page; lbGrid/cbGrid are made but not placed on the page.
		new Layout()
			.C("groupColors", 8, 8, 248, 112, "Colors")
			.C("lbBackColor", 8, 22, 84, 20, "Background:")
			.C("cbBackColor", 96, 20, 140, 24, null)
			.C("lbInsideColor", 8, 52, 84, 20, "Plot area:")
			.C("cbInsideColor", 96, 50, 140, 24, null)
			.C("lbPalette", 8, 82, 84, 20, "Palette:")
			.C("cbPalette", 96, 80, 140, 21, null)
			.C("groupEffects", 8, 128, 248, 112, "Effects")
			.C("lbAxes", 8, 22, 84, 20, "Axes:")
			.C("cbAxes", 96, 20, 140, 21, null)
			.C("lbStacked", 8, 52, 84, 20, "Stacked:")
			.C("cbStacked", 96, 50, 140, 21, null)
			.C("checkSmooth", 8, 80, 232, 22, "Smooth lines")
			.C("group3D", 264, 8, 248, 296, "3D")
			.C("check3D", 8, 20, 232, 22, "3D")
			.C("checkRotated", 8, 46, 232, 22, "Rotated view")
			.C("checkCluster", 8, 72, 232, 22, "Cluster")
			.C("lbXAngle", 8, 104, 84, 20, "X angle:")
			.C("udXAngle", 96, 102, 64, 20, null)
			.C("lbYAngle", 8, 132, 84, 20, "Y angle:")
			.C("udYAngle", 96, 130, 64, 20, null)
			.C("pictureRotate", 60, 160, 128, 128, null)
			.P(Forms, "System.Windows.Forms.PictureBoxSizeMode", "SizeMode", "CenterImage")
			.Write(Path.Combine(dir, "GeneralPage.resources"));

		// Series page; lbSeries gets the series' name from the page.
		new Layout()
			.C("lbSeries", 8, 10, 240, 20, null)
			.C("lbGallery", 264, 10, 84, 20, "Gallery:")
			.C("cbGallery", 360, 8, 152, 21, null)
			.C("groupFill", 8, 36, 248, 140, "Fill")
			.C("lbFillColor", 8, 22, 84, 20, "Color:")
			.C("cbFillColor", 96, 20, 140, 24, null)
			.C("lbScheme", 8, 52, 84, 20, "Scheme:")
			.C("cbScheme", 96, 50, 140, 21, null)
			.C("lbPattern", 8, 80, 84, 20, "Pattern:")
			.C("cbPattern", 96, 78, 140, 21, null)
			.C("lbAlternateColor", 8, 108, 84, 20, "Alt. color:")
			.C("cbAlternateColor", 96, 106, 140, 24, null)
			.C("groupMarker", 8, 184, 248, 104, "Marker")
			.C("lbMarkerShape", 8, 22, 84, 20, "Shape:")
			.C("cbMarkerShape", 96, 20, 140, 21, null)
			.C("lbMarkerSize", 8, 50, 84, 20, "Size:")
			.C("udMarkerSize", 96, 48, 64, 20, null)
			.C("checkColorLine", 8, 76, 232, 22, "Line")
			.C("checkPointLabels", 8, 296, 232, 22, "Show point labels")
			.C("groupBorder", 264, 36, 248, 164, "Border")
			.C("checkBorder", 8, 18, 232, 22, "Border")
			.C("lbBorderColor", 8, 46, 84, 20, "Color:")
			.C("cbBorderColor", 96, 44, 140, 24, null)
			.C("lbBorderStyle", 8, 76, 84, 20, "Style:")
			.C("cbBorderStyle", 96, 74, 140, 21, null)
			.C("lbBorderWeight", 8, 104, 84, 20, "Weight:")
			.C("cbBorderWeight", 96, 102, 140, 21, null)
			.C("lbBorderEffect", 8, 132, 84, 20, "Effect:")
			.C("cbBorderEffect", 96, 130, 140, 21, null)
			.C("groupBar", 264, 208, 248, 110, "Bar")
			.C("lbGapWidth", 8, 22, 84, 20, "Gap width:")
			.C("udGapWidth", 96, 20, 64, 20, null)
			.C("radioSquare", 8, 46, 232, 20, "Square")
			.C("radioCylinder", 8, 66, 232, 20, "Cylinder")
			.C("radioCone", 8, 86, 232, 20, "Cone")
			.Write(Path.Combine(dir, "SeriesPage.resources"));

		// Axis page.
		new Layout()
			.C("groupGridlines", 8, 8, 248, 214, "Gridlines")
			.C("checkGridlines", 8, 18, 232, 22, "Gridlines")
			.C("lbTickmark", 8, 46, 84, 20, "Tick marks:")
			.C("cbTickmark", 96, 44, 140, 21, null)
			.C("lbGridColor", 8, 74, 84, 20, "Color:")
			.C("cbGridColor", 96, 72, 140, 24, null)
			.C("lbGridStyle", 8, 104, 84, 20, "Style:")
			.C("cbGridStyle", 96, 102, 140, 21, null)
			.C("lbGridWeight", 8, 132, 84, 20, "Weight:")
			.C("cbGridWeight", 96, 130, 140, 21, null)
			.C("checkInterlaced", 8, 156, 232, 22, "Interlaced")
			.C("lbInterlacedColor", 8, 184, 84, 20, "Band color:")
			.C("cbInterlacedColor", 96, 182, 140, 24, null)
			.C("groupScale", 264, 8, 248, 196, "Scale")
			.C("lbMin", 8, 22, 84, 20, "Minimum:")
			.C("textMin", 96, 20, 140, 20, null)
			.C("lbMax", 8, 50, 84, 20, "Maximum:")
			.C("textMax", 96, 48, 140, 20, null)
			.C("lbStep", 8, 78, 84, 20, "Step:")
			.C("textStep", 96, 76, 140, 20, null)
			.C("lbFormat", 8, 106, 84, 20, "Format:")
			.C("cbFormat", 96, 104, 140, 21, null)
			.C("lbDecimals", 8, 134, 84, 20, "Decimals:")
			.C("udDecimals", 96, 132, 64, 20, null)
			.C("checkLog", 8, 162, 232, 22, "Logarithmic")
			.C("groupLabels", 264, 212, 248, 84, "Labels")
			.C("check2Levels", 8, 20, 232, 22, "Two levels")
			.C("lbLabelAngle", 8, 50, 84, 20, "Angle:")
			.C("cbLabelAngle", 96, 48, 140, 21, null)
			.Write(Path.Combine(dir, "AxisPage.resources"));

		// The upgrade prompt; its OK button is the control with the empty name.
		new Layout().Form("Chart", 400, 200)
			.C("lbMsg1", 12, 12, 376, 20, "This chart was made with an evaluation copy.")
			.C("lbMsg2", 12, 32, 376, 20, "You may go on showing the chart at design time,")
			.C("lbMsg3", 12, 52, 376, 20, "or read how to get a full copy.")
			.C("lbMsg4", 12, 72, 376, 20, "What would you like to do?")
			.C("rbShowChart", 24, 100, 364, 22, "Show the chart")
			.C("rbMoreInfo", 24, 124, 364, 22, "More information")
			.C("", 313, 164, 75, 24, "OK")
			.Write(Path.Combine(dir, "DevStudioPrompt.resources"));
	}
}
