using System;
using System.Drawing;
using System.Collections;
using SysaVo.ChartFX.Base;
using System.Management;

namespace SysaVo.ChartFX
{
	public sealed partial class LabelList : System.Collections.CollectionBase, IPersistable, IRequiresDisplayInfo, ILabelList
	{
		// for internal use only, see api_DisplayBase
		internal bool NeedsRemeasure;		// calculate font params

		// for internal use only, see api_cn
		internal int WidestIndex;		// index of widest label
		internal int TallestIndex;		// index of tallest label
		internal Size MaxTextSize;		// maintained by rtj_GraphBase
		internal int NonEmptyCount;		// maintained by rtj_GraphBase
		internal Font MeasuredFont;		// maintained by rtj_GraphBase
		internal bool ValuesFromData;
		internal ChartDisplayInfo OwnerScale; // scale info

		internal static LabelList DefaultInstance = null;

		// for internal use only, see api_DisplayBase
		internal static LabelList GetDefaultInstance()
		{
			if (DefaultInstance == null) 
			{
				// This shared instance has no owner scale.
				DefaultInstance = new LabelList (null);
			}
			return DefaultInstance;
		}

		internal LabelList(ChartDisplayInfo scaleInfo) : this()
		{
			OwnerScale = scaleInfo;
		}

		internal LabelList(ChartDisplayInfo scaleInfo, bool bValues) : this (scaleInfo)
		{
			ValuesFromData = bValues;
		}

		void IPersistable.Serialize(bool b, IPersistBase d)
		{
			if ( !b ) 
			{
				// Sizes are not persisted, so loading flags a full remeasure and recounts
				// non-empty labels.
				NeedsRemeasure = true;
				NonEmptyCount = 0;
				string j;
				System.Collections.IEnumerator e = GetEnumerator ();
				try 
				{
					while ( e.MoveNext () ) 
					{
						j = (string) e.Current;
						if ( j != null && j.Length != 0 ) 
						{
							NonEmptyCount++;
						}
					}
				} 
				finally 
				{
					IDisposable disp = e as IDisposable;
					if (disp != null)
						disp.Dispose();
				}
			}
		}
		
		void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo displayInfo)
		{	// see api_sdk, prefix according to file of usage:
			OwnerScale = (ChartDisplayInfo) displayInfo;
		}

		internal int NonEmptyLabelCount { get { return NonEmptyCount; } }

		/// <summary>
		/// Returns true when axis layout must be redone. NonEmptyCount changes only on
		/// empty/non-empty transitions.
		/// </summary>
		internal bool SetLabelAndMeasure(int b, string d, GraphicsEx e )
		{
			int i;
			int c, f;
			string j;
			bool g, h;
			bool a = false;
			ArrayList list = base.InnerList;
			i = list.Count;
			j = b < i ? (string) list [b] : string.Empty;
			f = j.Length;
			g = f == 0;
			h = d == null || d.Length == 0;
			if (g && !h) 
			{
				a = true;
				NonEmptyCount++;
			}
			else if (!g) 
			{
				if (h)
				{
					a = true;
					NonEmptyCount--;
				}
			}
			if (b < i) 
			{
				list [b] = d;
			}
			else 
			{
				// Gaps are padded with empty strings: 2 labels and b=5 leave 2..4 empty.
				for (c = i; c < b; c++) 
				{
					list.Add ( string.Empty );
				}
				list.Add ( d );
			}
			if ( !NeedsRemeasure && e != null && d != null ) 
			{
				Size q, p;
				try 
				{
					q = e.MeasureString ( j, MeasuredFont ).ToSize ();
					p = e.MeasureString ( d, MeasuredFont).ToSize();
				}
				catch
				{
					// A measuring failure falls back to a full remeasure and reports a change.
					NeedsRemeasure = true;
					return true;
				}
				// The maximum can only grow here. If the replaced label had the maximum width and
				// the new one is not wider, the maximum may shrink, so a full remeasure is flagged
				// instead.
				if (p.Width > q.Width || q.Width != MaxTextSize.Width) 
				{
					if (p.Width > MaxTextSize.Width) 
					{
						MaxTextSize.Width = p.Width;
						WidestIndex = b;
						a = true;
					}
					if (p.Height > MaxTextSize.Height) 
					{
						MaxTextSize.Height = p.Height;
						TallestIndex = b;
						a = true;
					}
				}
				else 
				{	// could repair new longest O(N) but not trimming the bulk could be a disaster if dynamic scrolling
					NeedsRemeasure = true;
					a = true;
				}
			}
			else
			{
				a = true;
			}
			return a;
		}

