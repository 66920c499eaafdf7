using System;
using System.Collections;
using System.Reflection;
using System.Drawing;
using System.IO;
using System.Runtime.Serialization;
using System.Globalization;


using SysaVo.ChartFX.Base;


namespace SysaVo.ChartFX
{
	//***************************************************************************
	//  Reader/writer classes that do nothing.

	class SerializationBase
	{
		public SerializationBase(SerializationInfo info, StreamingContext context)
		{
			serializationInfo = info;
			streamingContext = context;
			cultureInfo = CultureInfo.InvariantCulture;
		}

		public PersFlags Flags { get { return persFlags; } set { persFlags = value; } }
		public int FileMask { get { return fileMask; } set { fileMask = value; } }
		public int FileContents { get { return fileMask; } set { fileMask = value; } }
		public int FileVersion { get { return fileVersionNumber; } set { fileVersionNumber = value; } }
		/// <summary>
		/// The setter ignores its value, so culture stays invariant and numbers read back the same
		/// on any machine.
		/// </summary>
		public CultureInfo Culture { get { return cultureInfo; } set { } }
		public EventHandler CreateDelegate { get { return null; } set { } }

		protected SerializationInfo	serializationInfo;
		protected StreamingContext	streamingContext;
		protected PersFlags	persFlags;
		protected int fileMask, fileVersionNumber;
		protected CultureInfo cultureInfo;

		public bool Start(object objMain, string sSignature, PersFlags flagsInit, EventHandler createDelegate)
		{
			return true;
		}

		public void End()
		{
		}

		public bool OpenElement(string name)
		{ return true; }

		public void CloseElement()
		{
		}
	}


	sealed class InfoSerializer : SerializationBase, IPersistBase
	{
		public InfoSerializer(SerializationInfo info, StreamingContext context)
			: base(info, context) { }

		public bool Serialize(string sName, ref bool b, bool bDefault)
		{
			serializationInfo.AddValue(sName, b);
			return true;
		}

		public bool Serialize(string sName, ref int n, int nDefault)
		{
			serializationInfo.AddValue(sName, n);
			return true;
		}

		public bool Serialize(string sName, ref short n, short nDefault)
		{
			serializationInfo.AddValue(sName, n);
			return true;
		}

		public bool Serialize(string sName, ref double d, double dDefault)
		{
			serializationInfo.AddValue(sName, d);
			return true;
		}

		public bool Serialize(string sName, ref float f, float fDefault)
		{
			serializationInfo.AddValue(sName, f);
			return true;
		}

		public bool Serialize(string sName, ref string s, string sDefault)
		{
			serializationInfo.AddValue(sName, s);
			return true;
		}

		public bool Serialize(string sName, ref Color clr, Color clrDefault)
		{
			serializationInfo.AddValue(sName, clr);
			return true;
		}

		public bool Serialize(string sName, ref Image img, ObjFlags flags)
		{
			Serialize(sName, img, "System.Drawing.Image", flags);
			return true;
		}

		public bool Serialize(string sName, ref Color clr)
		{
			return Serialize(sName, ref clr, Color.Empty);
		}

		public bool Serialize(string sName, ref string s)
		{
			return Serialize(sName, ref s, null);
		}
		public bool Serialize(string sName, ref Image img)
		{ return Serialize(sName, ref img, 0); }

		public object SerializeAsFont(string sName, object objFont, ObjFlags flags)
		{
			Serialize(sName, objFont, "System.Drawing.Font", flags);
			return objFont;
		}

		public Enum Serialize(string sName, Enum obj, Enum objDefault)
		{
			serializationInfo.AddValue(sName, obj);
			return obj;
		}

		public Enum ReturnEnum(string s, Enum oldValue, Enum newValue, bool usedefault)
		{
			return oldValue;
		}

		public object Serialize(string sName, object obj, string sType, ObjFlags flags)
		{
			serializationInfo.AddValue(sName, obj);
			return obj;
		}

