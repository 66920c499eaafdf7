/*
 * Writes chart settings as indented XML through IPersistBase. Start writes the declaration and
 * root element, each Serialize call may add an element, and End closes the root and flushes.
 * Values equal to their defaults are skipped. Opening tags wait in the pending buffer until a
 * value inside them is written, so a container with nothing inside is normally dropped. Objects
 * flagged Signature turn their name into a prefix on inner element names.
 */
namespace SysaVo.ChartFX {
  using System;
  using System.Text;
  using System.Reflection;
  using System.Drawing;
  using System.IO;
  using System.Security;
  using System.ComponentModel;
  using System.Collections;
  using System.Globalization;
  using SysaVo.ChartFX.Base;
  
	internal sealed class XmlPersistWriter : IPersistBase
  {
    private TextWriter writer;
    private PersFlags flags;
    private int fileContents;
    /// <summary>
    /// Upper-cased names of enclosing Signature objects, joined; WriteValue puts this in front of
    /// every element name it writes.
    /// </summary>
    private String signature;
    /// <summary>
    /// Opening tags waiting for content. WriteValue flushes it before writing, and callers cut it
    /// back to drop tags that got none.
    /// </summary>
    private StringBuilder pending;
    private int indent;
    private int fileVersion;
    private CultureInfo culture;
    private String rootName;

    public XmlPersistWriter(Stream stream, CultureInfo cultureInfo)
    {
      writer = new StreamWriter(stream, System.Text.Encoding.UTF8);
      flags = PersFlags.File;
      pending = new StringBuilder(256);
      culture = cultureInfo != null ? cultureInfo: CultureInfo.CurrentCulture;
    }

    // don't cache, because we change it a lot
    private void WriteIndented(String format, params object[] args) 
    {
      // Callers pass fully formatted text with no args, so it goes out through WriteLine(string)
      // and braces in values are not read as format items.
      StringBuilder tabs = new StringBuilder();
      tabs.Append('\t', indent);
      writer.Write(tabs);
      if (args == null || args.Length == 0) {
        writer.WriteLine(format);
      }
      else {
        writer.WriteLine(format, args);
      }
    }

    private bool WriteValue(String name, object value, object defaultValue) 
    {
      // Null or default values write nothing and return false. Otherwise pending tags are flushed
      // first so the value lands inside them. The name becomes signature plus upper-case name,
      // e.g. signature AXISX, name Min and value 5 give <AXISXMIN>5</AXISXMIN>, with
      // culture-formatted, XML-escaped text.
      if (value != null && !value.Equals(defaultValue)) {
        if (pending.Length != 0) {
          writer.Write(pending);
          pending.Length = 0;
        }
        if (name != null) { // otherwise, object is not container
          WriteIndented(String.Format(culture, 
            "<{2}{0}>{1}</{2}{0}>", 
            name.ToUpper(culture), SecurityElement.Escape(Convert.ToString(value, culture)), signature), 
            new object[0]);
        }
        else {
          WriteIndented(String.Format(culture, 
            "{0}", 
            SecurityElement.Escape(Convert.ToString(value, culture))), 
            new object[0]);
        }
        return true;
      }
      return false;
    }

    // --- IPersistBase ---
    public bool Serialize(String sName, ref bool b, bool bDefault) 
    {
      return WriteValue(sName, b, bDefault);
    }

    public bool Serialize(String sName, ref int n, int nDefault) 
    {
      return WriteValue(sName, n, nDefault);
    }

    public bool Serialize(String sName, ref short n, short nDefault) 
    {
      return WriteValue(sName, n, nDefault);
    }

    public bool Serialize(String sName, ref double d, double dDefault) 
    {
      return WriteValue(sName, d, dDefault);
    }

    public bool Serialize(String sName, ref float f, float fDefault) 
    {
      return WriteValue(sName, f, fDefault);
    }

    public bool Serialize(String sName, ref String s, String sDefault) 
    {
      return WriteValue(sName, s, sDefault);
    }

    public bool Serialize(String sName, ref Color clr, Color clrDefault) 
    {
      // An unnamed color's Name is its ARGB hex, such as ff336699, so it is written as #ff336699,
      // the 8-digit form ParseColor reads.
      if (!clr.Equals(clrDefault)) {
        return clr.IsNamedColor ? WriteValue(sName, clr.Name, null) :
          WriteValue(sName, "#" + clr.Name, null); // as long as argb
      }
      return false;
    }

    public bool Serialize(String sName, ref Image img, ObjFlags flags) 
    {
      return false;
    }