		public string this[int i]
		{
			get 
			{
				// Data-driven labels map the point to a data index before the bounds check.
				// Out-of-range reads return an empty string.
				if ( ValuesFromData ) 
				{
					SeriesData a = OwnerScale.OwnerChart.abp;
					i = a.GetDataIndex(0, i);
				}
				if (i >= Count || i < 0)
				{
					return string.Empty;
				}
				return (string) List[i];
			}

			set 
			{
				bool oldValEmpty = ( InnerList.Count == 0 ) ;
				SeriesData a;
				if ( i < 0 )
				{
					// A negative index is a raw position, -(i+1): -1 is 0 and -3 is 2. It skips
					// the point-to-offset mapping.
					i = - ( i + 1);
					if ( ValuesFromData ) 
					{
						i = OwnerScale.OwnerChart.abp.GetDataIndex(0, i);
					}
				}
				else if ( ValuesFromData ) 
				{
					a = OwnerScale.OwnerChart.abp;
					i = a.GetDataIndexFromOffset(0, a.GetPointFromIndex(i));
				}
				bool test = ! OwnerScale.OwnerChart.EZ ( (ChartStyleEx) 32 ) && !NeedsRemeasure;
				bool b;
				// Screen graphics are created only when an incremental measure is possible.
				if (test)
				{
					GraphicsEx e = GraphicsEx.FromScreen();
					b = SetLabelAndMeasure( i, value, e);
					e.Dispose();
				}
				else
				{
					b = SetLabelAndMeasure( i, value, null );
				}
				if ( ! OwnerScale.OwnerChart.EX ( ChartTypeEx.XML ) )
				{
					SetPropFlag f = SetPropFlag.MainProp | SetPropFlag.DataProp
						| SetPropFlag.SimpleProp | SetPropFlag.SetField | SetPropFlag.ChartRepaint;
					if (b)
					{
						f |= SetPropFlag.get_axis | SetPropFlag.set_axis
									| SetPropFlag.SizeHitTest | SetPropFlag.Layout;

						// The first label into an empty list also refreshes grids.
						if ( oldValEmpty ) 
						{
							f |= SetPropFlag.Grids;
						}
					}
					OwnerScale.OwnerChart.OnSetProp ( f );
				}
			}
		}

		[System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
		public Size GetTextExtent ( IGraphicsEx gx, Font font, bool setFont, out bool fresh )
		{
			Size a;
			// When the font differs from MeasuredFont or m_nLogX is nonzero, only the widest and
			// tallest labels are remeasured with the new font. A null gx falls through to the
			// cached size.
			if (! NeedsRemeasure &&
				(font != MeasuredFont || OwnerScale.m_nLogX != 0 )) 
			{
				if (gx != null) 
				{
					string i = WidestIndex < Count ? (string) InnerList [WidestIndex] : string.Empty;
					float f = (gx.MeasureString ( i, font ).Width);
					i = TallestIndex < Count ? (string) InnerList [TallestIndex] : string.Empty;
					float g = (gx.MeasureString ( i, font ).Height);
					fresh = true;
					a = new Size( (int) f, (int) g );
					return a; 
				}
			}
			fresh = false;
			if (NeedsRemeasure) 
			{
				ND ( gx, font );
				fresh = true;
				// Only setFont caches the font and clears the flag; otherwise the next call
				// measures again.
				if (setFont)
				{
					NeedsRemeasure = false;
					MeasuredFont = font;
				}
			}
			a = MaxTextSize;
			return a;
		}


		/// <summary>Copies the complete collection of elements to a one-dimensional array, starting at the specified index of the target array.</summary>
		/// <param name="items">The one-dimensional array that is the destination of the elements copied from the collection. The array must have zero-based indexing.</param>
		/// <param name="index">The zero-based index in array at which copying begins.</param>
		public void CopyTo(string[] items, int index)
		{
			((System.Collections.ICollection)List).CopyTo(items, index);
		}

		/// <summary>Adds a string.</summary>
		/// <param name="item">A string object to add to the object.</param>
		public void Add(string item)
		{
			List.Add(item);
		}

		/// <summary>Inserts an string item into the collection.</summary>
		/// <param name="index">The index position at which the string item should be inserted.</param>
		/// <param name="item">The string to insert into the collection.</param>
		public void Insert(int index, string item)
		{
			List.Insert(index, item);
		}

		/// <summary>Searches for the specified string and returns the zero-based index of the first occurrence within the entire collection.</summary>
		/// <param name="item">The string to locate in the collection.</param>
		/// <returns>The zero-based index of the first occurrence of item within the entire collection, if found; otherwise, -1.</returns>
		public int IndexOf(string item)
		{
			return List.IndexOf(item);
		}

		/// <summary>Gets a value indicating whether the collection contains a specified label.</summary>
		/// <param name="item">The label to locate in the collection.</param>
		/// <returns>True if there's a match.</returns>
		public bool Contains(string item)
		{
			return List.Contains(item);
		}

		/// <summary>Removes a label from the collection.</summary>
		/// <param name="item">The label to remove from the collection.</param>
		public void Remove(string item)
		{
			List.Remove(item);
		}
	}
}
