using System;
using System.Management;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX 
{
	/// <summary>Enumerated collection of SeriesAttributes objects that describe appearance and behavior
	/// of each chart series.</summary>
	public sealed class SeriesAttributesCollection : DisplayBaseCollection, IPersistable, IListPersist, ICollectionEditable, IRequiresDisplayInfo
	{	
		// for internal use only, see api_sdk if these are used (prefix according to file of usage)
		internal GlobalAttributes GlobalAttributes;

		/// <summary>Default constructor</summary>
		public SeriesAttributesCollection() {}

		// for others only, see api_sdk (prefix according to file of usage)
		internal SeriesAttributesCollection( GlobalAttributes globalAttributes )
		{
			GlobalAttributes = globalAttributes;
			displayInfo = globalAttributes.Chart.acx;
		}

		/// <summary>Creates a new SeriesAttributes object for the collection.</summary>
		protected override object NewItem()
		{
			return new SeriesAttributes();
		}

		void IRequiresDisplayInfo.SetDisplayInfo (IDisplayInfo displayInfo)
		{	// see api_sdk, prefix according to file of usage:
			this.displayInfo = displayInfo;
			GlobalAttributes = ((ChartDisplayInfo) displayInfo).OwnerChart.ade;
		}

		/// <summary>
		/// Out of range returns false and leaves d untouched. A copy that changes the gallery also
		/// takes the series' gallery object, properties and variant so they match m_nGallery.
		/// </summary>
		internal bool TryCopySeriesAt( int b, AttributesBase d)
		{
			if (b >= Count) 
				return false;
			Gallery gallery = d.m_nGallery;
			SeriesAttributes e = (SeriesAttributes) List [b];
			bool f = e.DL ( d );
			if (f && gallery != d.m_nGallery) 
			{
				d.m_pGalleryTypeEx = e.ActiveGalleryTypeEx;
				d.m_pGalleryType = e.GalleryType;
				d.m_dwTypeProp = e.ActiveGalleryProp;
				d.m_nGalleryIndex = e.GalleryVariant;
			}
			return (f);
		}

		internal SeriesAttributes GetSeriesOrNull ( int b )
		{
			if (b >= Count)
				return null;
			return (SeriesAttributes) List [b];
		}

		internal void EnsureSeriesCount (int b)
		{
			int c, d;
			if (GlobalAttributes != null)
			{
				// Grows so index b exists and never below the chart's series count; the collection
				// never shrinks. Example: 3 chart series and b=0 give 3 items.
				d = System.Math.Max ( GlobalAttributes.Chart.abp.SeriesCount, b + 1 );	// #1 keep series attr count accurate
			}
			else
			{
				d = b + 1;
			}
			for (c=Count; c < d; c++) 
			{
				List.Add ( new SeriesAttributes(GlobalAttributes, c));
			}
		}
		
		/// <summary>
		/// Unlike the indexer this never grows the collection.
		/// </summary>
		internal SeriesAttributes GetSeriesOrDefault ( int b )
		{
			if ( b < Count ) 
				return (SeriesAttributes) List [b];
			return GlobalAttributes.DefaultSeries;
		}

		/// <summary>Returns a SeriesAttributes object that is part of the SeriesAttributes collection.</summary>
		/// <param name="n">The zero-based index of the desired SeriesAttributes object.</param>
		public SeriesAttributes this [int n]
		{
			get 
			{ 
				// Reading grows the collection. A negative n throws from List.
				EnsureSeriesCount (n);
				return (SeriesAttributes) List [n];
			}
		}

		internal bool ApplyAttributeToAll ( AttributeCode b )
		{
			SeriesAttributes c;
			int d = 0;
			foreach (object o in List) 
			{
				c = (SeriesAttributes) o;
				if (c.SetAttribute(b, null))
				{
					d++;
				}
			}
			// The global mask bit is cleared even when some series refused the attribute. An empty
			// collection returns true.
			GlobalAttributes.MultiMask &= ~ GlobalAttributes.FlagFor(b);
			return (d == List.Count);
		}

		void IPersistable.Serialize( bool b, IPersistBase d) 
		{
			if (!b) 
			{
				int i = 0;
				foreach (SeriesAttributes o in List) 
				{
					// After loading, each series' yz is renumbered to its list position.
					o.yz = i++;
				}
			}
		}

		int IListPersist.GetIndexes(out string[] b) 
		{
			string[] c = new string[1];
			c[0] = "index";
			b = c;
			return 1;
		}
		
		void IListPersist.AddNewItem(int[] index, object item) 
		{
			throw new Exception("Can't create a series object thru IListPersist");
		}

		object IListPersist.AddNewItem(int[] index) 
		{
			// Grows the collection to reach the requested index.
			return this[index[0]];
		}

		void IListPersist.EnumaratedItemToIndex(object b, out int[] index, out object value) 
		{
			index = null;
			value = b;
		}

		/// <summary>Adds an array of SeriesAttributes objects to the SeriesAttributes collection.</summary>
		/// <param name="seriesArray">An array of SeriesAttributes objects to add to the object</param>
		[System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
		public void AddRange(SeriesAttributes[] seriesArray)
		{
			int i = List.Count;
			int j = 0;
			ChartCore c = GlobalAttributes.Chart;

			foreach (SeriesAttributes s in seriesArray) 
			{
				// Replaces from position 0 and appends past the current count. With 3 items and 5
				// in the array, 0..2 are replaced and 3 and 4 are added.
				AttachSeries (s, j);
				if (j < i)
				{
					List[j] = s;
				}
				else 
				{
					List.Add (s);
				}
				j++;
			}
		}
		
		private void AttachSeries (SeriesAttributes s, int j)
		{
			// -1 means append: yz takes Count before the add, so Add must attach first.
			s.yz = (j != -1) ? j : Count;
			if (GlobalAttributes != null)
			{
				DrawingUtils.SetDisplayInfoRecursive (s, GlobalAttributes.Chart.acx); 
			}
		}

		/// <summary>Adds a SeriesAttributes object to the SeriesAttributes collection.</summary>
		/// <param name="series">A SeriesAttributes object to add to the object</param>
		public void Add( SeriesAttributes series)
		{
			AttachSeries (series, -1);
			List.Add ( series );
		}

		void ICollectionEditable.EndEdit()
		{
			ChartCore chart = GlobalAttributes.Chart;
			if ( chart.IsDesignMode ) 
				chart.NSeries = Count;
		}

		/// <summary>Copies the complete collection of elements to a one-dimensional array, starting at the specified index of the target array.</summary>
		/// <param name="items">The one-dimensional array that is the destination of the elements copied from the collection. The array must have zero-based indexing.</param>
		/// <param name="index">The zero-based index in array at which copying begins.</param>
		public void CopyTo ( SeriesAttributes[] items, int index)
		{
			List.CopyTo(items, index);
		}
	}
}
