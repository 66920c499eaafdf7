using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// Base of the chart's item collections. Every item that joins the list gets the chart's
	/// display info and its position.
	/// </summary>
	public partial class DisplayBaseCollection : System.Collections.CollectionBase, IRequiresDisplayInfo
	{
		internal IDisplayInfo displayInfo;

		// the collection keeps the chart's display info, so that items added later get it too
		void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo info)
		{
			displayInfo = info;
		}

		protected virtual object NewItem()
		{
			throw new NotSupportedException();
		}

		internal ArrayList items
		{
			get { return InnerList; }
		}

		/// <summary>
		/// Grows the list with new items until index n exists.
		/// </summary>
		internal void EnsureCount(int n)
		{
			while (List.Count <= n)
			{
				object item = NewItem();
				List.Add(item);
				InitializeItem(item, List.Count - 1);
			}
		}

		internal void AddItems(object[] newItems)
		{
			if (newItems == null)
				return;

			foreach (object item in newItems)
			{
				List.Add(item);
				InitializeItem(item, List.Count - 1);
			}
			UpdateDisplay();
		}

		internal int IndexOf(object item)
		{
			return List.IndexOf(item);
		}

		public new virtual void Clear()
		{
			base.Clear();
		}

		public new virtual void RemoveAt(int index)
		{
			base.RemoveAt(index);
			// The items after the removed one move up a place.
			for (int i = index; i < List.Count; i++)
				DrawingUtils.SetPositionRecursive(List[i], i);
		}

		internal void InitializeItem(object item, int index)
		{
			DrawingUtils.SetPositionRecursive(item, index);
			if (displayInfo != null)
				DrawingUtils.SetDisplayInfoRecursive(item, displayInfo);
		}

		internal void UpdateDisplay()
		{
			if (displayInfo != null)
				displayInfo.Repaint();
		}

		/// <summary>
		/// Copies the attributes of series n over attr; false when the series has none.
		/// </summary>
		internal bool N2(int n, AttributesBase attr)
		{
			return ((SeriesAttributesCollection)this).TryCopySeriesAt(n, attr);
		}

		internal SeriesAttributes N3(int n)
		{
			return ((SeriesAttributesCollection)this).GetSeriesOrNull(n);
		}

		internal SeriesAttributes N5(int n)
		{
			return ((SeriesAttributesCollection)this)[n];
		}
	}
}
