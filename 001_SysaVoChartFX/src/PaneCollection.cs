using System;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{	/// <summary>
	/// A collection of panes
	/// </summary>
	public sealed partial class PaneCollection: DisplayBaseCollection
	{
		private const SetPropFlag LayoutChanged = (SetPropFlag)4143;

		public PaneCollection()
		{}
		protected override object NewItem()
		{
			return new Pane();
		}

		/// <summary>
		/// Returns a pane by it's index number.
		/// </summary>
		public Pane this[int n]
		{
			get
			{
				// Grows the list as needed, so any non-negative index gives a pane.
				EnsureCount(n);
				return (Pane)List[n];
			}
		}

		/// <summary>
		/// Does an hit test. An hit test returns the pane number.
		/// </summary>
		/// <param name="x">X-coordinate of the mouse in device coordinates (pixels).</param>
		/// <param name="y">Y-coordinate of the mouse in device coordinates (pixels).</param>
		/// <returns>Returns the index of the pane hit
		/// or -1 if not pane was hit.
		/// </returns>
		public int HitTest(int x, int y)
		{
			int i = 0;
			// The first pane whose bounds hold the point wins when bounds overlap.
			foreach (Pane p in this)
			{
				if (p.Bounds.Contains(x, y))
					return i;
				i++;
			}
			return -1;
		}
		// Compute space for borders
		internal void LayoutPanes(IGraphicsEx p,int nAvailable)
		{
			// Splits the available length by weight after removing each pane's title and gap
			// space.
			ChartDisplayInfo di = (ChartDisplayInfo)displayInfo;
			int nPaneInside = 0;
			int nSmallSpace = 0;
			int nAllProps = 0;
			bool bFirstPane = true;
			foreach (Pane apane in this)
			{
				// Zero-weight panes get no title space and no share, and they do not count as the
				// first pane.
				if (apane.PaneWeight == 0)
					continue;
				apane.UpdateTitleDockArea();
				// the title size
				nSmallSpace += apane.MeasureExtent(p, bFirstPane);
				nAllProps += apane.PaneWeight;
				bFirstPane = false;
			}
			nAvailable -= nSmallSpace;
			// If titles and gaps use all the space, every pane collapses to zero insets.
			if (nAvailable <= 0 || nAllProps == 0)
			{
				foreach (Pane apane in this)
				{
					apane.LeftInset = 0;
					apane.RightInset = 0;
				}
			}
			else
			{
				int nThisProp = nAllProps;
				foreach (Pane apane in this)
				{
					if (apane.PaneWeight != 0)
					{
						int inc = apane.LayoutExtent;
						nPaneInside += inc;
						nSmallSpace -= inc;
					}
					// Example: weights 1 and 3 with 400 space left; the first pane gets insets 300
					// and 0, the second 0 and 100, plus the title extents on each side.
					apane.LeftInset = (nThisProp - apane.PaneWeight)*nAvailable/nAllProps + nSmallSpace;
					apane.RightInset = (nAllProps - nThisProp)*nAvailable/nAllProps + nPaneInside;
					nThisProp -= apane.PaneWeight;
				}
			}
		}

		internal void InitializeAxes(int nbrax)
		{
			foreach (Pane pane in this)
				pane.AllocateAxes(nbrax);
		}

		public override void Clear()
		{
			base.Clear();
			if (displayInfo != null)
				((ChartDisplayInfo)displayInfo).NotifySetProp(LayoutChanged);
		}

		[System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
		public void AddRange(Pane[] items)
		{
			AddItems(items);
		}

		[System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
		public void Add(Pane pane)
		{
			AddRange(new Pane[] { pane });
		}

		/// <summary>
		/// Copy the contents of the collection to a simple array.
		/// </summary>
		/// <param name="items">The parameter, items, is the array to copy the contents of the collection to.</param>
		/// <param name="index">The paramater, index, is the starting index to copy the contents to.</param>
		public void CopyTo(Pane[] items, int index)
		{
			List.CopyTo(items, index);
		}
		
		/// <summary>
		/// Search for the specified object and returns it's index number.
		/// </summary>
		/// <param name="pane">The pane to look for.</param>
		/// <returns>-1 if the pane isn't found.</returns>
		public int IndexOf(Pane pane)
		{
			return base.IndexOf(pane);
		}
	}
}
