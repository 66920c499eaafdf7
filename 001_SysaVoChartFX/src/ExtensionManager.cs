/*
 * Keeps the extensions and gallery types attached to a chart, bucketed by which of a fixed list of
 * interfaces each one implements, and maps gallery numbers to gallery instances. Register is where
 * objects come in: it files them into buckets, attaches extensions to a container and adds their
 * commands to the chart's command bar. Bucket 0, for typeof(object), holds the registered
 * extensions and galleries and backs enumeration, Count, the indexer, Find and persistence. The
 * other buckets stay null until something of that type arrives. AttachChart and ClearAll detach or
 * reattach the whole set when the owning chart changes.
 */
namespace SysaVo.ChartFX
{
	using System;
	using System.Drawing.Design;
	using System.Globalization;
	using System.ComponentModel;
	using System.Windows.Forms;
	using System.Collections;
	using System.Reflection;

	using SysaVo.ChartFX.Base;
	using SysaVo.ChartFX.Extensions;

	public sealed class ExtensionManager : IPersistable, IEnumerable 
	{
		/// <summary>
		/// InvokeExtensionMethod indexes both this array and m_objectsByType with the int value of
		/// a TickKind, so the order here must line up with those values.
		/// </summary>
		private static Type[] s_types = { typeof(object), typeof(IPaintX), typeof(IMouseX), typeof(IKeyboardX), typeof(IDataX) };

		/// <summary>
		/// One list per entry of s_types. Entry 0 is created in the constructor and ClearAll only
		/// empties it, never nulls it; the other entries are null until Register first needs them.
		/// </summary>
		private ArrayList[] m_objectsByType;

		private ChartCore m_core;

		/// <summary>
		/// Gallery number, as a boxed int key, to GalleryBinding. It is null until SetGalleryIndex
		/// creates it, and AttachChart(null) sets it back to null when there was a previous chart.
		/// </summary>
		private Hashtable m_gallerys;

		public ExtensionManager()
		{
			m_objectsByType = new ArrayList[s_types.Length];
			m_objectsByType[0] = new ArrayList();

			m_gallerys = null;
		}

		internal ExtensionManager(ChartCore chart) : this()
		{
			m_core = chart;
		}

		IEnumerator IEnumerable.GetEnumerator() 
		{
			return All.GetEnumerator();
		}

		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public int Count
		{
			get
			{
				return All.Count;
			}
		}

		public void Add(object obj)
		{
			Register(m_core, obj);
		}

		/// <summary>
		/// Removes the object from every bucket whose type it implements and detaches it if it is
		/// an extension. For a gallery, it drops the binding and the command bar sub-command under
		/// the number FindGalleryIndex returns, which is 29485 when no binding matches.
		/// </summary>
		public void Remove(object obj)
		{
			int i = 0;
			foreach( Type type in s_types ) 
			{
				if( type.IsInstanceOfType(obj) ) 
				{
					if( m_objectsByType[i] != null ) 
					{
						m_objectsByType[i].Remove(obj);
					}
				}
				++i;
			}

			IExtensionX extension = obj as IExtensionX;
			if( extension != null ) 
			{
				extension.Attach(null);
			}

			IGalleryType gallery = obj as IGalleryType;
			if( gallery != null ) 
			{
				int index;
				int nNum = FindGalleryIndex(gallery, out index);
				if( m_gallerys != null ) 
				{
					m_gallerys.Remove(nNum);
				}
				if( m_core != null ) 
				{
					ChartBarHelper.RemoveGallerySubCommand(m_core, nNum);
				}
			}
		}

		/// <summary>
		/// Indexes at or above Count yield null instead of throwing, while a negative index still
		/// reaches ArrayList and throws.
		/// </summary>
		public object this[int index]
		{
			get
			{
				ArrayList all = All;
				if( index < all.Count ) 
				{
					return all[index];
				}
				return null;
			}
		}

		/// <summary>
		/// Returns the first stored object, in registration order, that is an instance of the type
		/// (subclasses and implementers count), or null.
		/// </summary>
		public object Find(Type type)
		{
			ArrayList all = All;
			foreach( object obj in all )
			{
				if( type.IsInstanceOfType(obj) ) 
					return obj;
			}
			return null;
		}

		public void Clear()
		{
			ClearAll(true);
		}

		internal int AddAndGetIndex(object obj)
		{
			return Register(m_core, obj);
		}

		/// <summary>
		/// Binds gallery number index to the gallery and its sub-index i, replacing any binding
		/// already under that number.
		/// </summary>
		internal void SetGalleryIndex(int index, IGalleryType gallery, int i)
		{
			if( m_gallerys == null ) 
				m_gallerys = new Hashtable();
			m_gallerys[index] = new GalleryBinding(gallery, i);
		}