    public bool Serialize(String sName, ref Color clr) 
    {
      return Serialize(sName, ref clr, Color.Empty);
    }

    public bool Serialize(String sName, ref String s) 
    {
      return Serialize(sName, ref s, null);
    }

    public bool Serialize(String sName, ref Image img) 
    {
      return Serialize(sName, ref img, 0);
    }

    public Object SerializeAsFont(String sName, Object objFont, ObjFlags flags) 
    {
      if (objFont == null)
        return null;
      Font font = (Font) objFont;
      // The buffer length is kept so the font's opening tag can be cut off if every property
      // equals its default.
      int n = pending.Length;
      pending.Append('\t', indent++);
      pending.Append(String.Format(culture, 
        "<{0}>\r\n", sName.ToUpper(culture)));
      // always serialize font name, size, bold, italic, ...
      String sName1 = font.Name;
      float fontSize = font.Size;
      bool bold = font.Bold;
      bool italic = font.Italic;
      bool underline = font.Underline;
      bool strikeout = font.Strikeout;
      // try to apply defaults, to get a more compact and readable file
      WriteValue("Name", sName1, "Arial");
      // The size is passed as a double so it can equal the 8.0 default; a boxed float never equals
      // a boxed double.
      WriteValue("Size", (double) fontSize, 8.0);
      WriteValue("Bold", bold, false);
      WriteValue("Italic", italic, false);
      WriteValue("Underline", underline, false);
      WriteValue("Strikeout", strikeout, false);
      indent--;
      // An empty buffer means some property flushed the opening tag, so the closing tag must
      // follow. Otherwise the tag is cut off, and an 8-point regular Arial font writes nothing.
      if (pending.Length == 0) {
        WriteIndented(String.Format(culture, 
          "</{0}>", sName.ToUpper(culture)), 
          new object[0]);
      }
      else {
        pending.Length = n;
      }
      return objFont;
    }

    public System.Enum Serialize(String sName, System.Enum obj, System.Enum objDefault) 
    {
      WriteValue(sName, obj, objDefault);
      return obj;
    }

    public Object Serialize(String sName, Object obj, String sType, ObjFlags flags) 
    {
      return SerializeObject(sName, obj, sType, flags, null);
    }

    public PersFlags Flags
    {
      get { return flags;  }
      set { flags = value; }
    }

    // old members
    public int FileContents
    {
      get { return fileContents;  }
      set { fileContents = value; }
    }

    public int FileMask
    {
      get { return fileContents; }
      set { fileContents = value; }
    }
    
    public int FileVersion
    {
      get { return fileVersion; }
      set { fileVersion = value; }
    }

    public CultureInfo Culture
    {
      get { return culture;  }
      set { culture = value; }
    }

    /// <summary>
    /// Only the signature is used, as the root element name; indent starts at 1 and true is
    /// returned.
    /// </summary>
    public bool Start(Object objMain, String sSignature, PersFlags flagsInit,
      EventHandler createDelegate)
    {
      rootName = sSignature;
      writer.WriteLine("<?xml version=\"1.0\" encoding=\"UTF-8\"?>");
      writer.WriteLine("<{0}>", rootName);
      indent += 1;
      return true;
    }

    public void End()
    {
      // Flushes without closing the writer, so the stream stays open for the caller.
      indent -= 1;
      writer.WriteLine("</{0}>", rootName);
      writer.Flush();
    }

    public bool CanSerialize(String sName)
    {
      return true;
    }

    public EventHandler CreateDelegate
    {
      get { return null;  }
      set { /* can't serialize */ }
    }

    public bool OpenElement(string name)
    {
      return false;
    }
    public void CloseElement()
    {
    }
    // --- end ---