		public bool CanSerialize(string sName)
		{
			return true;
		}
	}


	sealed class InfoDeserializer : SerializationBase, IPersistBase
	{
		public InfoDeserializer(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			m_assembly = Assembly.GetExecutingAssembly();
		}

		public bool Serialize(string sName, ref bool b, bool bDefault)
		{
			// A missing name throws SerializationException; the default is used and false tells
			// the caller the value was absent.
			try
			{
				b = serializationInfo.GetBoolean(sName);
				return true;
			}
			catch (SerializationException)
			{
				b = bDefault;
				return false;
			}
		}

		public bool Serialize(string sName, ref int n, int nDefault)
		{
			try
			{
				n = serializationInfo.GetInt32(sName);
				return true;
			}
			catch (SerializationException)
			{
				n = nDefault;
				return false;
			}
		}

		public bool Serialize(string sName, ref short n, short nDefault)
		{
			try
			{
				n = serializationInfo.GetInt16(sName);
				return true;
			}
			catch (SerializationException)
			{
				n = nDefault;
				return false;
			}
		}

		public bool Serialize(string sName, ref double d, double dDefault)
		{
			try
			{
				d = serializationInfo.GetDouble(sName);
				return true;
			}
			catch (SerializationException)
			{
				d = dDefault;
				return false;
			}
		}

		public bool Serialize(string sName, ref float f, float fDefault)
		{
			try
			{
				f = serializationInfo.GetSingle(sName);
				return true;
			}
			catch (SerializationException)
			{
				f = fDefault;
				return false;
			}
		}

		public bool Serialize(string sName, ref string s, string sDefault)
		{
			try
			{
				s = serializationInfo.GetString(sName);
				return true;
			}
			catch (SerializationException)
			{
				s = sDefault;
				return false;
			}
		}

		public bool Serialize(string sName, ref Color clr, Color clrDefault)
		{
			try
			{
				// The type comes from the default color, so the stored value must be a Color.
				clr = (Color)serializationInfo.GetValue(sName, clrDefault.GetType());
				return true;
			}
			catch (SerializationException)
			{
				clr = clrDefault;
				return false;
			}
		}

		public bool Serialize(string sName, ref Image img, ObjFlags flags)
		{
			img = (Image)Serialize(sName, img, "System.Drawing.Image", flags);
			return true;
		}

		public bool Serialize(string sName, ref Color clr)
		{
			return Serialize(sName, ref clr, Color.Empty);
		}

		public bool Serialize(string sName, ref string s)
		{
			return Serialize(sName, ref s, null);
		}
		public bool Serialize(string sName, ref Image img)
		{ return Serialize(sName, ref img, 0); }

		public object SerializeAsFont(string sName, object objFont, ObjFlags flags)
		{
			return Serialize(sName, objFont, "System.Drawing.Font", flags);
		}

		public Enum Serialize(string sName, Enum obj, Enum objDefault)
		{
			try
			{
				// obj supplies the enum type, so it must not be null.
				return (Enum)serializationInfo.GetValue(sName, obj.GetType());
			}
			catch (SerializationException)
			{
				return objDefault;
			}
		}

		public object Serialize(string sName, object obj, string sType, ObjFlags flags)
		{
			// Types are looked up only in this assembly under the SysaVo.ChartFX namespace; an
			// unknown name yields null rather than an exception.
			Type type = m_assembly.GetType("SysaVo.ChartFX." + sType);

			if (type == null)
				return null;

			return serializationInfo.GetValue(sName, type);
		}

		public bool CanSerialize(string sName)
		{
			return false;
		}

		Assembly m_assembly;
	}


	//*****************************************************************************
	//  Version 6.

	class BinarySerializerBase
	{
		protected const long EmptyLongId = 0L;
		protected const byte VersionOne = 1;
		protected const byte NoneMarker = 0,
			EmptyMarker = 0,
			SingleMarker = 1,
			PersistMarker = 2,
			TypeMarker = 3;