		/// <summary>
		/// Dispatches by name. The enum value's name is looked up as a public method on the
		/// bucket's interface and invoked on each object in that bucket in registration order, and
		/// the first call that returns true ends the loop with true. The invoked method must return
		/// bool, since its result is unboxed. The result is false when the bucket was never
		/// created, is empty, or no call returned true.
		/// </summary>
		internal bool InvokeExtensionMethod(TickKind type, Enum index, params object[] par)
		{
			int n = (int) type;
			if( m_objectsByType[n] == null ) 
				return false;

			string sName = index.ToString(CultureInfo.InvariantCulture);
			foreach( object obj in m_objectsByType[n] ) 
			{
				MethodInfo method = s_types[n].GetMethod(sName);
				if( method != null ) 
				{
					bool b = (bool)method.Invoke(obj, BindingFlags.Default, null, par, CultureInfo.InvariantCulture);
					if( b ) 
					{
						return true;
					}
				}
			}
			return false;
		}

		internal void InitializeAllCommands(CommandBar cbar)
		{
			ICommandBar ibar = cbar;
			bool bIgnoreDirty = ibar.IgnoreDirty;
			ibar.IgnoreDirty = true;
			foreach( object o in All ) 
			{
				IExtensionX extension = o as IExtensionX;
				if( extension != null) 
					extension.InitializeCommands(cbar);
			}
			// IgnoreDirty is put back to the value it had before, not simply to false.
			ibar.IgnoreDirty = bIgnoreDirty;
		}

		internal void AttachChart(ChartCore chart)
		{
			// The old chart is kept because removing its gallery sub-commands needs it after
			// m_core has been replaced.
			ChartCore core = m_core;
			m_core = chart;
			if( chart == null ) 
			{
				foreach( object o in All) 
				{
					IExtensionX extension = o as IExtensionX;
					if( extension != null ) 
					{
						extension.Attach(null);
					}
				}
				if( core != null && m_gallerys != null ) 
				{
					foreach( DictionaryEntry obj in m_gallerys)
					{
						ChartBarHelper.RemoveGallerySubCommand(core, (int)obj.Key);
					}
					m_gallerys = null;
				}
			}
			else 
			{
				// When attaching, each extension receives the new chart's display info before
				// Attach runs, and each gallery's pictures are added to that chart.
				foreach( object o in All) 
				{
					IExtensionX extension = o as IExtensionX;
					if( extension != null) 
					{
						DrawingUtils.SetDisplayInfoRecursive(o, chart.m_DisplayInfo);
						extension.Attach(chart);
					}
					IGalleryType galleryType = o as IGalleryType;
					if( galleryType != null ) 
					{
						ChartBarHelper.AddGalleryPictures(chart, galleryType);
					}
				}
			}
		}

		#region IPersistable Members

		/// <summary>
		/// Writing stores Count and then Item0 to ItemN-1, with the indexes formatted in the
		/// persistence culture. Reading mirrors this and registers each item with no parent, so
		/// extensions are filed into buckets but not attached to any container.
		/// </summary>
		void IPersistable.Serialize(bool bWriting, IPersistBase pe)
		{
			int i;
			int n = 0;
			CultureInfo ci = pe.Culture;
			if( bWriting ) 
			{
				n = All.Count;
				pe.Serialize("Count", ref n, 0);
				i = 0;
				foreach( object o in All ) 
				{
					pe.Serialize("Item" + i.ToString(ci), o, null, ObjFlags.Clone);
					++i;
				}
			}
			else 
			{
				pe.Serialize("Count", ref n, 0);
				for( i = 0; i < n; ++i ) 
				{
					object o = pe.Serialize("Item" + i.ToString(ci), (object) null, null, ObjFlags.Clone);
					Register(null, o);
				}
			}
		}
		#endregion

		#region -- Service --
		/// <summary>
		/// Hands back the first stored object whose runtime type equals args.Type exactly, so
		/// subclasses do not match; args is left untouched when nothing matches. The cast requires
		/// e to be a CreateSerializedObjectEventArgs.
		/// </summary>
		internal void OnCreateSerializedObject(object sender, EventArgs e)
		{
			CreateSerializedObjectEventArgs args = (CreateSerializedObjectEventArgs) e;
			foreach( object o in All) 
			{
				if( o.GetType() == args.Type ) 
				{
					args.Object = o;
					break;
				}
			}
		}
		#endregion

		#region -- Extension.Internals --

		/// <summary>
		/// Returns the bound gallery and puts its sub-index in num. If the table is missing or has
		/// no entry, it returns null with num 0, since the Hashtable indexer yields null for absent
		/// keys.
		/// </summary>
		internal IGalleryType FindGalleryByIndex(int n, out int num)
		{
			num = 0;
			if( m_gallerys != null ) 
			{
				GalleryBinding gal = (GalleryBinding)m_gallerys[n];
				if( gal != null ) 
				{
					num = gal.galleryIndex;
					return gal.gallery;
				}
			}
			return null;
		}

