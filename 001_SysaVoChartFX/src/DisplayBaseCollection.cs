using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public partial class DisplayBaseCollection : System.Collections.CollectionBase
	{
		internal IDisplayInfo displayInfo;
		protected virtual object NewItem() { throw new NotImplementedException(); }
		internal void EnsureCount(int p0) { throw new NotImplementedException(); }
		internal void AddItems(ConstantLine[] p0) { throw new NotImplementedException(); }
		internal void AddItems(Pane[] p0) { throw new NotImplementedException(); }
		internal void AddItems(ConditionalAttributes[] p0) { throw new NotImplementedException(); }
		internal void AddItems(TitleDockable[] p0) { throw new NotImplementedException(); }
		internal void AddItems(AxisSection[] p0) { throw new NotImplementedException(); }
		internal void AddItems(Stripe[] p0) { throw new NotImplementedException(); }
		internal int IndexOf(ConstantLine p0) { throw new NotImplementedException(); }
		internal int IndexOf(Pane p0) { throw new NotImplementedException(); }
		internal int IndexOf(ConditionalAttributes p0) { throw new NotImplementedException(); }
		internal int IndexOf(Title p0) { throw new NotImplementedException(); }
		internal int IndexOf(AxisSection p0) { throw new NotImplementedException(); }
		internal int IndexOf(Stripe p0) { throw new NotImplementedException(); }
		public virtual void Clear() { throw new NotImplementedException(); }
		internal ArrayList items;
		public virtual void RemoveAt(int index) { throw new NotImplementedException(); }
		internal SeriesAttributes N3(int p0) { throw new NotImplementedException(); }
		internal void InitializeItem(Stripe p0, int p1) { throw new NotImplementedException(); }
		internal void UpdateDisplay() { throw new NotImplementedException(); }
		internal bool N2(int p0, AttributesBase p1) { throw new NotImplementedException(); }
		internal SeriesAttributes N5(int p0) { throw new NotImplementedException(); }
	}
}