		protected const byte
			NullCode = 0,
			OneCode = 1,
			TwoCode = 2,
			ThreeCode = 3,
			FourCode = 4,
			FiveCode = 5;

		protected const byte
			ZeroKind = 0,
			OneKind = 1,
			FourKind = 4;

		// stuff to manage object reading
		protected StreamingContext	streamingContext;
		protected PersFlags	persFlags;
		protected int fileMask, fileVersionNumber;
		protected CultureInfo cultureInfo;

		// delegate to call whenever an object is created
		protected EventHandler createDelegate;

		public PersFlags Flags { get { return persFlags; } set { persFlags = value; } }
		public int FileContents { get { return fileMask; } set { fileMask = value; } }
		public int FileMask { get { return fileMask; } set { fileMask = value; } }
		public int FileVersion { get { return fileVersionNumber; } set { fileVersionNumber = value; } }
		public CultureInfo Culture { get { return cultureInfo; } set { } }
		public EventHandler CreateDelegate
		{
			get { return createDelegate; }
			set { createDelegate = value; }
		}

		// Returns the .NET system type for the given type code.
		protected Type GetTypeFromCode( TypeCode tc )
		{
			switch (tc)
			{
			case TypeCode.Boolean:
				return typeof(bool);
			case TypeCode.Byte:
				return typeof(byte);
			case TypeCode.Char:
				return typeof(char);
			case TypeCode.DateTime:
				return typeof(DateTime);
			case TypeCode.Decimal:
				return typeof(decimal);
			case TypeCode.Double:
				return typeof(double);
			case TypeCode.Int16:
				return typeof(short);
			case TypeCode.Int32:
				return typeof(int);
			case TypeCode.Int64:
				return typeof(long);
			default:
				return null;
			}
		} // end GetTypeFromCode


		// Returns the name under which the given assembly is written.
		protected string GetAssemblyName( Assembly assembly )
		{
			return ChartHelpers.GetAssemblyDisplayName(assembly,
				(persFlags & PersFlags.NotVersioned) != 0);
		}


		public bool OpenElement(string name)
		{
			// this is a no-op for now
			return true;
		}


		public void CloseElement()
		{
		}
	}


	//*****************************************************************************
	//  Chart version 6 writer.

	sealed class BinaryPersister : BinarySerializerBase, IPersistBase
	{
		// The writer object.
		private BinaryWriter bw;

		// The ID generator.
		private ObjectIDGenerator idGen;

		// knowledge of the ChartFX current assembly version
		private Assembly builtinAssembly;

		// The constructor.

		public BinaryPersister(Stream stream)
		{
			bw = new BinaryWriter(stream);

			// create an object ID generator
			idGen = new ObjectIDGenerator();

			// Assembly names are always written without version, so files load across assembly
			// versions.
			persFlags |= PersFlags.NotVersioned;
		} // end constructor



		//*************************************************************************
		// Do the IPersistBase methods.


		// Writes the given value to the stream.

		public bool Serialize(string sName, ref bool b, bool bDefault)
		{
			bw.Write(b);
			return true;
		} // end Serialize

		public bool Serialize(string sName, ref int n, int nDefault)
		{
			bw.Write(n);
			return true;
		} // end Serialize

		public bool Serialize(string sName, ref short n, short nDefault)
		{
			bw.Write(n);
			return true;
		} // end Serialize

		public bool Serialize(string sName, ref double d, double dDefault)
		{
			bw.Write(d);
			return true;
		} // end Serialize

		public bool Serialize(string sName, ref float f, float fDefault)
		{
			bw.Write(f);
			return true;
		} // end Serialize

		public bool Serialize(string sName, ref string s, string sDefault)
		{
			// A one-byte marker precedes the string so a null reads back as null rather than as an
			// empty string.
			byte hasValue = s != null ? SingleMarker : EmptyMarker;

			bw.Write(hasValue);
			if (s != null)
			{
				bw.Write(s);
			}

			return true;
		} // end Serialize


