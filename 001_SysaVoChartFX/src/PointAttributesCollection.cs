using System;
using System.Drawing;
using System.Collections;

using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// A class representing a collection of point attributes indexed by series and point.
	/// </summary>
	public sealed partial class PointAttributesCollection : MarshalByRefObject, IListPersist, IRequiresDisplayInfo, IDisposable, ICollection, IEnumerable
	{
		// This is the table of all attributes.
		// This is a hashtable of PointAttributes objects with the key
		// being a value of a collapsed series/point indexes.
		private Hashtable m_ptAttrHash;

		// The link to the global attributes.
		internal GlobalAttributes GlobalAttributes;

		/// <summary>
		/// A class constructor.
		/// </summary>
		public PointAttributesCollection()
		{
			m_ptAttrHash = new Hashtable();
		}

		/// <summary>
		/// A class constructor.
		/// </summary>
		/// <param name="globalAttributes">The chart's global attributes.</param>
		internal PointAttributesCollection(GlobalAttributes globalAttributes)
		{
			m_ptAttrHash = new Hashtable();
			GlobalAttributes = globalAttributes;
		}

		void IDisposable.Dispose()
		{
			if (m_ptAttrHash != null)
			{
				IDictionaryEnumerator ptAttrEnum = m_ptAttrHash.GetEnumerator();
				while (ptAttrEnum.MoveNext())
				{
					DictionaryEntry entry = (DictionaryEntry)ptAttrEnum.Current;
					((IDisposable)entry.Value).Dispose();
				}
			}
		}

		void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo displayInfo)
		{
			GlobalAttributes = ((ChartDisplayInfo)displayInfo).OwnerChart.ade;
			IDictionaryEnumerator ptAttrEnum = m_ptAttrHash.GetEnumerator();
			while (ptAttrEnum.MoveNext())
			{
				DictionaryEntry entry = (DictionaryEntry)ptAttrEnum.Current;
				((IRequiresDisplayInfo)entry.Value).SetDisplayInfo(displayInfo);
			}
		}

		IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return m_ptAttrHash.GetEnumerator();
		}

		int System.Collections.ICollection.Count
		{
			get { return m_ptAttrHash.Count; }
		}

		void System.Collections.ICollection.CopyTo(Array array, int index)
		{
			m_ptAttrHash.CopyTo(array, index);
		}

		object System.Collections.ICollection.SyncRoot
		{
			get { return m_ptAttrHash.SyncRoot; }
		}

		bool System.Collections.ICollection.IsSynchronized
		{
			get { return m_ptAttrHash.IsSynchronized; }
		}

		/// <summary>
		/// Applies the per-point entry (series -1) first, then the series-specific entry on top, so
		/// the series-specific values win where both set them.
		/// </summary>
		internal bool HasAttributeSet(int series, int point, AttributesBase destObj)
		{
			// Check for point attributes first (series == -1)
			Point pt = new Point(-1, point);
			bool retVal = false;
			PointAttributes attrib = (PointAttributes)m_ptAttrHash[pt];
			if (attrib != null)
			{
				retVal = attrib.ApplyToBase(destObj);
			}

			// Add in the series attributes, if any
			pt.X = series;
			attrib = (PointAttributes)m_ptAttrHash[pt];
			if (attrib != null)
			{
				// Returns true if either lookup applied anything; a false second result must not
				// clear a true first one.
				retVal = (attrib.ApplyToBase(destObj)) ? true : retVal;
			}

			return retVal;
		}

		internal PointAttributes GetPointAttributes(int series, int point)
		{
			Point pt = new Point(series, point);
			return (PointAttributes)m_ptAttrHash[pt];
		}

		/// <summary>
		/// A null source removes the entry instead of storing null; either way the change event is
		/// raised when global attributes are attached.
		/// </summary>
		internal void SetPointAttributes(int series, int point, PointAttributes sourceObj)
		{
			Point pt = new Point(series, point);

			if (sourceObj != null)
			{
				// An object not yet attached to display info is attached before storing so it can
				// resolve defaults.
				if (sourceObj.GlobalAttributes == null && GlobalAttributes != null)
					sourceObj.ApplyDisplayInfo(GlobalAttributes.auv.acx);

				sourceObj.SeriesIndex = series;
				sourceObj.PointIndex = point;
				m_ptAttrHash[pt] = sourceObj;
			}
			else
			{
				m_ptAttrHash.Remove(pt);
			}

			if (GlobalAttributes != null)
				GlobalAttributes.auv.OnAttributesChanged(EventArgs.Empty);
		}

		/// <summary>
		/// An indexer.
		/// </summary>
		public PointAttributes this[int series, int point]
		{
			get
			{
				Point pt = new Point(series, point);
				PointAttributes attrib = (PointAttributes)m_ptAttrHash[pt];

				// Return an existing pointattributes object.
				if (attrib != null)
				{
					return attrib;
				}

				// Create a new attributes object.
				attrib = new PointAttributes(GlobalAttributes);
				SetPointAttributes(series, point, attrib);
				return attrib;
			}
			set
			{
				SetPointAttributes(series, point, value);
			}
		}

		///<summary>
		/// An additional indexer for convenience in setting and retrieving per-point attributes.
		///</summary>
		public PointAttributes this[int point]
		{
			get { return this[-1, point]; }
			set { this[-1, point] = value; }
		}

		/// <summary>
		/// Returns true only when every stored entry matched or was null; the global flag for the
		/// code is cleared regardless.
		/// </summary>
		internal bool ClearAttribute(AttributeCode attributeCode)
		{
			int nMatched = 0;
			PointAttributes attr;
			DictionaryEntry entry;
			IDictionaryEnumerator enumerator = m_ptAttrHash.GetEnumerator();
			while(enumerator.MoveNext())
			{
				entry = (DictionaryEntry)enumerator.Current;
				attr = (PointAttributes)entry.Value;
				if ((attr == null) || (attr.SetAttribute (attributeCode, null)))
					nMatched++;
			}

			// Make sure that the global flag is unset for this attribute
			GlobalAttributes attributes = GlobalAttributes;
			attributes.aut &= ~GlobalAttributes.MT (attributeCode);

			return (nMatched == m_ptAttrHash.Count);
		}

		/// <summary>
		/// Clear the attributes.
		/// </summary>
		public void Clear ()
		{
			m_ptAttrHash.Clear ();
		}

		#region IList Persistence Interface
		// This is a helper function used by chart persistence to allow
		// this collection to save and restore itself properly.
		int IListPersist.GetIndexes(out string[] names)
		{
			names = new string[2] {"series", "point"};
			return names.Length;
		}

		object IListPersist.AddNewItem(int[] indexes)
		{
			return this[indexes[0],indexes[1]];
		}

		void IListPersist.AddNewItem(int[] indexes, object newObject)
		{
			SetPointAttributes(indexes[0], indexes[1], (PointAttributes)newObject);
		}
		#endregion

		void IListPersist.EnumaratedItemToIndex(object item, out int[] indexes, out object value)
		{
			// A null item yields indexes 0,0 and a null value.
			if (item == null)
			{
				indexes = new int[2];
				value = null;

				return;
			}
			else
			{
				DictionaryEntry entry = (DictionaryEntry)item;
				value = entry.Value;
				Point point = (Point)entry.Key;

				indexes = new int[2];
				indexes[0] = point.X;
				indexes[1] = point.Y;
			}
		}

		/// <summary>
		/// Copies the elements of the ICollection to an Array, starting at a particular Array index.
		/// </summary>
		/// <param name="items">An one-dimensional Array that is the destination of the elements copied from ICollection.  The Array must have zero-based indexing.</param>
		/// <param name="index">The zero-based index in array at which copying begins.</param>
		public void CopyTo (PointAttributes[] items, int index)
		{
			m_ptAttrHash.Values.CopyTo (items, index);
		}
	}
}
