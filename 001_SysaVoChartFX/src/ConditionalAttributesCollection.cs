/*
 * Maps every data point to the first ConditionalAttributes entry whose Matches accepts it and
 * stores that entry, or null, in the chart's per-point attribute table. It also rebuilds the
 * chart's user legend box from the entries that have Legend text. Nothing is computed until
 * SetDisplayInfo supplies the owning chart. Recalculate does nothing while SuspendUpdate calls
 * outnumber ResumeUpdate calls, or while the collection is empty. Each mutator (Clear, RemoveAt,
 * AddRange, Add) raises OnAttributesChanged on the chart and then runs Recalculate.
 */
using System;
using System.ComponentModel;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX 
{
	public class ConditionalAttributesCollection 
		: DisplayBaseCollection, IRequiresDisplayInfo, IPersistable
	{
		ChartCore m_chart;
		bool m_bUserLegend;
		bool m_bLegendDirty;
		/// <summary>
		/// Nesting depth of SuspendUpdate calls; any nonzero value makes LowerReady false, which
		/// blocks Recalculate.
		/// </summary>
		int m_nUpdate = 0;

		public ConditionalAttributesCollection()
		{
			m_bUserLegend = true;
			m_bLegendDirty = false;
		}

		void IPersistable.Serialize(bool saving, IPersistBase pers)
		{
			pers.Serialize("UserLegend", ref m_bUserLegend, true);
		}

		void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo displayInfo)
		{
			this.displayInfo = displayInfo;
			// The cast throws unless the display info is a ChartDisplayInfo. Recalculating here
			// catches up on work that was skipped while m_chart was still null.
			m_chart = ((ChartDisplayInfo)displayInfo).OwnerChart;
			Recalculate();
		}

		protected override object NewItem()
		{
			return new ConditionalAttributes();
		}

		internal void MarkLegendDirty()
		{
			m_bLegendDirty = true;
		}

		internal void RefreshLegendIfDirty()
		{
			if (m_bLegendDirty)
				RefreshLegend();
		}

		public ConditionalAttributes this[int n]
		{
			get 
			{ 
				EnsureCount(n);
				return (ConditionalAttributes)List[n]; 
			}
		}

		public bool UserLegend
		{
			get { return m_bUserLegend; }
			set 
			{ 
				m_bUserLegend = value;
				RefreshLegend(); 
			}
		}

		public void Recalculate()
		{
			if (!LowerReady || m_chart == null)
				return;

			// Every point is wiped first, so a point that no longer matches any entry ends up with
			// no attributes instead of a stale one.
			m_chart.Point.Clear();

			int nSeries, nPoints;
			IData data = m_chart.dataobj;
			nSeries = data.Series;
			nPoints = data.Points;
			// Points form the outer loop and series the inner one, so each point is evaluated for
			// all series before the next point.
			for (int iPoints=0; iPoints < nPoints; iPoints++)
			{
				for (int iSeries=0; iSeries < nSeries; iSeries++)
					ApplyAttributes(iSeries, iPoints);
			}

			if (m_bUserLegend)
				RefreshLegend();
			m_chart.OnSetProp(SetPropFlag.Repaint);
		}
		
		public void RefreshLegend()
		{
			// Needs an attached chart, because it reads the chart's legend box directly.
			m_bLegendDirty = false;
			UserLegendBox legend = m_chart.UserLegendBoxObj;
			legend.Clear();
			UserLegendBoxItem item;
			foreach (ConditionalAttributes a in items)
			{
				if (a.Legend != null)
				{
					// Asking for the item at the current Count gets the next free slot, so legend
					// items follow the order of the entries that have Legend text.
					item = legend.Item[legend.Item.Count];
					item.Attributes = a;
					item.Label = a.Legend;
				}
			}
			legend.SizeToFit();
			legend.AutoMode = true;
		}

		public void SuspendUpdate()
		{
			m_nUpdate++;
		}

		public void ResumeUpdate()
		{
			// Only lowers the counter. No recalculation happens until Recalculate is called again
			// with the counter back at zero.
			m_nUpdate--;
		}

		public override void Clear()
		{
			base.Clear ();
			if (m_chart != null)
			{
				// Wiped here directly because the following Recalculate returns early on an empty
				// collection and would leave the old per-point attributes in place.
				m_chart.Point.Clear();
				m_chart.OnAttributesChanged(EventArgs.Empty);
			}
			Recalculate();
		}

		public override void RemoveAt(int index)
		{
			base.RemoveAt (index);
			if (m_chart != null)
				m_chart.OnAttributesChanged(EventArgs.Empty);
			Recalculate();
		}
		
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void AddRange(ConditionalAttributes[] items)
		{
			AddItems(items);
			if (m_chart != null)
				m_chart.OnAttributesChanged(EventArgs.Empty);
			Recalculate();
		}
		
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void Add(ConditionalAttributes attributes)
		{
			ConditionalAttributes[] items = new ConditionalAttributes[1];
			items[0] = attributes;
			AddRange(items);
		}

		public void CopyTo(ConditionalAttributes[] items, int index)
		{
			List.CopyTo(items, index);
		}

		public int IndexOf(ConditionalAttributes attributes)
		{
			return base.IndexOf (attributes);
		}

		bool LowerReady
		{
			get 
			{ 
				return m_nUpdate == 0 && Count > 0;
			}
		}

		void EvalPoint(ConditionalAttributesEventArgs e)
		{
			int nSeries = e.Series;
			int nPoint = e.Point;
			IData data = m_chart.dataobj;

			int iAttribute = 0;
			foreach (ConditionalAttributes ca in items)
			{
				// The first matching entry wins. With entries [A, B] where only B matches,
				// e.Attributes becomes 1.
				if (ca.Matches(nSeries, nPoint, data))
				{
					e.Attributes = iAttribute;
					break;
				}
				iAttribute++;
			}
		}

		internal void ApplyAttributes(int nSeries, int nPoint)
		{
			if (!LowerReady && items.Count == 0)
				return;

			ConditionalAttributesEventArgs e = new ConditionalAttributesEventArgs(nSeries, nPoint);
			EvalPoint(e);
			// Handlers of this event may replace the chosen index, series or point, so the values
			// are read back from e afterwards.
			m_chart.OnConditionalAttributes(e);
			int nAttribute = e.Attributes;
			nSeries = e.Series;
			int nPointOffset = m_chart.dataobj.GetValueIndexFromOffset(e.Point);

			// An index of -1 or one past the entries clears the point's attributes instead of
			// throwing.
			if (nAttribute == -1 || nAttribute >= items.Count)
			{
				m_chart.Point[nSeries, nPointOffset] = null;
				return;
			}

			ConditionalAttributes attr = this[nAttribute];

			m_chart.Point[nSeries, nPointOffset] = attr;
		}
	}
}