		public bool Serialize(string sName, ref Color clr, Color clrDefault)
		{
			// Empty colors are stored as -2, system colors as their known
			// color value, and other colors as -1 followed by ARGB bytes.

			bw.Write(OneCode);
			bw.Write(OneKind);
			if (clr.IsEmpty)
				bw.Write((short)-2);
			else if (clr.IsSystemColor)
				bw.Write((short)clr.ToKnownColor());
			else
			{
				bw.Write((short)-1);
				// write it as ARGB in order most significant to least significant
				bw.Write(clr.A);
				bw.Write(clr.R);
				bw.Write(clr.G);
				bw.Write(clr.B);
			}

			return true;
		} // end Serialize


		public bool Serialize(string sName, ref Image img, ObjFlags flags)
		{
			// The image is written as a 32-bit length and the encoded bytes; a length of 0 means
			// no image.
			if (img != null)
			{
				MemoryStream currentImage = new MemoryStream();
				// Try to save the image with its current format.  Images created
			    // using HBITMAP and the FromHBitmap method cause an exception,
			    // in which case the image is saved as PNG.
				try
				{
					img.Save(currentImage, img.RawFormat);
				}
				catch (ArgumentException)
				{
					img.Save(currentImage, System.Drawing.Imaging.ImageFormat.Png);
				}
				catch (System.Runtime.InteropServices.COMException)
				{
					img.Save(currentImage, System.Drawing.Imaging.ImageFormat.Png);
				}
				byte[] buffer = currentImage.ToArray();
				bw.Write(buffer.Length);
				bw.Write(buffer);
			}
			else
			{
				bw.Write((int)0);
			}
			return true;
		} // end Serialize


		public bool Serialize(string sName, ref Color clr)
		{
			return Serialize(sName, ref clr, Color.Empty);
		} // end Serialize


		public bool Serialize(string sName, ref string s)
		{
			return Serialize(sName, ref s, null);
		} // end Serialize


		public bool Serialize(string sName, ref Image img)
		{
			return Serialize(sName, ref img, 0);
		} // end Serialize

		public object SerializeAsFont(string sName, object objFont, ObjFlags flags)
		{
			// A font repeated in the same stream writes only its object id; the first time, a
			// version number 1, name, size in points and style follow.
			if( identifyObject(objFont))
			{
				FontStyle fs;
				Font font = (Font)objFont;
				string name = font.Name;
				int version = 1;
				float size = font.SizeInPoints;

				fs = font.Style;
				Serialize(sName, ref version, 1);
				Serialize(sName, ref name, null);
				Serialize(sName, ref size, 8.0F);
				Serialize(sName, fs, FontStyle.Regular);
			}

			return objFont;
		} // end Serialize


		public Enum Serialize(string sName, Enum obj, Enum objDefault)
		{
			// convert the value to an Int32 and write it out
			bw.Write(Convert.ToInt32(obj, cultureInfo));

			return obj;
		} // end Serialize


		public object Serialize(string sName, object obj, string sType, ObjFlags flags)
		{
			if( identifyObject(obj))
			{
				// A given type name marks the object as Expanded, so its type is later written
				// without assembly or names.
				if (sType != null)
					flags |= ObjFlags.Expanded;
				writeInternals(sName, obj, flags);
			}

			return obj;
		} // end Serialize



		//*************************************************************************
		// Do the IPersistBase methods


		// Writes the header information to the file.  First the signature string is
		// written, followed by a reserved word and a reserved integer, then the
		// assembly name and the namespace of the main object.

		public bool Start(object objMain, string sSignature, PersFlags flagsInit, EventHandler createDelegate)
		{
			ushort reservedWord = 0;
			int reservedInt = 0;

			// write out the signature string
			bw.Write(sSignature.ToCharArray());
			// reserve two bytes
			bw.Write(reservedWord);
			// reserved for future use
			bw.Write(reservedInt);
			// write out the ChartFX version that the chart was written in
			builtinAssembly = objMain.GetType().Assembly;
			bw.Write(GetAssemblyName(builtinAssembly));
			// write out the namespace
			bw.Write(objMain.GetType().Namespace);

			return true;
		} // end Start


