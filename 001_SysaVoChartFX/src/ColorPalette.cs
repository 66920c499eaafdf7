using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Text;
using System.Reflection;
using SysaVo.ChartFX.Base;
using System.IO;
using System.Resources;
using System.Globalization;
namespace SysaVo.ChartFX
{
	/// <summary>
	/// Palette of 49 colours, a 16-entry series map and a 27-entry element map, each map holding
	/// indexes into the colour table or special codes.
	/// </summary>
	internal sealed partial class ColorPalette: IPersistable  
	{	// Constructor
		public ColorPalette()
		{
		}

		// Construct de bonnes couleurs
		public ColorPalette(string sName)
		{
			Load(sName);
		}

		void IPersistable.Serialize(bool bSaving, IPersistBase pb)
		{	// We remember if it's a user palette
			pb.Serialize("User", ref IsUserPalette, false);
			// A user palette carries its own colour and map arrays; a standard palette stores only
			// its name and is rebuilt from resources on load.
			if (IsUserPalette)
			{
				pColors = (Color[])pb.Serialize("Colors", (object)pColors, null, ObjFlags.Optional);
				pSeries = (byte[])pb.Serialize("Series", (object)pSeries, null, ObjFlags.Optional);
				pElems = (byte[])pb.Serialize("Elem", (object)pElems, null, ObjFlags.Optional);
			}else
			{	// else serialize it as a standard palette
				pb.Serialize("Name", ref mName, String.Empty);
				if (!bSaving)
					Load(mName);
			}
		}
		// Returns the current name
		public string PaletteName
		{
			get{return mName;}
		}
		// Return the color corresponding to one element
		public Color ResolveColor(ElementColor nElem, Color clDefault)
		{	
			if (clDefault.IsEmpty)
			{
				// Element codes below 49 index the colour table; codes from 242 up map to system
				// colours, and any other code gives black.
				byte b = pElems[(int)nElem];
				if (b < 49)
					return pColors[b];
				switch(b)
				{
					case 255://Transparent
						return Color.Transparent;
					case 254://bg
						return SystemColors.Window;
					case 253://3dface
						return SystemColors.Control;
					case 252://threeddkshadow
						return SystemColors.ControlDark;
					case 251://bt
						return SystemColors.WindowText;
					case 250://btface
						return SystemColors.ControlText;
					case 249://threedhilight
						// In high contrast mode the light shades fall back to Control so they stay
						// distinct from the window colour.
						return DrawingUtils.HighContrastMode? SystemColors.Control: SystemColors.ControlLight;
					case 248://threedhilightlight
						return DrawingUtils.HighContrastMode? SystemColors.Control: SystemColors.ControlLightLight;
					case 247://threeddkshadow
						return SystemColors.ControlDarkDark;
					case 246://active caption
						return SystemColors.ActiveCaption;
					case 245://captiontext
						return SystemColors.ActiveCaptionText;
					case 244://highlight
						return SystemColors.Highlight;
					case 243://highlighttext
						return SystemColors.HighlightText;
					case 242://activecaptiondim
						return DrawingUtils.ColorWithAlpha(32,SystemColors.Highlight);
					default:
						return Color.Black;
				}
			}
			return clDefault;
		}
		// Return the color corresponding to one series
		public Color SeriesColor(int nSeries)
		{
			// Series indexes wrap every 16, so series 17 gets the colour of series 1; a negative
			// index gives Color.Empty.
			return nSeries < 0? Color.Empty: pColors[pSeries[nSeries % 16]];
		}
		// Returns the colors
		public Color[] Colors
		{
			get{return pColors;}
		}

		// Loads the named palette, falling back to the default one
		private void Load(string sName)
		{
			// If the named palette or its sub-palette is not found, the default palette is loaded
			// instead.
			if (!Parse(sName))
				Parse("Default");
		}
		
