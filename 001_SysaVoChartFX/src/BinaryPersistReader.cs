/*
 * Rebuilds an object graph from a binary stream by reading values in exactly the order they were
 * written, since the stream carries no names or defaults. Start must run first: it checks the
 * signature, reads a version word and an Int32, and records the file's assembly and namespace,
 * switching to a compatible reader for older files. Objects, fonts, types and assemblies are
 * preceded by an Int64 id kept in one ObjectManager, so an id seen again returns the instance
 * already read, and id 0 means null. ReadObject and ReadValue branch on leading kind and type-code
 * bytes to decide which nested reader consumes the bytes that follow.
 */
using System;
using System.Runtime.Serialization;
using System.IO;
using System.Reflection;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Internet;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Borders;
using SysaVo.ChartFX.GalleryObj;

namespace SysaVo.ChartFX
{
    /// <summary>
    /// Process binary persistence
    /// </summary>
    internal sealed class BinaryPersistReader : BinarySerializerBase, IPersistBase
    {
        /// <summary>
        /// Start replaces this with a CompatBinaryReader over the same stream for version-1 files,
        /// so every read after the header goes through that replacement.
        /// </summary>
        private BinaryReader reader;
        /// <summary>
        /// Maps stream ids to objects, fonts, types and assemblies already read; a repeated id
        /// resolves to the same instance instead of reading a new body.
        /// </summary>
        private ObjectManager objectManager;
        /// <summary>
        /// Assembly and namespace names stored in the file header; ReadType compares type records
        /// against them to map stored types onto the loaded assembly.
        /// </summary>
        private String sFileAssembly;
        private String sNamespace;
        private String sFileNamespace;
        private Assembly assemblyMain;
        /// <summary>
        /// True only when the version's low byte is 1 and its high byte is 0; ReadType then tries a
        /// fixed list of fallback assemblies when a type is not found.
        /// </summary>
        private bool bSearchAssemblies;
        //
        public BinaryPersistReader(Stream stream)
        {
            reader = new BinaryReader(stream);
            objectManager = new ObjectManager(null, streamingContext);
        }
        #region IPersistBase Members
        /// <summary>
        /// Name and default are ignored and the result is always true; the bytes at the current
        /// position are read, so calls must follow the write order exactly.
        /// </summary>
        public bool Serialize(string sName, ref bool b, bool bDefault)
        {
            b = reader.ReadBoolean();
            return true;
        }
        public bool Serialize(string sName, ref int n, int nDefault)
        {
            n = reader.ReadInt32();
            return true;
        }
        public bool Serialize(string sName, ref short n, short nDefault)
        {
            n = reader.ReadInt16();
            return true;
        }
        public bool Serialize(string sName, ref double d, double dDefault)
        {
            d = reader.ReadDouble();
            return true;
        }
        public bool Serialize(string sName, ref float f, float fDefault)
        {
            f = reader.ReadSingle();
            return true;
        }
        /// <summary>
        /// A presence byte comes before the text: 0 yields null and any other value is followed by
        /// a length-prefixed string, which keeps null distinct from an empty string.
        /// </summary>
        public bool Serialize(string sName, ref String s, String sDefault)
        {
            byte bHasValue = reader.ReadByte();
            if (bHasValue == 0)
                s = null;
            else
                s = reader.ReadString();
            return true;
        }
        public bool Serialize(string sName, ref Color clr, Color clrDefault)
        {
            // The colour is read as a kind-tagged value with id 0, so it is never registered; the
            // unboxing cast throws if ReadObject yields null or a non-Color.
            clr = (Color)ReadObject(sName, clr, "A", ObjFlags.None, 0L);
            return true;
        }
        /// <summary>
        /// Layout is an Int32 byte count and then the raw image bytes; the current image is
        /// disposed first, so a count of 0 leaves img null.
        /// </summary>
        public bool Serialize(string sName, ref Image img, ObjFlags flags)
        {
            int nSize = reader.ReadInt32();
            if (img != null)
            {
                img.Dispose();
                img = null;
            }
            if (nSize != 0)
            {
                byte[] data = new byte[nSize];
                reader.Read(data, 0, nSize);
                // The MemoryStream stays open because an Image made from a stream needs that
                // stream for as long as the image exists.
                MemoryStream stream = new MemoryStream(data);
                img = System.Drawing.Image.FromStream(stream);
            }
            return true;
        }