		/// <summary>
		/// Reverse lookup by reference. The first binding whose gallery is this instance gives its
		/// key, with the sub-index placed in num; with no match num is 0 and 29485 is returned.
		/// </summary>
		internal int FindGalleryIndex( IGalleryType gallery, out int num)
		{
			num = 0;
			if( m_gallerys != null ) 
			{
				foreach( DictionaryEntry entry in m_gallerys) 
				{
					GalleryBinding e = (GalleryBinding)entry.Value;
					if( e.gallery == gallery ) 
					{
						num = e.galleryIndex;
						return (int)entry.Key;
					}
				}
			}
			return 29485;
		}

		/// <summary>
		/// Adds or replaces an object and returns a gallery number or 0. A gallery whose exact type
		/// is already stored replaces the old instance at the same position and takes over its
		/// bindings; this path returns before any extension handling. A new gallery that is not
		/// also an extension goes straight into bucket 0, because the extension loop below would
		/// add an extension to bucket 0 itself. Extensions are added to every bucket whose type
		/// they implement, then attached to parent, and their commands are initialized while
		/// IgnoreDirty is held.
		/// </summary>
		internal int Register(IContainerX parent, object o)
		{
			IGalleryType gallery = o as IGalleryType;
			IExtensionX extension = o as IExtensionX;
			if( gallery != null ) 
			{
				for( int i = 0; i < m_objectsByType[0].Count; ++i ) 
				{
					object el = m_objectsByType[0][i];
					if( el.GetType() == o.GetType() ) 
					{
						// Registering the same instance again skips the replacement but still
						// refreshes the bindings.
						if( o != el ) 
						{
							m_objectsByType[0][i] = o;
						}

						if( m_gallerys != null ) 
						{
							int index;
							int nNum = FindGalleryIndex( el as IGalleryType, out index );
							// A gallery can take up PatchCount consecutive binding keys starting
							// at nNum, so each key is moved to the new instance. This moves each
							// of those keys that is present in the table.
							int nCount = (int) gallery.GetAttr(0, GalleryAttribute.PatchCount, 0, null);
							for( int j = 0; j < nCount; ++j ) 
							{
								// Example: an old gallery bound at 5 with a PatchCount of 3 means
								// keys 5, 6 and 7 are checked. A missing key is skipped rather
								// than created, and 5 is returned.
								GalleryBinding gal = (GalleryBinding)m_gallerys[nNum + j];
								if( gal != null ) 
									gal.gallery = gallery;
							}
							return nNum;
						}
						return 0;
					}
				}

				if( extension == null ) 
					m_objectsByType[0].Add(gallery);

				if( m_core != null ) 
				{
					ChartBarHelper.AddGalleryPictures(m_core, gallery);
				}
			}
			
			if( extension != null ) 
			{
				ChartBarHelper.EnsureCommandUI();

				int i = 0;
				foreach( Type type in s_types ) 
				{
					if( type.IsInstanceOfType(extension) ) 
					{
						if( m_objectsByType[i] == null ) 
						{
							m_objectsByType[i] = new ArrayList();
						}

						m_objectsByType[i].Add(extension);
					}
					++i;
				}
				if( parent != null ) 
				{
					extension.Attach(parent);

					ICommandBar ibar;
					bool bIgnoreDirty;
					if( m_core.m_oCommandBar != null) 
					{
						ibar = m_core.m_oCommandBar;
						bIgnoreDirty = ibar.IgnoreDirty;
						ibar.IgnoreDirty = true;
						extension.InitializeCommands(m_core.m_oCommandBar);
						ibar.IgnoreDirty = bIgnoreDirty;
					}
				}
			}

			if( m_core != null ) 
			{
				DrawingUtils.SetDisplayInfoRecursive(o, m_core.m_DisplayInfo);
			}
			return 0;
		}

		/// <summary>
		/// Empties every bucket, and all but bucket 0 go back to null. With x1 true it first
		/// detaches everything via AttachChart(null), which also clears m_core, then restores the
		/// saved chart so that later Add calls still use it. With x1 false, objects are dropped
		/// without Attach(null) and gallery sub-commands remain.
		/// </summary>
		internal void ClearAll(bool x1)
		{
			ChartCore holder = m_core;
			if (x1)
			{
				AttachChart(null);
			}
			for( int i = 1; i < m_objectsByType.Length; i++) 
			{
				if( m_objectsByType[i] != null) 
				{
					m_objectsByType[i].Clear();
					m_objectsByType[i] = null;
				}
			}
			m_objectsByType[0].Clear();
			if (x1)
			{
				m_core = holder;
			}
		}
		
		/// <summary>
		/// A mutable pair of a gallery and its sub-index. Register rewrites the gallery field in
		/// place when a gallery instance is replaced.
		/// </summary>
		internal sealed class GalleryBinding 
		{
			internal IGalleryType gallery;
			internal int galleryIndex;

			public GalleryBinding(IGalleryType pGallery, int nGalleryIndex) 
			{
				gallery = pGallery;
				galleryIndex = nGalleryIndex;
			}
		}

		private ArrayList All 
		{
			get
			{
				return m_objectsByType[0];
			}
		}
		#endregion
	}
}