		// Charge les couleurs designees par le nom
		private bool Parse(string sName)
		{
			mName = sName;
			bool bLoop;
			string sSub;
			int i, j;
			// On decide dans quel resource on va chercher l'info
			byte[] b1 = GetResource(sName, out sSub);
			if (b1 == null)
				return false;
			pColors = new Color[49];
			i = j = 0;
			for (; i<49; i++)
			{
				pColors[i] = Color.FromArgb((int)b1[j],(int)b1[j+1],(int)b1[j+2]);
				j += 3;
			}		
			// Current elements
			int nLen = b1.Length;
			StringBuilder sb = new StringBuilder(20);
			bLoop = true;
			while(bLoop)
			{	// See if it matches the subpalette
				sb.Length = 0;
				// Running past the end without a matching sub-palette name makes the load fail.
				if (++j > nLen)
					return false;
				while(j<nLen && b1[j] != '.')
					sb.Append((char)b1[j++]);
				j++;
				// With no sub-palette name, the first record is taken.
				bLoop = sSub != null && String.Compare(sb.ToString(), sSub, true, CultureInfo.InvariantCulture) != 0;
				if (!bLoop)
					break;
				// loop -> next element
				j += 43;
			};
			// Get indirect palette (16 bytes)
			pSeries = new byte[16];
			for (i=0; i<16; i++)
				pSeries[i] = b1[j++];
			// Get element indirect colors
			int nElements = 27;
			pElems = new byte[nElements];
			for (i=0; i<nElements; i++)
				pElems[i] = b1[j++];
			return true;
		}
		private byte[] GetResource(string sName, out string sSubPalette)
		{
			string[] s;
			string sSub;
			// A dot splits "Palette.Sub" into the resource "Palette.pal" and the sub-palette
			// "Sub".
			int i = sName.LastIndexOf('.');
			// loads a factory palette
			if (i == -1)
			{	// "Classic"
				s = null;
				sSub = sName + ".pal";
				sSubPalette = null;
			}else
			{	// "Classic.Desert"
				s = new String[2];
				s[0] = sName.Substring(0,i);
				s[1] = s[0] + ".pal";
				sSub = s[1];
				sSubPalette = sName.Substring(i+1);
			}
			byte[] b1 = ChartCore.acv != null ? (byte[])DrawingUtils.GetResourceString(sSub, true) : null;
			if (b1 == null)
				b1 = ReadEmbeddedPalette(sSub);
			if (b1 == null)
			{	// Try to find in an external assembly
				try
				{
					string sRes = sName;
					// External form: "assembly|baseName|resource|sub" for an assembly resource, or
					// "file|resource[|sub]" for a resource file; a palette read this way is marked
					// as a user palette.
					string[] ss = sRes.Split(new char[] {'|'});
					if (ss.Length >= 2)
					{	// Load the Assy
						ResourceSet rs = null;
						if (ss.Length == 4)
						{
							Assembly a = Assembly.Load(ss[0]);
							ResourceManager rm = new ResourceManager(ss[1], a, null);
							rs = rm.GetResourceSet(CultureInfo.InvariantCulture, true, true);		
							b1 = (byte[])DrawingUtils.GetResourceObject(rs, ss[2], true);
							sSubPalette = ss[3];
						}
						if (b1 == null)
						{
							if (ss.Length >= 3)
								sSubPalette = ss[2];
							else
								sSubPalette = null;
							rs = new ResourceSet(ss[0]);	
							b1 = (byte[])DrawingUtils.GetResourceObject(rs, ss[1], true);
							IsUserPalette = true;
						}
						if (rs != null)
							rs.Close();
					}
				}catch(FileNotFoundException){}
				catch(InvalidCastException){}
			}
			return b1;
		}
		// Loads it from the file, its element index in the table of elements
		internal void LoadSeriesNames(string sName, string[] aSubRes, int[] aElemIndex)
		{
			string sSub;
			// Loads the values
			byte[] b1 = GetResource(sName, out sSub);
			if (b1 == null)
				return;
			int nLen = b1.Length;
			// Start of the first record name, just after the 147 colour bytes.
			int j = 147;
			StringBuilder sb = new StringBuilder(20);
			for (int nElem = 0; j<nLen; nElem++)
			{	// Retrieve element name
				sb.Length = 0;
				for (j++; j<nLen && b1[j] != '.'; j++)
					sb.Append((char)b1[j]);
				// Set it
				if (aElemIndex[nElem] != -1)
					aSubRes[aElemIndex[nElem]] = String.Format("{0}.{1}", sName, sb);
				// Moves past the '.' and the 43 map bytes so the loop increment lands on the next
				// name.
				j += 44;
			}
		}

		private const short cAttribs = 16;
		private const short cElements = 49;
		private string mName;
		private Color[]	pColors;
		private byte[] pSeries;
		private byte[] pElems;
		internal bool IsUserPalette;
	}
}