        // auxiliary methods
        public bool Serialize(string sName, ref Color clr)
        {
            return Serialize(sName, ref clr, Color.Empty);
        }
        public bool Serialize(string sName, ref String s)
        {
            return Serialize(sName, ref s, null);
        }
        public bool Serialize(string sName, ref Image img)
        {
            return Serialize(sName, ref img, ObjFlags.None);
        }

        /// <summary>
        /// A reference id comes first: id 0 returns null and an id already seen returns the cached
        /// font without reading further. Otherwise the layout is a name count, each name, the size
        /// and the style; only the first name is used, so a count of 0 makes names[0] throw.
        /// </summary>
        public object SerializeAsFont(string sName, object objFont, ObjFlags flags)
        {
            bool bNew;
            long nId;
            object objCached = ReadReference(out bNew, out nId);
            if (!bNew)
                return objCached;
            int nNames = 0;
            float fSize = 8.0f;
            FontStyle fontStyle = FontStyle.Regular;
            Serialize(sName, ref nNames, 1);
            string[] names = new string[nNames];
            for (int i = 0; i < nNames; i++)
            {
                string s = null;
                Serialize(sName, ref s, null);
                names[i] = s;
            }
            Serialize(sName, ref fSize, 8.0f);
            // The style goes through the enum overload, so it is stored as a UInt32.
            fontStyle = (FontStyle)Serialize(sName, fontStyle, FontStyle.Regular);
            Font font = new Font(names[0], fSize, fontStyle, GraphicsUnit.Point);
            // Registering under the id read above lets later references to that id return this
            // same font.
            objectManager.RegisterObject(font, nId);
            return font;
        }

        /// <summary>
        /// Enums are always stored as a UInt32 whatever their underlying type; obj only supplies
        /// the enum type, so it must not be null.
        /// </summary>
        public Enum Serialize(string sName, Enum obj, Enum objDefault)
        {
            uint nValue = reader.ReadUInt32();
            return (Enum)Enum.ToObject(obj.GetType(), nValue);
        }
        /// <summary>
        /// The reference id is read first; only an id not seen before leads on to a full object
        /// body, and a caller-supplied type name adds TypeKnown to the flags.
        /// </summary>
        public object Serialize(string sName, object obj, string sType, ObjFlags flags)
        {
            bool bNew;
            long nId;
            object objCached = ReadReference(out bNew, out nId);
            if (!bNew)
                return objCached;
            if (sType != null)
                flags |= ObjFlags.TypeKnown;
            return ReadObject(sName, obj, sType, flags, nId);
        }

        /// <summary>
        /// Characters are compared one at a time and the first mismatch returns false with the
        /// signature already consumed. The low byte of the version selects the format: 0x0001 gives
        /// compatible mode with assembly search, 0x0101 gives compatible mode without search, and
        /// 0x0002 gives neither. The Int32 after the version is skipped.
        /// </summary>
        public bool Start(object objMain, string sSignature, PersFlags flagsInit, EventHandler createDelegate)
        {
            this.createDelegate = createDelegate;
            int nLength = sSignature.Length;
            char[] signature = reader.ReadChars(nLength);
            for (int i = 0; i < nLength; i++)
            {
                if (signature[i] != sSignature[i])
                    return false;
            }
            assemblyMain = objMain.GetType().Assembly;
            sNamespace = objMain.GetType().Namespace;
            ushort nVersion = reader.ReadUInt16();
            reader.ReadInt32();
            if ((nVersion & 0xFF) == 1)
            {
                // The reader is swapped before the two header strings are read, so those strings
                // are already decoded by the compatible reader.
                reader = new CompatBinaryReader(reader.BaseStream);
                persFlags |= PersFlags.Compatible;
                bSearchAssemblies = (nVersion & 0xFF00) == 0;
            }
            else
            {
                bSearchAssemblies = false;
            }
            sFileAssembly = reader.ReadString();
            sFileNamespace = reader.ReadString();
            return true;
        }