		public void End()
		{
		} // end End


		public bool CanSerialize(string sName)
		{
			return true;
		} // end CanSerialize



		//*************************************************************************
		// General Writing Methods


		//  Generates the next ID and writes it to the stream.  The return
		//  value indicates whether the object is one that needs to be written out
		//  completely or if it has been written out earlier.

		private bool identifyObject(object o)
		{
			// Null is written as id 0; ObjectIDGenerator ids start at 1, so 0 never clashes with a
			// real object.
			if (o == null)
			{
				bw.Write((long)0);
				return false;
			}

			bool firstSighting;
			// A repeated object writes only its id, so shared references and cycles are stored
			// once.
			long objectId = idGen.GetId(o, out firstSighting);
			bw.Write(objectId);
			return firstSighting;
		} // end identifyObject


		// Writes the full type name of a previously identified type.  Also writes
		// the assembly name if it has been given.

		private bool identifyType(Type t, out long typeObjectId, ObjFlags flags)
		{
			bool firstSighting;
			long assemblyObjectId;
			bool secondSighting;

			typeObjectId = idGen.GetId(t, out firstSighting);
			// should never be 0
			bw.Write(typeObjectId);

			// A zero id only comes from a null type; in that case no flag or names follow in the
			// stream.
			if (typeObjectId == 0)
				// type is null, no names are necessary
				return true;

			// Expanded objects get only the id and this flag; their assembly and names are never
			// written, so the reader must already know the type.
			bool exactTypeSpecified = ((flags & ObjFlags.Expanded) == 0);
			bw.Write(exactTypeSpecified);

			if (firstSighting)
			{
				if (exactTypeSpecified)
				{
					// write the assembly name
					// write the eight bytes for this ID
					Assembly assem = t.Assembly;
					assemblyObjectId = idGen.GetId(assem, out secondSighting);
					bw.Write(assemblyObjectId);
					// only write the assembly name a new
					if (secondSighting)
					{
						// write an empty string for our internal assembly,
						// or the actual string otherwise
						if (assem == this.builtinAssembly)
						{
							bw.Write(String.Empty);
						}
						else
						{
							bw.Write(GetAssemblyName(assem));
						}
					}

					// full type name
					string ns = t.Namespace;
					// The name is split into namespace and remainder; for "A.B.C", ns "A.B" is
					// written, then ".C" including the leading dot.
					string name = t.FullName.Substring(ns.Length);
					bw.Write(ns);
					bw.Write(name);
				}
			}

			return firstSighting;
		}// end identifyType


		// Writes the type information of the given type.

		private bool identifyType(Type objType)
		{
			long ignoredId;
			return identifyType(objType, out ignoredId, 0);
		}

		// Saves the type information for the array of enumerated items.

		private void writeCollectionHeader(Type objType, object o)
		{
			System.Collections.IEnumerable enumeratedObj
				= o as System.Collections.IEnumerable;
			IListPersist listPersist = o as IListPersist;

			// write the enumerator type
			if (enumeratedObj != null)
			{
				Type type = objType;
				PropertyInfo indexer = type.GetProperty("Item",
						new Type[] { typeof(int) } );
				Type itemType;
				TypeCode itemTypeCode;

				if (indexer != null)
				{
					itemType = indexer.PropertyType;
					itemTypeCode = Type.GetTypeCode(itemType);
				}
				else
				{
					itemType = null; // just to clear it out.
					// no indexing property
				    itemTypeCode = TypeCode.Object;
				    // we can't tell the type of the collection, so pick one arbitrarily.
				}
				// The item type code is written even when there is no int indexer, where Object is
				// used and every item goes through the object path.
				bw.Write((short)itemTypeCode);

				int index = 0;
				// write the objects
				foreach(object item in enumeratedObj)
				{
					// Each item is preceded by 1, and a single 0 ends the list, so the count is
					// never written.
					bw.Write((byte)0x01); // more values to come.

					object obj = item;
					int[] paths;
					if (listPersist != null)
					{
						// IListPersist may replace the item and supply an index path, which is
						// written before the item itself.
						listPersist.EnumaratedItemToIndex(item, out paths, out obj);
						if (paths != null)
							Serialize(null, paths, null, ObjFlags.PathList);
					}

					if (itemTypeCode == TypeCode.Object)
						Serialize( index.ToString( cultureInfo ),
							obj, null, ObjFlags.None);
					else
						identifyVariable(obj, itemType, null, false);

					++index;
				}

				// close the list object next time around.
				bw.Write((byte)0x00);
			}
		}


