/*
 * Reflection helpers for persistence. They map type and assembly names to loaded types and
 * assemblies, create instances with an optional override callback, and clear or add to collections
 * that may not implement IList. NullPersistence is a persistence sink that reads nothing. Each
 * value call returns the supplied default, and object calls recurse into IPersistable objects in
 * load mode. An object serialized through it therefore receives each default it asks for.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Drawing;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Borders;

namespace SysaVo.ChartFX
{
	internal sealed class ReflectionHelper
	{
		/// <summary>
		/// The fallback covers only two array names: "System.Double[]" is stripped to "Double" and
		/// returns double[]. Any other unresolved name returns null.
		/// </summary>
		public static Type FindType(Assembly asm, string sScalar)
		{
			Type t = asm.GetType(sScalar);

			if (t != null)
			{
				return t;
			}
			else if (sScalar.EndsWith("[]") && sScalar.StartsWith("System."))
			{
				sScalar = sScalar.Substring("System.".Length, sScalar.Length - "System.".Length - "[]".Length);
				if (sScalar == "Int32")
					return typeof (int[]);
				else if (sScalar == "Double")
					return typeof (double[]);
			}

			return null;
		}

		/// <summary>
		/// The callback gets the first chance and wins if it sets Object. Otherwise the
		/// parameterless constructor is used, public or not. An array type with no constructor
		/// yields an empty array of its element type, looked up in the array's own assembly, or
		/// null if that element type is not found.
		/// </summary>
		public static object CreateInstance(Type sType, EventHandler d)
		{
			if (d != null)
			{
				CreateSerializedObjectEventArgs e = new CreateSerializedObjectEventArgs(sType);
				d(null, e);
				object _over = e.Object;
				if (_over != null)
					return _over;
			}

			ConstructorInfo ci = sType.GetConstructor(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public, null, new Type[0], null);
			if (ci == null)
			{
				string s = sType.FullName;
				if (s.EndsWith("[]"))
				{
					s = s.Substring(0, s.Length - 2);

					// handle array types
					if (s.StartsWith("System."))
					{
						if (s == "System.Int32")
							return new int[0];
						else if (s == "System.Double")
							return new double[0];
					}
					Type et = sType.Assembly.GetType(s);
					if (et != null)
						return Array.CreateInstance(et, 0);
				}
				return null;
			}
			return ci.Invoke(BindingFlags.Default, null, new object[0], null);
		}

		public static Assembly ResolveAssembly(string s, PersFlags flags, Assembly asmThis)
		{
			bool bBorders = (flags & PersFlags.Borders) != 0 ? true : false;
			bool bIntBase = false;

			bIntBase = (flags & PersFlags.InternetBase) != 0 ? true : false;
			return ResolveAssemblyName(s, bBorders, bIntBase, asmThis);
		}

		/// <summary>
		/// Only the text before the first comma is used. Known names map to already loaded
		/// assemblies, reached through a type they contain. With InternetBase, every ".Server" in a
		/// name ending with it becomes ".WinForms". Any other name is loaded with a fixed version,
		/// key and culture suffix appended, and Assembly.Load throws if that load fails.
		/// </summary>
		public static Assembly ResolveAssemblyName(string s, bool bBorders, bool bIntBase, Assembly asmThis)
		{
			string sOrigAssembly = s;
			int nDelim = s.IndexOf(',');
			string sVersionInfo = ", Version=6.2.1342.0, PublicKeyToken=a1878e2052c08dce, Culture=Neutral";

			if (nDelim != -1)
			{
				sOrigAssembly = s.Substring(0, nDelim);
			}

			if (sOrigAssembly == "System.Drawing")
				return System.Drawing.Color.Empty.GetType().Assembly;

			if (sOrigAssembly == "System.Windows.Forms")
				return System.Windows.Forms.BorderStyle.None.GetType().Assembly;

			if (bIntBase && sOrigAssembly.EndsWith(".Server"))
			{
				sOrigAssembly = sOrigAssembly.Replace(".Server", ".WinForms");
			}

			if (sOrigAssembly == "ChartFX.Internet.Base" ||
				sOrigAssembly == "zChartFX.Base")
				return SysaVo.ChartFX.Base.AttributeCode.action.GetType().Assembly;

			if (sOrigAssembly == "ChartFX.Internet.Borders")
				return asmThis;

			if (sOrigAssembly == "ChartFX.Base")
				return SysaVo.ChartFX.Base.AttributeCode.action.GetType().Assembly;

			if (sOrigAssembly == "ChartFX.Borders")
				return SysaVo.ChartFX.Borders.ImageBorderType.Default.GetType().Assembly;

			s = sOrigAssembly + sVersionInfo;
			return Assembly.Load(s);
		}

		/// <summary>
		/// Uses IList when available; otherwise it calls a public method named Clear through
		/// reflection. The result is false only when no such method exists.
		/// </summary>
		internal static bool ClearCollection(object objCollection)
		{
			if (objCollection is IList)
			{
				((IList) objCollection).Clear();
				return true;
			}
			MethodInfo clear = objCollection.GetType().GetMethod("Clear");
			if (clear == null)
				return false;
			clear.Invoke(objCollection, BindingFlags.Default, null, new object[0], null);
			return true;
		}

		/// <summary>
		/// Same strategy as ClearCollection, with a public Add method that takes the object as its
		/// single argument.
		/// </summary>
		internal static bool AddToCollection(object objCollection, object obj)
		{
			if (objCollection is IList)
			{
				((IList) objCollection).Add(obj);
				return true;
			}
					
			MethodInfo add = objCollection.GetType().GetMethod("Add");
			if (add == null)
				return false;
			add.Invoke(objCollection, BindingFlags.Default, null, new object[] { obj }, null);
			return true;
		}
	}

	internal sealed class NullPersistence : IPersistBase
	{
		private PersFlags m_flags = PersFlags.Default;
		private int m_nFileContents = 0;
		private int m_nFileVersion;
		private System.Globalization.CultureInfo _culture;

		internal NullPersistence()
		{
			_culture = System.Globalization.CultureInfo.InvariantCulture;
		}

		/// <summary>
		/// Every value overload ignores the stored state and hands back the default.
		/// </summary>
		public bool Serialize(string sName, ref bool b, bool bDefault)
		{
			b = bDefault;
			return true;
		}

		public bool Serialize(string sName, ref int n, int nDefault)
		{
			n = nDefault;
			return true;
		}

		public bool Serialize(string sName, ref short n, short nDefault)
		{
			n = nDefault;
			return true;
		}

		public bool Serialize(string sName, ref double d, double dDefault)
		{
			d = dDefault;
			return true;
		}

		public bool Serialize(string sName, ref float f, float fDefault)
		{
			f = fDefault;
			return true;
		}

		public bool Serialize(string sName, ref string s, string sDefault)
		{
			s = sDefault;
			return true;
		}

		public bool Serialize(string sName, ref Color clr, Color clrDefault)
		{
			clr = clrDefault;
			return true;
		}

		/// <summary>
		/// The image is left as passed.
		/// </summary>
		public bool Serialize(string sName, ref Image img, ObjFlags flags)
		{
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
		{
			return Serialize(sName, ref img, 0);
		}

		public object SerializeAsFont(string sName, object objFont, ObjFlags flags)
		{
			return objFont;
		}
		
		/// <summary>
		/// The passed value is ignored; the default is returned.
		/// </summary>
		public System.Enum Serialize(string sName, System.Enum obj, System.Enum objDefault)
		{
			return objDefault;
		}

		/// <summary>
		/// Recurses in load mode, so nested IPersistable objects also take defaults; the same
		/// instance comes back, and null stays null.
		/// </summary>
		public object Serialize(string sName, object obj, string sType, ObjFlags flags)
		{
			if (obj != null)
			{
				IPersistable persSub = obj as IPersistable;
				if (persSub != null)
					persSub.Serialize(false, this);
			}
			return obj;
		}

		public PersFlags Flags
		{
			get
			{
				return m_flags;
			}
			set
			{
				m_flags = value;
			}
		}

		public int FileContents
		{
			get
			{
				return m_nFileContents;
			}
			set
			{
				m_nFileContents = value;
			}
		}

		/// <summary>
		/// Uses the same backing field as FileContents, so setting either one changes both.
		/// </summary>
		public int FileMask
		{
			get
			{
				return m_nFileContents;
			}
			set
			{
				m_nFileContents = value;
			}
		}

		public int FileVersion
		{
			get
			{
				return m_nFileVersion;
			}
			set
			{
				m_nFileVersion = value;
			}
		}

		public System.Globalization.CultureInfo Culture
		{
			get
			{
				return _culture;
			}
			// Assignments are ignored; the culture stays invariant.
			set
			{
			}
		}

		/// <summary>
		/// Start, End and element calls do nothing and report success.
		/// </summary>
		public bool Start(object objMain, string sSignature, PersFlags flagsInit, EventHandler createDelegate)
		{
			return true;
		}

		public void End()
		{
		}

		public bool CanSerialize(string sName)
		{
			return true;
		}

		public EventHandler CreateDelegate
		{
			get
			{
				return null;
			}
			set
			{
				// ignore setting
			}
		}

		#region IPersistBase Members


		public bool OpenElement(string name)
		{
			return true;
		}

		public void CloseElement()
		{
		}

		#endregion
	}


}
