/*
 * Rebuilds an object graph from an XML document by looking up child elements of a current node,
 * matching names case-insensitively, while the objects call back into the typed Serialize
 * overloads. A missing element leaves the default value, or keeps the current value when
 * ProtectDefaultValues is set. Start must succeed first: the document must have parsed, and its
 * root name must equal the signature. SerializeObject creates instances from type and assembly
 * attributes and fills them by moving the current node into their element; it reads lists and
 * arrays from their child nodes, then restores the current node and assembly.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Xml;
using System.IO;
using System.Reflection;
using System.ComponentModel;
using System.Globalization;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Internet;

namespace SysaVo.ChartFX
{
    /// <summary>
    /// Process XML persistence
    /// </summary>
    internal sealed class XmlPersistReader : IPersistBase
    {
        private XmlDocument xmlDoc;
        /// <summary>
        /// Current element; every lookup searches only its direct children. OpenElement,
        /// SerializeAsFont and SerializeObject move it, and each of them restores it afterwards.
        /// </summary>
        private XmlNode cx;
        private Assembly assemblyMain;
        /// <summary>
        /// Types are resolved in this assembly; an "assembly" attribute pushes the previous one
        /// onto stackAssemblies, and SerializeObject pops it on exit, so nested objects inherit the
        /// assembly of their enclosing object.
        /// </summary>
        private Assembly assemblyCurrent;
        /// <summary>
        /// The namespace of the constructor's object plus a dot, prepended to any type name a
        /// caller supplies.
        /// </summary>
        private String sBaseNamespace;
        /// <summary>
        /// Handed to an object's Serialize when its element is missing and defaults are not
        /// protected.
        /// </summary>
        private NullPersistence persBinary;
        private PersFlags m_flags;
        /// <summary>
        /// Prepended to every name Element looks up; AddName extends it so that an object's members
        /// are read as prefixed names within the same element.
        /// </summary>
        private String sPrefix;
        /// <summary>
        /// FileContents and FileMask both read and write this one field, so setting either changes
        /// both.
        /// </summary>
        private int m_nMode;
        private Stack stackAssemblies;
        private int nFileVersion;
        private CultureInfo m_culture;
        private EventHandler eventHandler;
        //
        public XmlPersistReader(Stream stream, object obj, CultureInfo cultureInfo)
        {
            // obj must not be null; only its namespace and assembly are kept.
            Type type = obj.GetType();
            m_culture = (cultureInfo != null) ? cultureInfo : CultureInfo.CurrentCulture;
            sBaseNamespace = type.Namespace;
            sBaseNamespace += ".";
            assemblyCurrent = type.Assembly;
            assemblyMain = assemblyCurrent;
            stackAssemblies = new Stack();
            xmlDoc = new XmlDocument();
            // With no resolver, external DTDs and entities referenced by the document are not
            // fetched.
            xmlDoc.XmlResolver = null;
            try
            {
                xmlDoc.Load(stream);
                cx = xmlDoc.DocumentElement;
                persBinary = new NullPersistence();
                sPrefix = null;
            }
            catch (XmlException)
            {
                // A malformed document leaves xmlDoc null, so Start returns false and Element
                // returns null; other exceptions, such as stream errors, propagate.
                xmlDoc = null;
            }
            m_flags = PersFlags.XmlFormat;
        }
        #region IPersistBase Members
        /// <summary>
        /// Every typed overload follows the same pattern: a missing element sets the default unless
        /// ProtectDefaultValues is set and returns false, while a present element has its trimmed
        /// text parsed and returns true. Parse errors propagate; bool.Parse accepts "true" or
        /// "False" in any letter case.
        /// </summary>
        public bool Serialize(string sName, ref bool b, bool bDefault)
        {
            string sValue = GetTextAdv(sName);
            if (sValue == null)
            {
                if ((m_flags & PersFlags.ProtectDefaultValues) == 0)
                    b = bDefault;
                return false; //default value
            }
            else
            {
                b = bool.Parse(sValue);
                return true;
            }
        }
        public bool Serialize(string sName, ref int n, int nDefault)
        {
            string sValue = GetTextAdv(sName);
            if (sValue == null)
            {
                if ((m_flags & PersFlags.ProtectDefaultValues) == 0)
                    n = nDefault;
                return false; //default value
            }
            else
            {
                n = int.Parse(sValue, m_culture);
                return true;
            }
        }
        public bool Serialize(string sName, ref short n, short nDefault)
        {
            string sValue = GetTextAdv(sName);
            if (sValue == null)
            {
                if ((m_flags & PersFlags.ProtectDefaultValues) == 0)
                    n = nDefault;
                return false; //default value
            }
            else
            {
                n = short.Parse(sValue, m_culture);
                return true;
            }
        }
        public bool Serialize(string sName, ref double d, double dDefault)
        {
            string sValue = GetTextAdv(sName);
            if (sValue == null)
            {
                if ((m_flags & PersFlags.ProtectDefaultValues) == 0)
                    d = dDefault;
                return false; //default value
            }
            else
            {
                // Numbers are parsed with m_culture, so under a comma-decimal culture "1,5" reads
                // as 1.5.
                d = double.Parse(sValue, m_culture);
                return true;
            }
        }
        public bool Serialize(string sName, ref float f, float fDefault)
        {
            string sValue = GetTextAdv(sName);
            if (sValue == null)
            {
                if ((m_flags & PersFlags.ProtectDefaultValues) == 0)
                    f = fDefault;
                return false; //default value
            }
            else
            {
                f = float.Parse(sValue, m_culture);
                return true;
            }
        }
        public bool Serialize(string sName, ref String s, String sDefault)
        {
            string sValue = GetTextAdv(sName);
            if (sValue == null)
            {
                if ((m_flags & PersFlags.ProtectDefaultValues) == 0)
                    s = sDefault;
                return false; //default value
            }
            else
            {
                s = sValue;
                return true;
            }

        }
        public bool Serialize(string sName, ref Color clr, Color clrDefault)
        {
            string sValue = GetTextAdv(sName);
            if (sValue == null)
            {
                if ((m_flags & PersFlags.ProtectDefaultValues) == 0)
                    clr = clrDefault;
                return false; //default value
            }
            else
            {
                clr = ChartHelpers.ParseColor(sValue);
                return true;
            }
        }
        /// <summary>
        /// The element text is used as a file name; when it is present, the old image is disposed
        /// and the image is loaded from that file. The result is false whether or not an image was
        /// loaded.
        /// </summary>
        public bool Serialize(string sName, ref Image img, ObjFlags flags)
        {
            string sFileName = null;
            if (this.Serialize(sName, ref sFileName, null))
            {
                if (img != null)
                    img.Dispose();
                img = System.Drawing.Image.FromFile(sFileName);
            }
            return false;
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
        /// A missing element returns objFont untouched. Otherwise values start from the existing
        /// font, or Arial at size 8, and each child element overrides them. A missing child resets
        /// that value to its default unless ProtectDefaultValues is set; for example, a bold font
        /// with no Bold child becomes regular. A new Font is always returned.
        /// </summary>
        public object SerializeAsFont(string sName, object objFont, ObjFlags flags)
        {
            XmlNode e = Element(sName);
            if (e == null)
                return objFont;
            XmlNode cx_back = cx;
            cx = e;
            String sFontName = null;
            float fSize = 8.0f;
            bool
                bBold = false,
                bItalic = false,
                bUnderline = false,
                bStrikeout = false;
            Font font;
            if (objFont != null)
            {
                font = (Font)objFont;
                sFontName = font.Name;
                bBold = font.Bold;
                bItalic = font.Italic;
                bUnderline = font.Underline;
                bStrikeout = font.Strikeout;
                fSize = font.Size;
            }
            else
            {
                sFontName = "Arial";
            }

            Serialize("Name", ref sFontName, "Arial");
            Serialize("Size", ref fSize, 8.0f);
            Serialize("Bold", ref bBold, false);
            Serialize("Italic", ref bItalic, false);
            Serialize("Underline", ref bUnderline, false);
            Serialize("Strikeout", ref bStrikeout, false);
            // cx is restored before the font is built, so later lookups again search the enclosing
            // element.
            cx = cx_back;
            FontStyle fontStyle = FontStyle.Regular;
            if (bBold)
                fontStyle |= FontStyle.Bold;
            if (bItalic)
                fontStyle |= FontStyle.Italic;
            if (bUnderline)
                fontStyle |= FontStyle.Underline;
            if (bStrikeout)
                fontStyle |= FontStyle.Strikeout;
            return new Font(sFontName, fSize, fontStyle, GraphicsUnit.Point);
        }

        public Enum Serialize(string sName, Enum obj, Enum objDefault)
        {
            string sValue = GetTextAdv(sName);
            if (sValue == null)
            {
                if ((m_flags & PersFlags.ProtectDefaultValues) == 0)
                    return objDefault;
                else
                    return obj;
            }
            else
            {
                // Names match ignoring case, and Enum.Parse also accepts comma-separated flag
                // names or a numeric string; a missing element returns objDefault, or obj when
                // defaults are protected.
                return (Enum)Enum.Parse(obj.GetType(), sValue, true);
            }
        }
        public object Serialize(string sName, object obj, string sType, ObjFlags flags)
        {
            return SerializeObject(sName, obj, sType, flags, null);
        }


        public PersFlags Flags
        {
            get
            {
                return this.m_flags;
            }
            set
            {
                this.m_flags = value;
            }
        }

        public int FileContents
        {
            get
            {
                return m_nMode;
            }
            set
            {
                m_nMode = value;
            }
        }
        public int FileMask
        {
            get
            {
                return m_nMode;
            }
            set
            {
                m_nMode = value;
            }
        }
        public int FileVersion
        {
            get
            {
                return nFileVersion;
            }
            set
            {
                nFileVersion = value;
            }
        }
        public CultureInfo Culture
        {
            get { return m_culture; }
            set { m_culture = value; }
        }
        /// <summary>
        /// Only the root element's name is checked, ignoring case; objMain and flagsInit are not
        /// used. The null check short-circuits, so cx is never read when loading failed.
        /// </summary>
        public bool Start(object objMain, string sSignature, PersFlags flagsInit, EventHandler createDelegate)
        {
            eventHandler = createDelegate;
            return xmlDoc != null && string.Compare(sSignature, cx.Name, true, m_culture) == 0;
        }

        public void End()
        { }

        /// <summary>
        /// True when a child with the prefixed name exists under the current element.
        /// </summary>
        public bool CanSerialize(string sName)
        {
            return GetTextAdv(sName) != null;
        }

        public EventHandler CreateDelegate
        {
            get { return eventHandler; }
            set { eventHandler = value; }
        }
        #endregion
        /// <summary>
        /// Moves into the named child; each successful call must be paired with CloseElement, which
        /// steps back to the parent.
        /// </summary>
        public bool OpenElement(string sName)
        {
            XmlNode e = Element(sName);
            if (e == null)
                return false;
            cx = e;
            return true;
        }

        public void CloseElement()
        {
            cx = cx.ParentNode;
        }
        /// <summary>
        /// Without AddName or Item, the object's element is the named child. With either flag, the
        /// current element itself holds the object: Item callers set cx to the item node first, and
        /// AddName reads members under a name prefix. A missing named element leaves obj unchanged,
        /// after handing an IPersistable the null persistence unless defaults are protected.
        /// </summary>
        public object SerializeObject(string sName, object obj, string sType, ObjFlags flags, object objNext)
        {
            XmlNode elementInternal, elementTemp;
            Type t = null;
            bool bAssemblyPushed = false;
            bool bValid = true;
            if ((flags & (ObjFlags.AddName | ObjFlags.Item)) == 0)
            {
                elementInternal = Element(sName);
                if (elementInternal == null)
                {//default value
                    if ((obj != null) && ((m_flags & PersFlags.ProtectDefaultValues) == 0))
                    {
                        //create a new object with default values
                        IPersistable persistable = obj as IPersistable;
                        if (persistable != null)
                            persistable.Serialize(false, persBinary);
                    }
                    return obj;
                }
                elementTemp = cx;
            }
            else
            {
                elementTemp = cx;
                elementInternal = cx;
            }
            //protect default values (don't create new objects)
            if ((obj == null) || ((m_flags & PersFlags.ProtectDefaultValues) == 0))
            {
                if (sType == null)
                {
                    sType = GetAttribute(elementInternal, "type");
                    string sAssembly = GetAttribute(elementInternal, "assembly");
                    if (sAssembly != null)
                    {
                        stackAssemblies.Push(assemblyCurrent);
                        assemblyCurrent = ReflectionHelper.ResolveAssembly(sAssembly, m_flags, assemblyMain);
                        bAssemblyPushed = true;
                    }
                }
                else
                {
                    sType = sBaseNamespace + sType;
                }
                t = ReflectionHelper.FindType(assemblyCurrent, sType);
                if (t != null)
                {//by type name
                    obj = ReflectionHelper.CreateInstance(t, eventHandler);
                    bValid = (obj != null);
                }
                else
                {
                    bValid = false;
                }
            }
            #region if ((flags & ObjFlags.List) != 0)
            // IListPersist supplies the names of its index attributes, and each "item" child must
            // carry all of them; an item missing one is skipped. For example, names
            // {"series","point"} and <item series="0" point="3"> give indexes [0,3]. The same
            // indexes array is passed to AddNewItem for every item.
            if (bValid && (flags & ObjFlags.List) != 0)
            {
                IListPersist listPersist;
                listPersist = obj as IListPersist;
                if (listPersist != null)
                {
                    int nIndex;
                    string[] sIndex;
                    int[] indexes;
                    // add new items to a collection
                    nIndex = listPersist.GetIndexes(out sIndex);
                    indexes = new int[nIndex];
                    foreach (XmlNode nodeItem in elementInternal)
                    {
                        if (string.Compare(nodeItem.Name, "item", true) != 0) // only items
                            continue;
                        int i = 0;
                        foreach (string sIndexName in sIndex)
                        {
                            string sValue = GetAttribute(nodeItem, sIndexName);
                            if (sValue == null) break;
                            indexes[i++] = int.Parse(sValue, m_culture);
                        }
                        if (i == nIndex)
                        {
                            cx = nodeItem;
                            object value = listPersist.AddNewItem(indexes);
                            SerializeObject(null, value, null, ObjFlags.Item, null);
                        }
                    }
                }
                else
                {
                    // Other collections are read through the Item indexer's type: the collection
                    // is cleared; object items are created from their "type" attribute, or the
                    // indexer type, and filled recursively; value items are parsed from text; null
                    // values are not added.
                    if (t == null) t = obj.GetType();
                    // standard methods -- based on get_Item and set_Item
                    PropertyInfo propertyInfo = t.GetProperty("Item");
                    if (propertyInfo == null)
                    {
                        bValid = false;
                    }
                    else
                    {
                        Type type = propertyInfo.PropertyType;
                        TypeCode typeItem = Type.GetTypeCode(type);
                        ReflectionHelper.ClearCollection(obj);
                        foreach (XmlNode nodeItem in elementInternal)
                        {
                            if (string.Compare(nodeItem.Name, "item", true) == 0) // only items
                            {
                                object value;
                                if (typeItem == TypeCode.Object)
                                {
                                    cx = nodeItem;
                                    string sItemType = GetAttribute(nodeItem, "type");
                                    if (sItemType != null)
                                    {
                                        // assume that the class is serializable
                                        value = ReflectionHelper.CreateInstance(ReflectionHelper.FindType(assemblyCurrent, sItemType), eventHandler);
                                    }
                                    else
                                    {
                                        // assume that the class is serializable
                                        value = ReflectionHelper.CreateInstance(type, eventHandler);
                                    }
                                    value = SerializeObject(null, value, null, ObjFlags.Item, objNext);
                                }
                                else
                                {
                                    // assume that it's a value type
                                    string sItemText = GetNodeText(nodeItem);
                                    value = CreateValue(typeItem, sItemText);
                                }
                                if (value != null)
                                    ReflectionHelper.AddToCollection(obj, value);
                            }
                        }
                    }
                }
            }
            #endregion
            #region if ((flags & ObjFlags.Array) != 0)
            else if (bValid && (flags & ObjFlags.Array) != 0)
            {
                // Every child node is read as an element, with its "index" attribute giving the
                // position; a missing or non-numeric index counts as 0. An existing element within
                // range is reused. Value types are converted from their text with m_culture,
                // strings are taken as text, and other objects are filled recursively.
                int nMaxIndex = -1;
                Array array = obj as Array;
                if (array == null)
                {
                    bValid = false; // this object is not an array
                }
                else
                {
                    Type typeItem = array.GetType().GetElementType();
                    ArrayList values = new ArrayList(), index = new ArrayList();
                    foreach (XmlNode nodeItem in elementInternal)
                    {
                        int item;
                        try
                        {
                            item = int.Parse(GetAttribute(nodeItem, "index"), m_culture);
                        }
                        catch (FormatException)
                        {
                            item = 0;
                        }
                        catch (ArgumentNullException)
                        {
                            item = 0;
                        }
                        if (item > nMaxIndex)
                            nMaxIndex = item;
                        index.Add(item);
                        cx = nodeItem;
                        object value = null;
                        if (item < array.Length)
                        {//don't add new objects and arrays
                            value = array.GetValue(item);
                        }
                        if (value == null)
                            value = ReflectionHelper.CreateInstance(typeItem, eventHandler);
                        if (typeItem.IsValueType)
                        {
                            TypeConverter tc = TypeDescriptor.GetConverter(typeItem);
                            string s = GetNodeText(nodeItem);
                            value = tc.ConvertFrom(null, m_culture, s);
                        }
                        else if (value is string)
                        {
                            value = GetNodeText(nodeItem);
                        }
                        else
                        {
                            value = SerializeObject(null, value, null, ObjFlags.Item, objNext);
                        }
                        values.Add(value);
                    }
                    // resize an array
                    if (nMaxIndex >= array.Length)
                    {
                        Array ar = Array.CreateInstance(typeItem, nMaxIndex + 1);
                        array.CopyTo(ar, 0);
                        array = ar;
                        obj = array;
                    }
                    // Values are stored only after every child is read, in document order, so when
                    // an index appears twice the last one wins.
                    int nFill = 0;
                    foreach (object item in values)
                    {
                        array.SetValue(item, (int)index[nFill]);
                        nFill++;
                    }
                }
            }
            #endregion
            // The IPersistable body is read with cx on the object's element. With AddName the
            // prefix grows by sName, so for example member "Color" of "Border" is looked up as
            // "BorderColor"; the prefix is restored afterwards.
            if (bValid)
            {
                IPersistable p = obj as IPersistable;
                if (p != null)
                {
                    cx = elementInternal;
                    string s = null;
                    if ((flags & ObjFlags.AddName) != 0)
                    {
                        s = sPrefix;
                        if (sPrefix != null)
                            sPrefix += sName;
                        else
                            sPrefix = sName;
                    }
                    p.Serialize(false, this);
                    if ((flags & ObjFlags.AddName) != 0)
                        sPrefix = s;
                }
                cx = elementTemp;
            }
            // The assembly is popped only when this call pushed it, including when the object
            // turned out invalid.
            if (bAssemblyPushed)
                assemblyCurrent = (Assembly)stackAssemblies.Pop();
            return obj;
        }
        /// <summary>
        /// Returns the first direct child of cx whose name equals prefix plus name, ignoring case,
        /// so when several children share that name only the first is ever read.
        /// </summary>
        private XmlNode Element(string sName)
        {
            if (xmlDoc == null)
                return null;
            string sFullName;
            if (sPrefix != null)
                sFullName = sPrefix + sName;
            else
                sFullName = sName;
            foreach (XmlNode z in cx)
                if (string.Compare(sFullName, z.Name, true, m_culture) == 0)
                    return z;
            return null;
        }
        private string GetTextAdv(string sName)
        {
            XmlNode node = Element(sName);
            if (node == null)
                return null;
            return GetNodeText(node);
        }
        private string GetNodeText(XmlNode node)
        {
            // InnerText joins the text of all descendants, and surrounding whitespace is trimmed.
            return node.InnerText.Trim();
        }
        private string GetAttribute(XmlNode node, string sName)
        {
            XmlAttribute attribute = node.Attributes[sName];
            if (attribute != null)
                return attribute.Value;
            return null;
        }
        /// <summary>
        /// Numeric and DateTime values parse with m_culture, while bool and char parse
        /// independently of culture. Object, DBNull and Empty codes give null, and the list reader
        /// then leaves those items out.
        /// </summary>
        private object CreateValue(TypeCode typeCode, string sValue)
        {
            switch (typeCode)
            {
                case TypeCode.Boolean:
                    return bool.Parse(sValue);
                case TypeCode.Byte:
                    return byte.Parse(sValue, m_culture);
                case TypeCode.Char:
                    return char.Parse(sValue);
                case TypeCode.DateTime:
                    return DateTime.Parse(sValue, m_culture);
                case TypeCode.Decimal:
                    return decimal.Parse(sValue, m_culture);
                case TypeCode.Double:
                    return double.Parse(sValue, m_culture);
                case TypeCode.Int16:
                    return short.Parse(sValue, m_culture);
                case TypeCode.Int32:
                    return int.Parse(sValue, m_culture);
                case TypeCode.Int64:
                    return long.Parse(sValue, m_culture);
                case TypeCode.SByte:
                    return sbyte.Parse(sValue, m_culture);
                case TypeCode.Single:
                    return float.Parse(sValue, m_culture);
                case TypeCode.String:
                    return sValue;
                case TypeCode.UInt16:
                    return ushort.Parse(sValue, m_culture);
                case TypeCode.UInt32:
                    return uint.Parse(sValue, m_culture);
                case TypeCode.UInt64:
                    return ulong.Parse(sValue, m_culture);
                default:
                    return null;
            }
        }
    }
}