		// Writes the type information of a one-dimensional array, followed by
		// the number of items and the items themselves.  Int32 and Double
		// arrays are written directly.

		private void writeArrayTypeInformation(Type type, object o)
		{
			TypeCode itemTypeCode;  // must occur before it is used
			Type itemType;

			// For an element type of Object, the element type's identity follows the code.
			bool hasElement = type.HasElementType;
			bw.Write(hasElement);
			if (hasElement)
			{
				// Need to know array element type before version info.
				itemType = type.GetElementType();
				itemTypeCode = Type.GetTypeCode( itemType );
				bw.Write((short)itemTypeCode);

				if (itemTypeCode == TypeCode.Object)
				{
					identifyType(itemType);
				}
			}
			else
			{
				itemType = null;
				itemTypeCode = TypeCode.Object;
			}

			// Only one-dimensional arrays are supported; the written 1 is the rank, followed by
			// the length of dimension 0.
			int fixedDimension = 1;
			bw.Write(fixedDimension);

			// Write number of itemTypeCode's in collection.
			Array arrayO = (Array)o;
			fixedDimension = arrayO.GetLength(0);
			bw.Write(fixedDimension);

			// Write elements.
			int idx;
			switch (itemTypeCode)
			{
			// Int32 and Double elements are written raw with no per-item type code; other elements
			// each carry a type code because hasElement is passed on.
			case TypeCode.Int32:
				int[] intO = (int[])o;
				for(idx=0;idx<fixedDimension;++idx)
				{
					bw.Write(intO[idx]);
				}
				break;

			case TypeCode.Double:
				double[] dblO = (double[])o;
				for(idx=0;idx<fixedDimension;++idx)
				{
					bw.Write(dblO[idx]);
				}
				break;
			default:
				// 1-Dimensional array.
				foreach (object item in arrayO)
				{
					identifyVariable(item, itemType == typeof(object) ? null : itemType, null, hasElement);
				}
				break;
			}
		} // end writeArrayTypeInformation



		//*************************************************************************
		// Method to write out objects


		// Writes an object that has already been identified.  Collections get
		// their type information and items written first, path lists are written
		// as arrays, and IPersistable objects are asked to serialize themselves
		// using this object as the IPersistBase parameter.  Other objects are
		// marked as not written.

		private void writeInternals(string sName, object o, ObjFlags flags)
		{
			long typeObjectId;
			bool needsWrite = false;
			Type type = o.GetType();

			// Collections get marker 2, their type and all items before the IPersistable check, so
			// a collection that is also IPersistable writes its items first and then its own
			// fields.
			if ((flags & ObjFlags.Collection) != 0)
			{
				// always write the type info
				bw.Write(TwoCode);
				identifyType(type, out typeObjectId, flags);
				needsWrite = true;
				writeCollectionHeader(type, o);
			}

			// Path lists are written as arrays only and never fall through to the IPersistable or
			// collection markers.
			if ((flags & ObjFlags.PathList) != 0)
			{
				bw.Write(FourCode);
				writeArrayTypeInformation(type, o);

				return;
			}

			IPersistable p1 = o as IPersistable;

			if (p1 != null)
			{
				bw.Write(NullCode);
				// write the type information if it wasn't done above
				if (!needsWrite)
					identifyType(type, out typeObjectId, flags);
				// object is responsible for calling the appropriate serialization
				// methods in the writer passed in

				p1.Serialize(true, this);
				return;
			}

			// Marker 3 means a collection with no state of its own beyond the items already
			// written.
			if ((flags & ObjFlags.Collection) != 0)
			{
				// The type info was written...
				bw.Write(ThreeCode);
				return;
			}

			// Marker 5 means the object's contents are not stored at all.
			bw.Write(FiveCode);
		} // end