        public void End()
        { }

        /// <summary>
        /// The binary stream has no names to look up, so no entry can be probed ahead of reading
        /// it.
        /// </summary>
        public bool CanSerialize(string sName)
        {
            return false;
        }
        #endregion

        /// <summary>
        /// There are three outcomes: id 0 gives null with bNew false; a known id gives the cached
        /// object with bNew false; an unknown id gives null with bNew true, and the caller must
        /// then read the body and register it under nId.
        /// </summary>
        private object ReadReference(out bool bNew, out long nId)
        {
            nId = reader.ReadInt64();
            if (nId == 0L)
            {
                bNew = false;
                return null;
            }
            object obj = objectManager.GetObject(nId);
            if (obj != null)
            {
                bNew = false;
                return obj;
            }
            bNew = true;
            return null;
        }

        /// <summary>
        /// Applies only with ServerToWinForms set and a namespace that starts with "SysaVo.ChartFX"
        /// and ends with ".Server"; for example "SysaVo.ChartFX.Server" becomes
        /// "SysaVo.ChartFX.WinForms". Replace changes every occurrence of ".Server" in the string.
        /// </summary>
        private string ConvertServerNamespace(string sTypeNamespace)
        {
            if ((persFlags & PersFlags.ServerToWinForms) != 0 && sTypeNamespace.StartsWith("SysaVo.ChartFX") && sTypeNamespace.EndsWith(".Server"))
                sTypeNamespace = sTypeNamespace.Replace(".Server", ".WinForms");
            return sTypeNamespace;
        }

