using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public partial class Axis : AxisBase
	{
		internal void ResetStacking() { throw new NotImplementedException(); }
		protected override string GetAxisLabelX(string label) { throw new NotImplementedException(); }
		protected override string GetPointLabelX(string label, int series, int point) { throw new NotImplementedException(); }
		internal YAxis AxisPos;
		internal bool AutoScale;
		internal int ScrollSize;
		internal void GetScrollView(out double p0, out double p1) { throw new NotImplementedException(); }
		internal void Zoom(double p0, double p1) { throw new NotImplementedException(); }
		internal bool Interlaced;
		internal AxisStyle Style;
		internal bool Inverted;
		internal void ShowPointLabel(MarkerPaint p0, double p1, ref Point p2, DrawText p3) { throw new NotImplementedException(); }
		internal int Pane;
		internal int Factor;
		internal Font MyFont;
		internal bool Staggered;
		internal double Step;
		internal int LabelAngle;
		internal string GetAxisLabel(string p0) { throw new NotImplementedException(); }
		internal double StepBase;
		internal LineInfo GridInfo;
		internal int FirstLabel;
		internal ILabelList GetILabelList(out int p0) { throw new NotImplementedException(); }
		internal double LabelValue;
		internal string GetPointLabel(string p0, int p1, int p2) { throw new NotImplementedException(); }
		internal double MinorStep;
	}
}