		// Writes the type code (for array elements) and the value.  Objects are
		// marked by kind: enums, colors, points, other value types, arrays and
		// general objects.

		private void identifyVariable(
			object obj, Type type, string name, bool elementType)
		{
			TypeCode tc;

			if (obj == null)
				tc = TypeCode.Empty;
			else
			{
				if (type == null)
					type = obj.GetType();
				tc = Type.GetTypeCode(type);
		    }

			// Element type codes are written only inside arrays, where each item may be of a
			// different kind.
			if (elementType)
		        bw.Write((short)tc);

			if (tc == TypeCode.Object)
			{
				// An enum writes marker 0, its type, then its value as the underlying integer
				// type.
				if (type.IsEnum)
				{
					bw.Write(NullCode);

					// Lookup preregistered or write staged assembly/type.
					identifyType(type);

					identifyVariable(obj, Enum.GetUnderlyingType(type),
						name, elementType);
					return;
				}

				if (type.IsValueType)
				{
					// A Color is written with marker 1 twice in a row, since Serialize(Color)
					// writes its own 1 before the kind byte.
					if (obj is Color)
					{
						Color c = (Color)obj;

						// This is a color.  Serialize it as a color.
						bw.Write(OneCode);
						Serialize(name, ref c, Color.Empty);
						return;
					}

					if (obj is Point)
					{
						Point p = (Point)obj;
						bw.Write(FourCode);
						bw.Write(p.X);
						bw.Write(p.Y);
						return;
					}

					// Serialize non-primitive value type.
					bw.Write(OneCode);
					writeInternals(name, obj, 0);
					return;
				}

				if (type.IsArray)
				{
					// 1-dimentional array of like-typed objects.
					bw.Write(ThreeCode);
					writeArrayTypeInformation(type, obj);
					return;
				}

				// General case.
				bw.Write(TwoCode);
				Serialize(name, obj, null, 0);
				return;
			}

		    switch (tc)
		    {
		    case TypeCode.Boolean:
				bw.Write((bool)obj);
		        break;

		    case TypeCode.Byte:
				bw.Write((byte)obj);
		        break;

		    case TypeCode.Char:
				bw.Write((char)obj);
		        break;

		    case TypeCode.DateTime:
				DateTime date = (DateTime)obj;

				// DateTime is written as an OLE Automation date value rather than as ticks.
				bw.Write(DrawingUtils.ToOADateValue(date));
		        break;

		    case TypeCode.Decimal:
				bw.Write((decimal)obj);
		        break;

		    case TypeCode.Double:
				bw.Write((double)obj);
		        break;

		    case TypeCode.Int16:
				bw.Write((short)obj);
		        break;

		    case TypeCode.Int32:
				bw.Write((int)obj);
		        break;

		    case TypeCode.Int64:
				bw.Write((long)obj);
		        break;

		    case TypeCode.SByte:
				bw.Write((sbyte)obj);
		        break;

		    case TypeCode.Single:
				bw.Write((float)obj);
		        break;

		    case TypeCode.String:
				bw.Write((string)obj);
		        break;

		    case TypeCode.UInt16:
				bw.Write((ushort)obj);
		        break;

		    case TypeCode.UInt32:
				bw.Write((uint)obj);
		        break;

			case TypeCode.UInt64:
				bw.Write((ulong)obj);
				break;

			// Other type codes, including Empty for null, write nothing after any element type
			// code.
			default:
				break;
			}
		}
	} // end class
}