        /// <summary>
        /// Record layout is an Int64 type id (0 gives null) and a bool for assembly info, which is
        /// read even when the type is cached. For a new type with that bool set, it continues with
        /// an assembly id, the assembly name when that id is new, the namespace and the class name.
        /// bNew ends false only for a cached type.
        /// </summary>
        private Type ReadType(object obj, string sTypeName, out bool bNew, out long nId)
        {
            bNew = true;
            nId = reader.ReadInt64();
            if (nId == 0L)
                return null;
            Type type = (Type)objectManager.GetObject(nId);
            bool bHasAssembly = reader.ReadBoolean();
            if (type == null)
            {
                if (bHasAssembly)
                {
                    long nAssemblyId = reader.ReadInt64();
                    Assembly assembly = (Assembly)objectManager.GetObject(nAssemblyId);
                    if (assembly == null)
                    {
                        string sAssembly = reader.ReadString();
                        // An empty name, or the name the header recorded, maps to the assembly of
                        // the object passed to Start.
                        if (sAssembly.Length == 0 || sAssembly == sFileAssembly)
                        {
                            assembly = assemblyMain;
                        }
                        else
                        {
                            assembly = ReflectionHelper.ResolveAssembly(sAssembly, persFlags, assemblyMain);
                            if (assembly == null)
                                return null;
                        }
                        objectManager.RegisterObject(assembly, nAssemblyId);
                    }
                    string sTypeNamespace = reader.ReadString();
                    string sClassName = reader.ReadString();
                    // For main-assembly types outside the two Borders namespaces, the file's
                    // namespace text is replaced by the current one. Border types are redirected
                    // to ImageBorder's assembly, and their namespace goes through the
                    // server-to-WinForms conversion.
                    if (assembly == assemblyMain && !sTypeNamespace.StartsWith("SysaVo.ChartFX.Borders") && !sTypeNamespace.StartsWith("SysaVo.ChartFX.Internet.Borders"))
                    {
                        sTypeNamespace = sTypeNamespace.Replace(sFileNamespace, sNamespace);
                    }
                    else
                    {
                        if (assembly == assemblyMain)
                            assembly = typeof(ImageBorder).Assembly;
                        sTypeNamespace = ConvertServerNamespace(sTypeNamespace);
                    }
                    if (!bSearchAssemblies)
                    {
                        // No separator is inserted between namespace and class name, so the stored
                        // strings must carry it themselves.
                        string sFullName = sTypeNamespace + sClassName;
                        type = assembly.GetType(sFullName);
                        if (type == null)
                        {
                            // Falls back first to the type of the object being filled; only when
                            // there is none does it scan every type in the assembly for an exact
                            // full-name match.
                            if (obj != null)
                            {
                                type = obj.GetType();
                            }
                            else
                            {
                                foreach (Type typeCandidate in assembly.GetTypes())
                                {
                                    if (typeCandidate.FullName == sFullName)
                                    {
                                        type = typeCandidate;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        // The file's assembly is tried first, then each candidate's assembly with
                        // that candidate's namespace in turn, so at most four lookups are made
                        // before the loop stops.
                        Type[] candidates = new Type[] { typeof(Bar), typeof(IGalleryType), typeof(ImageBorder) };
                        int nCandidate = 0;
                        while (true)
                        {
                            type = assembly.GetType(sTypeNamespace + sClassName);
                            if (nCandidate >= candidates.Length || type != null)
                                break;
                            assembly = candidates[nCandidate].Assembly;
                            sTypeNamespace = candidates[nCandidate].Namespace;
                            nCandidate++;
                        }
                        // If every candidate lookup fails, the type of the object being filled is
                        // used when there is one.
                        if (type == null && obj != null)
                            type = obj.GetType();
                    }
                }
                else if (obj != null)
                {
                    type = obj.GetType();
                }
                else
                {
                    // Without assembly info or an object, the caller's type name is looked up in
                    // the main assembly under the namespace of the object passed to Start.
                    type = assemblyMain.GetType(sNamespace + "." + sTypeName);
                }
                // Registered under the record's id, so later records carrying the same id read
                // only the id and the bool.
                objectManager.RegisterObject(type, nId);
                bNew = true;
            }
            else
            {
                bNew = false;
            }
            return type;
        }

        private Type ReadType()
        {
            bool bNew;
            long nId;
            return ReadType(null, null, out bNew, out nId);
        }

        /// <summary>
        /// An Int16 type code for the items comes first, and the target is cleared. An IListPersist
        /// that reports null indexes is treated like a plain collection. Each item follows a
        /// nonzero continuation byte; index-based lists read an int array of indexes before the
        /// value, and a zero byte ends the list.
        /// </summary>
        private void ReadListItems(object list)
        {
            TypeCode typeCode = (TypeCode)reader.ReadInt16();
            int[] indexes;
            object value;
            IListPersist listPersist = list as IListPersist;
            if (listPersist != null)
            {
                listPersist.EnumaratedItemToIndex(null, out indexes, out value);
                listPersist.Clear();
                if (indexes == null)
                    listPersist = null;
            }
            else
            {
                indexes = null;
                ReflectionHelper.ClearCollection(list);
            }
            while (reader.ReadByte() != 0)
            {
                // Indexes are read only for index-based lists, before each value.
                if (listPersist != null)
                    indexes = (int[])Serialize(null, null, null, ObjFlags.Array);
                if (typeCode != TypeCode.Object)
                    value = ReadValue(null, null, typeCode, false);
                else
                    value = Serialize(null, null, null, ObjFlags.None);
                if (listPersist != null)
                    listPersist.AddNewItem(indexes, value);
                else
                    ReflectionHelper.AddToCollection(list, value);
            }
        }

        /// <summary>
        /// A bool says whether an element type is stored. If set, an Int16 type code follows, and
        /// code Object is followed by a full type record. Next comes an ignored Int32 and then the
        /// length. Int32 and Double elements are read raw; any other element carries its own type
        /// code, and with ReuseItems the existing element at the same index is handed to ReadValue
        /// to be filled in place.
        /// </summary>
        private object ReadArray(Array array, ObjFlags flags)
        {
            bool bTyped = reader.ReadBoolean();
            Type typeItem;
            TypeCode typeCode;
            if (bTyped)
            {
                typeCode = (TypeCode)reader.ReadInt16();
                if (typeCode == TypeCode.Object)
                {
                    typeItem = ReadType();
                    typeCode = Type.GetTypeCode(typeItem);
                }
                else
                {
                    typeItem = GetTypeFromCode(typeCode);
                }
            }
            else
            {
                typeItem = null;
                typeCode = TypeCode.Object;
            }
            reader.ReadInt32();
            int nLength = reader.ReadInt32();
            Array result = Array.CreateInstance(typeItem, nLength);
            switch (typeCode)
            {
                case TypeCode.Int32:
                    int[] ints = (int[])result;
                    for (int i = 0; i < nLength; i++)
                        ints[i] = reader.ReadInt32();
                    break;
                case TypeCode.Double:
                    double[] doubles = (double[])result;
                    for (int i = 0; i < nLength; i++)
                        doubles[i] = reader.ReadDouble();
                    break;
                default:
                    for (int i = 0; i < nLength; i++)
                    {
                        object item = null;
                        if ((flags & ObjFlags.ReuseItems) != 0 && array != null && i < array.Length)
                            item = array.GetValue(i);
                        result.SetValue(ReadValue(item, null, TypeCode.Empty, true), i);
                    }
                    break;
            }
            return result;
        }

        /// <summary>
        /// An Int16 selects the form: -2 gives Empty; -1 is followed by A, R, G, B bytes, e.g.
        /// 255,255,0,0 gives opaque red and any alpha of 0 gives Transparent; any other value is
        /// cast to KnownColor.
        /// </summary>
        private Color ReadColor()
        {
            short nColor = reader.ReadInt16();
            switch (nColor)
            {
                case -2:
                    return Color.Empty;
                case -1:
                    byte a = reader.ReadByte();
                    byte r = reader.ReadByte();
                    byte g = reader.ReadByte();
                    byte b = reader.ReadByte();
                    if (a != 0)
                        return Color.FromArgb(a, r, g, b);
                    return Color.Transparent;
                default:
                    return Color.FromKnownColor((KnownColor)nColor);
            }
        }

        private Point ReadPoint()
        {
            int x = reader.ReadInt32();
            int y = reader.ReadInt32();
            return new Point(x, y);
        }

        /// <summary>
        /// The kind byte selects the form: 5 keeps obj unchanged, 1 is an inline Color (subtype 1)
        /// or Point (subtype 4), and 4 is an array. Any other kind is followed by a type record and
        /// a body. Kind 2 first reads list items and then a second kind byte; after that, 0 runs
        /// IPersistable and 2 adds a further run of items.
        /// </summary>
        private object ReadObject(string sName, object obj, string sType, ObjFlags flags, long nId)
        {
            byte nKind = reader.ReadByte();
            if (nKind == 5)
                return obj;
            if (nKind == 1)
            {
                switch (reader.ReadByte())
                {
                    case 1:
                        return ReadColor();
                    case 4:
                        return ReadPoint();
                    default:
                        return null;
                }
            }
            if (nKind == 4)
                return ReadArray(obj as Array, flags);
            bool bNewType;
            long nTypeId;
            Type type = ReadType(obj, sType, out bNewType, out nTypeId);
            if (type == null && obj == null)
                return null;
            object result;
            // A new instance is created when there is no object to fill or CreateNew is set;
            // otherwise the existing object is filled in place.
            if (obj == null || (flags & ObjFlags.CreateNew) != 0)
            {
                result = ReflectionHelper.CreateInstance(type, createDelegate);
                if (result == null)
                    throw new Exception("Can't create serialized class: " + type.ToString());
            }
            else
            {
                result = obj;
            }
            // Registration happens before the body is read, so a nested reference back to this id
            // resolves to this instance rather than starting another read.
            if (nId != 0L)
                objectManager.RegisterObject(result, nId);
            if (nKind == 2)
            {
                ReadListItems(result);
                nKind = reader.ReadByte();
            }
            switch (nKind)
            {
                case 0:
                    IPersistable persistable = result as IPersistable;
                    if (persistable != null)
                        persistable.Serialize(false, this);
                    break;
                case 2:
                    int nItem = 0;
                    while (reader.ReadByte() != 0)
                    {
                        object item = Serialize(nItem.ToString(cultureInfo), null, null, ObjFlags.None);
                        ReflectionHelper.AddToCollection(result, item);
                        nItem++;
                    }
                    // This path returns before the deserialization callback runs.
                    return result;
            }
            // The callback runs after the body has been read in full, so the object sees its final
            // field values.
            IDeserializationCallback callback = result as IDeserializationCallback;
            if (callback != null)
                callback.OnDeserialization(null);
            return result;
        }

        /// <summary>
        /// The Object code is followed by a sub-kind byte with its own numbering: 0 is an enum (a
        /// type record, then a value with its own type code), 1 is an object without a reference
        /// id, 3 is an array and 4 is a Point. Any other sub-kind reads a referenced object.
        /// DateTime is stored as an OLE Automation date double, and DBNull and Empty consume no
        /// bytes.
        /// </summary>
        private object ReadValue(object obj, string sName, TypeCode typeCode, bool bReadTypeCode)
        {
            if (bReadTypeCode)
                typeCode = (TypeCode)reader.ReadInt16();
            if (typeCode == TypeCode.Object)
            {
                byte nKind = reader.ReadByte();
                if (nKind == 0)
                {
                    bool bNew;
                    long nId;
                    Type type = ReadType(obj, null, out bNew, out nId);
                    // The enum type comes from the type record and the numeric value from a nested
                    // value carrying its own type code.
                    return Enum.ToObject(type, ReadValue(null, sName, TypeCode.Empty, true));
                }
                if (nKind == 1)
                    return ReadObject(sName, obj, null, ObjFlags.None, 0L);
                if (nKind == 3)
                    return ReadArray(null, ObjFlags.None);
                if (nKind == 4)
                    return ReadPoint();
                return Serialize(sName, obj, null, ObjFlags.None);
            }
            switch (typeCode)
            {
                case TypeCode.Boolean:
                    return reader.ReadBoolean();
                case TypeCode.Byte:
                    return reader.ReadByte();
                case TypeCode.Char:
                    return reader.ReadChar();
                case TypeCode.DateTime:
                    return DrawingUtils.FromOADateValue(reader.ReadDouble());
                case TypeCode.Decimal:
                    return reader.ReadDecimal();
                case TypeCode.DBNull:
                    return null;
                case TypeCode.Double:
                    return reader.ReadDouble();
                case TypeCode.Empty:
                    return null;
                case TypeCode.Int16:
                    return reader.ReadInt16();
                case TypeCode.Int32:
                    return reader.ReadInt32();
                case TypeCode.Int64:
                    return reader.ReadInt64();
                case TypeCode.SByte:
                    return reader.ReadSByte();
                case TypeCode.Single:
                    return reader.ReadSingle();
                case TypeCode.String:
                    return reader.ReadString();
                case TypeCode.UInt16:
                    return reader.ReadUInt16();
                case TypeCode.UInt32:
                    return reader.ReadUInt32();
                case TypeCode.UInt64:
                    return reader.ReadUInt64();
                default:
                    return null;
            }
        }
    }
}