    public object SerializeObject(String name, Object value, String sType, ObjFlags objFlags, Object extra) 
    {
      if (value == null) {
        return null;
      }
      bool opened = false;
      int startLength = pending.Length;
      // Named objects without Signature or Temporary get an opening tag held in pending. With no
      // sType it carries the runtime type, and with IncludeAssembly also the assembly when the
      // type comes from another assembly.
      if (name != null && (objFlags & (ObjFlags.Signature | ObjFlags.Temporary)) == 0) {
        pending.Append('\t', indent++);
        String elementName = name.ToUpper(culture);
        if (sType == null) {
          Type objType = value.GetType();
          String objTypeName = objType.ToString();
          Assembly assembly = objType.Assembly;
          if ((objFlags & ObjFlags.IncludeAssembly) != 0 && assembly != GetType().Assembly) {
            pending.Append(String.Format(culture, 
              "<{0} type=\"{1}\" assembly=\"{2}\">\r\n", elementName, objTypeName, GetAssemblyName(assembly)));
          }
          else {
            pending.Append(String.Format(culture, 
              "<{0} type=\"{1}\">\r\n", elementName, objTypeName));
          }
        }
        else {
          pending.Append(String.Format(culture, 
            "<{0}>\r\n", elementName));
        }
        opened = true;
      }
      IPersistable objPers = value as IPersistable;
      if (objPers != null) {
        String saveSig = signature; // nesting
        // The name is appended to the current prefix for the object's members, e.g. CHART then
        // Legend gives CHARTLEGEND; the old prefix is restored afterwards.
        if ((objFlags & ObjFlags.Signature) != 0) {
          String sNewSig = name.ToUpper(culture);
          signature = signature != null ? signature + sNewSig : sNewSig;
        }
        objPers.Serialize(true, this);
        if ((objFlags & ObjFlags.Signature) != 0) {
          signature = saveSig;
        }
      }
      // now serialize collection items
      if ((objFlags & (ObjFlags.NonIndexed | ObjFlags.NonEnumerated)) != 0) {
        IEnumerable col = value as IEnumerable;
        if (col != null) { // is collection
          IListPersist list = value as IListPersist; // associative
          String[] indexNames = null;
          int nIndexCount = 0;
          if (list != null) {
            nIndexCount = list.GetIndexes(out indexNames); 
          }
          int index = 0;
          IEnumerator iter = col.GetEnumerator();
          while (iter.MoveNext()) {
            object obj2 = iter.Current;
            // Null items are skipped but still advance index, so later items keep their positions;
            // e.g. [a, null, b] gives indexes 0 and 2.
            if (obj2 == null) {
              index += 1;
              continue;
            }
            object obj = obj2;
            // start the element
            pending.Append('\t', indent++);
            Type type = obj2.GetType();
            String typeName = type.ToString();
            if (sType == null) {
              pending.Append(String.Format(culture, 
                "<ITEM type=\"{0}\"", typeName));
            }
            else {
              pending.Append("<ITEM");
            }
            // Associative lists supply one index per index name and the object to write; a null
            // index array falls back to the running position.
            if (list != null) {
              int[] indexes;
              list.EnumaratedItemToIndex(obj2, out indexes, out obj);
              int j;
              for (j = 0; j < nIndexCount; j++) {
                int itemIndex = indexes != null ? indexes[j] : index;
                pending.Append(String.Format(culture, 
                  " {0}=\"{1}\"", indexNames[j], itemIndex));
              }
              pending.Append(">\r\n");
              SerializeObject(null, obj, null, 0, null);
            }
            else {
              if ((objFlags & ObjFlags.NonIndexed) != 0) {
                pending.Append(String.Format(culture, 
                  " index=\"{0}\">\r\n", index));
              }
              else {
                pending.Append(">\r\n");
              }
              // Value types are written as converter text and strings as they are. Other objects
              // recurse with no name, so their members go straight inside the ITEM.
              if (type.IsValueType) {
                TypeConverter tc = TypeDescriptor.GetConverter(type);
                WriteValue(null, tc.ConvertTo(null, culture, obj, typeof(String)), null);
              }
              else if (obj is String) {
                WriteValue(null, obj as String, null);
              }
              else {
                SerializeObject(null, obj, null, 0, null);
              }
            }
            indent--;
            // An item whose contents were not written is emitted empty all the same: the reader
            // makes the list anew from its items, so each keeps its place (a default pane too).
            writer.Write(pending);
            pending.Length = 0;
            WriteIndented("</ITEM>", new object[0]);
            index++;
          }
        }
      }
      if (opened) {
        indent -= 1;
      }
      // The closing tag follows only if content flushed the opening tag or IncludeAssembly forces
      // an empty element. Otherwise the buffer returns to startLength, dropping the unused tag.
      if ((pending.Length == 0) || ((objFlags & ObjFlags.IncludeAssembly) != 0)) {
        if (opened) {
          writer.Write(pending);
          pending.Length = 0;
          WriteIndented(String.Format(culture, 
            "</{0}>", name.ToUpper(culture)), 
            new object[0]);
        }
      }
      else {
        pending.Length = startLength; // restore
      }
      return value;
    }

    /// <summary>
    /// CaseInsensitive in flags selects the full assembly display name; without it only the simple
    /// name is written.
    /// </summary>
    internal String GetAssemblyName(Assembly assembly) 
    {
      return ChartHelpers.GetAssemblyDisplayName(assembly, (flags & PersFlags.CaseInsensitive) != 0);
    }
  }
}
