/*
 * Static helpers shared across the chart: bevel and contrast shading, angle and ellipse geometry,
 * rectangle fitting and alignment, persistence of flags, cultures and links through IPersistBase,
 * and Windows Forms chores such as clipboard, combo filling and mouse translation. The methods
 * shown keep no fields of their own. The bevel colour routines feed GetBorderEffectColor,
 * GetContrastingColor and FillAndFrameRectangle, and PolarToCartesian feeds GetAngleToPoint and
 * its rounded variant. CopyToClipboard keeps the clipboard call order open, empty, set, close.
 */
using System;
using System.Windows.Forms;
using System.Security;
using System.Collections;
using System.Reflection;
using System.Globalization;
using System.Resources;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using SysaVo.ChartFX.Base;
using System.Runtime.InteropServices;

namespace SysaVo.ChartFX
{
	internal partial class DrawingUtils
	{
		/// <summary>
		/// Raw user32 clipboard entry points used by CopyToClipboard; each returns nonzero on
		/// success.
		/// </summary>
		[DllImport("user32", EntryPoint="SetClipboardData")]
		public static extern int SetClipboardData(int format, IntPtr hMem);

		[DllImport("user32", EntryPoint="OpenClipboard")]
		public static extern int OpenClipboard(IntPtr hwnd);

		[DllImport("user32", EntryPoint="CloseClipboard")]
		public static extern int CloseClipboard();

		[DllImport("user32", EntryPoint="EmptyClipboard")]
		public static extern int EmptyClipboard();

		internal const double SqrtHalf = 0.7071;
		/// <summary>
		/// 0.7071 is a four-decimal approximation of the square root of one half.
		/// </summary>
		internal const double SqrtHalfRounded = 0.7071;

		/// <summary>
		/// Equal to double.MaxValue.
		/// </summary>
		internal const double DoubleMax = 1.7976931348623157e+308;
		internal const double DoubleMin = -1.79769313486231e+308;

		internal const short LevelZero = 0;
		internal const short LevelOne = 1;
		internal const short LevelTwo = 2;
		internal const short LevelThree = 3;

		internal const short LevelFour = 4;
		internal const short LevelFive = 5;

		internal const int DefaultPadding = 8;

		internal const string DefaultFontFamily = "Arial";

		
		internal static void CopyRectangle(out Rectangle a, ref Rectangle b)
		{
			a = b;
		}

		/// <summary>
		/// Multiplies in 64 bits so a*b cannot overflow before the division: 100000*100000/1000
		/// gives 10,000,000 where an int product would wrap. Division truncates toward zero, and a
		/// c of zero throws DivideByZeroException.
		/// </summary>
		internal static int MultiplyDivide(int a, int b, int c)
		{
			long r = (long) a*b;
			return (int)(r/c);
		}

		internal static void SwapInts(ref int a, ref int b)
		{
			int tmp = a;
			a = b;
			b = tmp;
		}

		internal static void SwapDoubles(ref double a, ref double b)
		{
			double tmp = a;
			a = b;
			b = tmp;
		}

		/// <summary>
		/// Turns a DockArea into a one-bit flag by shifting 1 left by its numeric value, so a value
		/// of 3 yields 8.
		/// </summary>
		internal static SetPropFlag DockAreaToFlag(DockArea da)
		{
			return ((SetPropFlag)(1 << (int)da));
		}

		internal static Font CreateDefaultFont()
		{
			return new Font("Arial",8,FontStyle.Regular);
		}

		/// <summary>
		/// In high contrast mode the 4 and 8 bits are cleared from flags before they are applied;
		/// otherwise flags pass through unchanged.
		/// </summary>
		internal static void ApplySmoothing(IGraphicsEx gr, SmoothFlags flags)
		{
			if (HighContrastMode == true)
			{
				flags = (SmoothFlags)((int)flags & ~(4|8));
			}
			gr.Smooth = flags;
		}

		/// <summary>
		/// Visits the object before its members: anything implementing IRequiresDisplayInfo
		/// receives info, and if it is also enumerable each element is handled the same way, to any
		/// depth. Null entries are skipped.
		/// </summary>
		internal static void SetDisplayInfoRecursive(object obj, IDisplayInfo info)
		{
			if (obj == null)
				return;

			IRequiresDisplayInfo rdi = obj as IRequiresDisplayInfo;
			if (rdi != null)
				rdi.SetDisplayInfo(info);

			IEnumerable ienum = obj as IEnumerable;
			if (ienum != null)
			{
				foreach (object o in ienum)
					SetDisplayInfoRecursive(o, info);
			}
		}

		/// <summary>
		/// Each element receives the current counter before it is bumped, so the first child shares
		/// its container's number: a collection at 5 with three children gives them 5, 6 and 7, and
		/// each child's own elements start again from that child's number.
		/// </summary>
		internal static void SetPositionRecursive(object obj, int position)
		{
			IPositionable tr = obj as IPositionable;
			if (tr != null)
				tr.Position = position;

			IEnumerable ienum = obj as IEnumerable;
			if (ienum != null)
			{
				foreach (object o in ienum)
					SetPositionRecursive(o, position++);
			}
		}

		/// <summary>
		/// The boolean written or read is the flag bit when bChecked is true and its inverse when
		/// bChecked is false. Afterwards the bit is set exactly when the serialized value equals
		/// bChecked. Example with bChecked false: a set flag is written as false, and reading false
		/// back sets it again.
		/// </summary>
		internal static uint SerializeFlag(IPersistBase container, string name, uint flags, 
			uint flag, bool bDefault, bool bChecked)
		{
			bool value = (flags & flag) != 0;
			if (bChecked == false)
				value = !value;
			container.Serialize(name, ref value, bDefault);
			if (value == false)
				bChecked = !bChecked;
			if (bChecked)
				flags |= flag;
			else
				flags &= ~flag;
			return flags;
		}

		/// <summary>
		/// Multiplies by pi/180, so 180 gives pi.
		/// </summary>
		internal static double DegreesToRadians(double radians)
		{
			return radians*Math.PI/180.0;
		}

		internal static double RadiansToDegrees(double degr)
		{
			return degr*180.0/Math.PI;
		}

		/// <summary>
		/// Applies the upper bound before the lower, so when min exceeds max the result is min.
		/// </summary>
		internal static int ClampInt(int value, int min, int max)
		{
			value = Math.Min(value, max);
			value = Math.Max(value, min);
			return value;
		}

		/// <summary>
		/// Gives the adornment the first chance to paint the background through a fresh PaintInfo
		/// carrying host and colour. Only when there is no adornment, or its result lacks the
		/// Completed bit, is rect filled with a solid brush of clr.
		/// </summary>
		public static void DrawAdornmentBackground(IGraphicsEx gr, ref Rectangle rect, IAdornment adornment, Color clr, IAdornmentHost host)
		{
			if (adornment != null)
			{
				PaintInfo paintInfo = new PaintInfo();
				paintInfo.gx = gr;
				paintInfo.adornmentInfo.host = host;
				paintInfo.adornmentInfo.clrBack = clr;
				AdornmentItemResult retVal = (AdornmentItemResult)adornment.Draw(AdornmentItem.Background,
					gr, ref rect, ref paintInfo.adornmentInfo, ref paintInfo);
				if ((retVal & AdornmentItemResult.Completed) != 0)
					return;
			}

			Brush brBack = new SolidBrush(clr);
			gr.FillRectangle(brBack, rect);
			brBack.Dispose();
		}

		/// <summary>
		/// Makes the same decision as DrawAdornmentBackground but passes the caller's PaintInfo by
		/// reference, so anything the adornment writes into pi stays visible to the caller.
		/// </summary>
		internal static void DrawAdornmentFallback(ref PaintInfo pi, ref Rectangle rect, IAdornment adornment, Color clr)
		{
			if (adornment != null)
			{
				AdornmentItemResult retVal = (AdornmentItemResult)adornment.Draw(AdornmentItem.Background,
					pi.gx, ref rect, ref pi.adornmentInfo, ref pi);
				if ((retVal & AdornmentItemResult.Completed) != 0)
					return;
			}

			Brush brBack = new SolidBrush(clr);
			pi.gx.FillRectangle(brBack, rect);
			brBack.Dispose();
		}

		/// <summary>
		/// Compares TwoLetterISOLanguageName exactly against these five codes; any other culture,
		/// the invariant one included, gives false.
		/// </summary>
		internal static bool IsRightToLeftCulture(CultureInfo cultureInfo)
		{
			return "ar" == cultureInfo.TwoLetterISOLanguageName || 
				"he" == cultureInfo.TwoLetterISOLanguageName || 
				"fa" == cultureInfo.TwoLetterISOLanguageName || 
				"ur" == cultureInfo.TwoLetterISOLanguageName || 
				"syr" == cultureInfo.TwoLetterISOLanguageName;
		}

		/// <summary>
		/// Picks one of clr's bevel colours. Sunken takes the lighter 9/8 shade, and Flat and
		/// Raised take the darker 6/8 shade. Highlighted lightens colours with brightness under 0.5
		/// and darkens the rest. Any other effect yields Transparent.
		/// </summary>
		internal static Color GetBorderEffectColor(BorderEffect bordereffect, Color clr)
		{
			Color clrMidLight;
			Color clrMidDark;
			Color clrLightLow;
			Color clrLightHigh;
			GetBevelColors(clr, out clrMidLight, out clrMidDark, out clrLightLow, out clrLightHigh); 
			switch (bordereffect)
			{
				case BorderEffect.Sunken:
					return clrLightLow;
				case BorderEffect.Flat:
				case BorderEffect.Raised:
					return clrMidDark;
				case BorderEffect.Highlighted:
					if (GetBrightness(clr) < 0.5)
						return clrLightLow;
					else
						return clrMidDark;
				default:
					return Color.Transparent;
			}
		}

		internal static void DrawImageByMode(IGraphicsEx gr, ref Rectangle r, Image image, ImageMode imageMode, Color clrBack, float alpha)
		{
			int i, j;
			Size size;
			// Only these five modes draw; any other value draws nothing.
			switch (imageMode)
			{
				case ImageMode.Stretch:
					gr.DrawImage(image, r);
					break;
				case ImageMode.Copy:
					gr.DrawImage(image, r.Left, r.Top);
					break;
				// Tiles from the top-left corner in steps of the image size, so the last column
				// and row can reach past r.
				case ImageMode.Fill:
					size = image.Size;
					for (j = r.Top; j < r.Bottom; j += size.Height)
						for (i = r.Left; i < r.Right; i += size.Width)
							gr.DrawImage(image, i, j);
					break;
				// The offset is half the size difference, which turns negative and centres the
				// overhang when the image is larger than r.
				case ImageMode.Center:
					size = image.Size;
					gr.DrawImage(image, r.Left+(r.Width - size.Width)/2, r.Top+(r.Height - size.Height)/2);
					break;
				case ImageMode.LightBack:
					DrawFadedImage(gr, image, r, clrBack, alpha);
					break;
			}
		}

		internal static object GetResourceString(string name, bool bMandatory)
		{
            return GetResourceObject(ChartCore.acv, name, bMandatory);
		}

		/// <summary>
		/// The second argument asks GetObject for a case-insensitive lookup, and a missing name
		/// comes back as null.
		/// </summary>
		internal static object GetResourceObject(ResourceSet resources, string name, bool bMandatory)
		{
			object retVal = resources.GetObject(name,true);
			if (retVal == null)
				return null;
			return retVal;
		}

		/// <summary>
		/// Adds 1 before scaling, so 255 becomes 256*7/8 = 224 and 256*6/8 = 192, while 0 stays 0.
		/// Alpha is kept.
		/// </summary>
		internal static void GetBevelShades(Color clr, out Color clrMidLight, out Color clrMidDark)
		{
			int r = clr.R+1;
			int g = clr.G+1;
			int b = clr.B+1;
			clrMidLight = ColorFromArgb(clr.A, (r*7)/8, (g*7)/8, (b*7)/8);
			clrMidDark = ColorFromArgb(clr.A, (r*6)/8, (g*6)/8, (b*6)/8);
		}

		/// <summary>
		/// Brightens by 9/8 and 10/8, with each channel capped at 255: 200 gives 225 and 250, 240
		/// gives 255 for both, and 0 stays 0.
		/// </summary>
		internal static void GetBevelHighlights(Color clr, out Color clrLightLow, out Color clrLightHigh)
		{
			int r = clr.R;
			int g = clr.G;
			int b = clr.B;
			clrLightLow = ColorFromArgb(clr.A, Math.Min(255,(r*9)/8), Math.Min(255,(g*9)/8), Math.Min(255,(b*9)/8));
			clrLightHigh = ColorFromArgb(clr.A, Math.Min(255,(r*10)/8), Math.Min(255,(g*10)/8), Math.Min(255,(b*10)/8));
		}

		internal static void GetBevelColors(Color clr,
			out Color clrMidLight, out Color clrMidDark,
			out Color clrLightLow, out Color clrLightHigh)
		{
			GetBevelShades(clr, out clrMidLight, out clrMidDark);
			GetBevelHighlights(clr, out clrLightLow, out clrLightHigh);
		}

		/// <summary>
		/// Repeatedly steps clr one bevel shade away from its start. It goes darker (6/8) when the
		/// original brightness is 0.5 or above and lighter (9/8) otherwise. oldBrightness is never
		/// updated, so the direction stays fixed and each new brightness is measured against the
		/// original. The loop stops once the gap exceeds limit, or after five steps. A pure black
		/// input stays black, since scaling 0 leaves 0.
		/// </summary>
		internal static Color GetContrastingColor(Color clr, float limit)
		{
			Color clrMidLight;
			Color clrMidDark;
			Color clrLightLow;
			Color clrLightHigh;
			float oldBrightness = clr.GetBrightness();
			for (int i = 0; i < 5; i++)
			{
				GetBevelColors(clr, out clrMidLight, out clrMidDark,
					out clrLightLow, out clrLightHigh);
				clr = oldBrightness >= 0.5?clrMidDark:clrLightLow;
				float newBrightness = clr.GetBrightness();
				if (Math.Abs(newBrightness-oldBrightness) > limit)
					break;
			}
			return clr;
		}

		/// <summary>
		/// Adds delta to just the coordinate or size named by setPropFlag; All and any other flag
		/// leave r unchanged.
		/// </summary>
		internal static void InflateByFlag(ref Rectangle r, SetPropFlag setPropFlag, int delta)
		{
			switch (setPropFlag)
			{
				case SetPropFlag.X:
					r.X += delta;
					break;
				case SetPropFlag.Y:
					r.Y += delta;
					break;
				case SetPropFlag.Width:
					r.Width += delta;
					break;
				case SetPropFlag.Height:
					r.Height += delta;
					break;
				case SetPropFlag.All:
					break;
			}
		}

		/// <summary>
		/// For each of the first four slots, the suggesting rectangle replaces the suggested one
		/// when it is narrower or shorter. Both arrays need at least four entries, or indexing
		/// throws IndexOutOfRangeException.
		/// </summary>
		internal static void MaxRectangles(Rectangle[] rsuggested, Rectangle[] rsuggesting)
		{
			for (int i = 0; i < 4; i++)
			{
				if (rsuggesting[i].Width < rsuggested[i].Width ||
					rsuggesting[i].Height < rsuggested[i].Height)
					rsuggested[i] = rsuggesting[i];
			}
		}

		/// <summary>
		/// Converts both rectangles from origin and size to left, top, right and bottom edges, with
		/// right and bottom equal to X+Width and Y+Height, before handing them to SK.
		/// </summary>
		internal static Rectangle[] GetRectangleDistances(ref Rectangle rUnion, ref Rectangle rCover, int checkLimit2)
		{
			RECT rUni = new RECT();
			rUni.left = rUnion.X;
			rUni.top = rUnion.Y;
			rUni.right = rUni.left+rUnion.Width;
			rUni.bottom = rUni.top+rUnion.Height;
			RECT rCov = new RECT();
			rCov.left = rCover.X;
			rCov.top = rCover.Y;
			rCov.right = rCov.left+rCover.Width;
			rCov.bottom = rCov.top+rCover.Height;
			return SK(ref rUni, ref rCov, checkLimit2);
		}

		/// <summary>
		/// Brings the angle into 0..360 by whole turns: 725 becomes 5 and -30 becomes 330. 360
		/// itself stays 360, since only values above it are reduced.
		/// </summary>
		internal static void NormalizeAngle(ref double value)
		{
			while (value > 360)
				value = value-360;
			while (value < 0)
				value = value+360;
		}

		/// <summary>
		/// Recovers the angle in degrees of the point that PolarToCartesian places at radiuds
		/// degrees on an ellipse with radii xrad and yrad. Equal radii give back the input: 300
		/// with radius 10 gives x 5 and y -8.66, atan -60, then +360 = 300. Unequal radii shift it:
		/// 45 on radii 20 and 10 gives atan(7.07/14.14) = 26.57. Negative results wrap to positive
		/// only when radiuds is positive.
		/// </summary>
		internal static double GetAngleToPoint(double radiuds, int xrad, int yrad)
		{
			double retVal;
			double x;
			double y;
			PolarToCartesian(radiuds, xrad, yrad, 0, 0, out x, out y);
			// Atan covers only -90..90, so points left of the origin need the extra 180.
			if (x != 0)
			{
				retVal = RadiansToDegrees(Math.Atan(y/x));
				if (x < 0)
					retVal += 180;
			}
			else
			{
				// On the vertical axis y/x is undefined, so the angle is taken as 90 or -90 by the
				// sign of y.
				retVal = y<0?-90:90;
			}
			if (retVal < 0 && radiuds > 0)
				retVal += 360;
			return retVal;
		}

		/// <summary>
		/// Treats radius as an angle in degrees and returns the point at that angle on an
		/// axis-aligned ellipse with radii xradius and yradius, centred at (xoff, yoff). Because y
		/// is added rather than subtracted, increasing angles turn clockwise on a surface whose y
		/// axis points down.
		/// </summary>
		internal static void PolarToCartesian(double radius, int xradius, int yradius, int xoff, int yoff, out double x, out double y)
		{
			double sinus, cosinus;
			double rad = DegreesToRadians(radius);
			sinus = Math.Sin(rad);
			cosinus = Math.Cos(rad);
			if (sinus == 0 && cosinus == 0)
			{
				sinus = 0;
				cosinus = 1;
			}
			y = yoff+yradius*sinus;
			x = xoff+xradius*cosinus;
		}

		/// <summary>
		/// Floor of value plus 0.5 rounds halves upward: 2.5 becomes 3 and -2.5 becomes -2.
		/// </summary>
		internal static void PolarToCartesianRounded(double radius, int xradius, int yradius, int xoff, int yoff, out int x, out int y)
		{
			double dx;
			double dy;
			PolarToCartesian(radius, xradius, yradius, xoff, yoff, out dx, out dy);
			y = (int)Math.Floor(dy+0.5);
			x = (int)Math.Floor(dx+0.5);
		}

		/// <summary>
		/// Shifts the point by the ellipse centre and takes the ellipse's polar radius R in the
		/// direction of the point. It returns R minus the point's distance from the centre, which
		/// is positive inside the ellipse and negative outside: radii 10 and 10 with the point
		/// (3,4) from the centre give 10 - 5 = 5. A point on a horizontal or vertical line through
		/// the centre returns the larger radius instead.
		/// </summary>
		private static double GetEllipseDistance(int width, int height, int offx, int offy, int rx, int ry)
		{
			double retVal = 0;
			double angle;
			double temp;
			width -= offx;
			height -= offy;
			if (width == 0 || height == 0)
				return Math.Max(rx, ry);
			// Atan of height/width loses the quadrant, but only squared sine and cosine are used,
			// so R is the same in all four quadrants.
			angle = (double)height/(double)width;
			retVal = Math.Atan(angle);
			double cosA = Math.Cos(retVal);
			double sinA = Math.Sin(retVal);
			double tempX = (double)rx*(double)rx;
			double tempY = (double)ry*(double)ry;
			double R = Math.Sqrt(tempX*tempY/(tempX*sinA*sinA + tempY*cosA*cosA));
			temp = Math.Sqrt(width*width+height*height);
			return R-temp;
		}

		/// <summary>
		/// Tests each corner of rectLimiting against the ellipse inscribed in rectLimited. If any
		/// corner lies outside, it returns false and leaves rectLimiting alone. Otherwise it shifts
		/// rectLimiting by half the smallest corner margin in the direction of angle. Here angle is
		/// in radians, since it goes straight to Math.Cos and Math.Sin.
		/// </summary>
		internal static bool MoveRectangleToEdge(ref Rectangle rectLimiting, ref Rectangle rectLimited, double angle)
		{
			int rx = rectLimited.Width/2;
			int ry = rectLimited.Height/2;
			int offx, offy;
			offx = (rectLimited.X+rectLimited.Right)/2;
			offy = (rectLimited.Y+rectLimited.Bottom)/2;
			double temp;
			double retVal = GetEllipseDistance(rectLimiting.Right, rectLimiting.Y, offx, offy, rx, ry);
			if (retVal < 0)
				return false;
			temp = retVal;
			retVal = GetEllipseDistance(rectLimiting.Right, rectLimiting.Bottom, offx, offy, rx, ry);
			if (retVal < 0)
				return false;
			if (retVal < temp)
				temp = retVal;
			retVal = GetEllipseDistance(rectLimiting.X, rectLimiting.Bottom, offx, offy, rx, ry);
			if (retVal < 0)
				return false;
			if (retVal < temp)
				temp = retVal;
			retVal = GetEllipseDistance(rectLimiting.X, rectLimiting.Y, offx, offy, rx, ry);
			if (retVal < 0)
				return false;
			if (retVal < temp)
				temp = retVal;
			rectLimiting.X +=(int)(temp*Math.Cos(angle)/2);
			rectLimiting.Y +=(int)(temp*Math.Sin(angle)/2);
			return true;
		}

		/// <summary>
		/// With bRound the longer side is cut to the shorter and the square is centred on the
		/// original: 50x30 moves X by 10 and becomes 30x30. Both sides are then trimmed down to a
		/// multiple of 4 (30 becomes 28). dx and dy return the half sizes (14), and x and y the
		/// centre.
		/// </summary>
		internal static void SquareRectangle(ref Rectangle r, bool skew, out int x, out int y, out int dx, out int dy, bool bRound)
		{
			if (bRound)
			{
				if (r.Width < r.Height)
				{
					int half = (r.Height-r.Width)/2;
					r.Height = r.Width;
					r.Y += half;
				}
				else
				{
					int half = (r.Width-r.Height)/2;
					r.Width = r.Height;
					r.X += half;
				}
			}
			// X and Y are kept, so the trimmed pixels come off the right and bottom edges.
			r.Width = r.Width-r.Width%(4);
			r.Height = r.Height-r.Height%(4);
			dx = r.Width/2;
			dy = r.Height/2;
			x = (r.Right+r.Left)/2;
			y = (r.Top+r.Bottom)/2;
		}

		internal static void SwapSize(ref Size sz)
		{
			int widthTemp = sz.Width;
			sz.Width = sz.Height;
			sz.Height = widthTemp;
		}

		/// <summary>
		/// Replaces sz with the bounding box of sz rotated by angle degrees, truncated to whole
		/// pixels: 100x20 at 90 gives 20x100, and at 45 both sides come to about 84.85, stored as
		/// 84.
		/// </summary>
		internal static void GetRotatedSize(ref Size sz, int angle)
		{
			double rad = DegreesToRadians(angle);
			double sin = Math.Sin(rad);
			double cos = Math.Cos(rad);
			int height = (int)(Math.Abs(sz.Width*sin)+Math.Abs(sz.Height*cos));
			int width = (int)(Math.Abs(sz.Width*cos)+Math.Abs(sz.Height*sin));
			sz.Width = width;
			sz.Height = height;
		}

		/// <summary>
		/// Turns r a quarter turn about its centre: (0,0,100,20) becomes (40,-40,20,100) and keeps
		/// the centre at (50,10). Integer halving can move the centre by a pixel when the size
		/// difference is odd.
		/// </summary>
		internal static void SwapRectangleDimensions(ref Rectangle r)
		{
			r.X +=(r.Width-r.Height)/2;
			r.Y +=(r.Height-r.Width)/2;
			int tmp = r.Width;
			r.Width = r.Height;
			r.Height = tmp;
		}

		/// <summary>
		/// Places a box of szBBox inside rForBBox on each axis. A flip swaps the meaning of Near
		/// and Far on that axis, and Center uses integer halves of both the edges and the size. For
		/// X 0, width 100 and a 30-wide box, Near gives 0, Far gives 71 and Center gives 35.
		/// </summary>
		internal static Rectangle AlignRectangle(ref Rectangle rForBBox, ref Size szBBox, 
			StringAlignment alignH, StringAlignment alignV, 
			bool bFlipVertical, bool bFlipHorizontal)
		{
			Rectangle r;
			r = new Rectangle();
			r.Width = szBBox.Width;
			r.Height = szBBox.Height;
			switch (alignH)
			{
				case StringAlignment.Near:
					if (bFlipHorizontal)
						r.X = rForBBox.Right-szBBox.Width+1;
					else
						r.X = rForBBox.X;
					break;
				case StringAlignment.Far:
					if (bFlipHorizontal)
						r.X = rForBBox.X;
					else
						r.X = rForBBox.Right-szBBox.Width+1;
					break;
				case StringAlignment.Center:
					r.X = (rForBBox.Left+rForBBox.Right)/2-szBBox.Width/2;
					break;
			}

			switch (alignV)
			{
				case StringAlignment.Near:
					if (bFlipVertical)
						r.Y = rForBBox.Bottom-szBBox.Height+1;
					else
						r.Y = rForBBox.Y;
					break;
				case StringAlignment.Far:
					if (bFlipVertical)
						r.Y = rForBBox.Y;
					else
						r.Y = rForBBox.Bottom-szBBox.Height+1;
					break;
				case StringAlignment.Center:
					r.Y = (rForBBox.Top+rForBBox.Bottom)/2-szBBox.Height/2;
					break;
			}

			return r;
		}

		/// <summary>
		/// Writes or reads the current culture's name under "Culture", with null as the default.
		/// When bKeepCulture is false, the culture is rebuilt from that name: a null name yields a
		/// null culture, and an unknown name makes the CultureInfo constructor throw. When
		/// bKeepCulture is true, the caller's culture is left as it was.
		/// </summary>
		internal static void SerializeCulture(IPersistBase ar, bool bKeepCulture, ref CultureInfo culture)
		{
			string cultureName = culture == null?null:culture.Name;
			ar.Serialize("Culture", ref cultureName, (String) null);
			if (bKeepCulture == false)
			{
				if (cultureName != null)
					culture = new CultureInfo(cultureName);
				else
					culture = null;
			}
		}

		/// <summary>
		/// The 1e-13 nudge absorbs rounding error just below an integer, so 2.9999999999999996
		/// floors to 3 instead of 2.
		/// </summary>
		internal static double FloorWithTolerance(double a)
		{
			return Math.Floor(a+1e-13);
		}

		/// <summary>
		/// Mirrors FloorWithTolerance: 3.0000000000000004 ceils to 3 instead of 4.
		/// </summary>
		internal static double CeilingWithTolerance(double a)
		{
			return Math.Ceiling(a-1e-13);
		}

		/// <summary>
		/// The "Postback" entry is read only for non-remote archives with FileVersion below 21;
		/// otherwise false comes back without touching the archive.
		/// </summary>
		internal static bool ReadPostbackFlag(bool bRemote, IPersistBase ar)
		{
			if (bRemote == false && ar.FileVersion < 21)
			{
				bool allowPostback = false;
				ar.Serialize("Postback", ref allowPostback, false);
				return allowPostback;
			}
			return false;
		}

		/// <summary>
		/// There are three cases by archive version. From 21 on, the Link is serialized as an
		/// object. From fileMin up to 20, a Link is built from the stored "URL", with
		/// RequiresPostback set to bDefaultEnabled. Below fileMin the result is null.
		/// </summary>
		internal static Link ReadLink(bool bRemote, IPersistBase ar, object link, bool bDefaultEnabled, int fileMin)
		{
			if (ar.FileVersion >= 21)
				return (Link)ar.Serialize("Link", link, "Link", ObjFlags.None);
			if (ar.FileVersion >= fileMin)
			{
				string url = null;
				ar.Serialize("URL", ref url, (string)null);
				Link linkRetval = new Link();
				linkRetval.Url = url;
				linkRetval.RequiresPostback = bDefaultEnabled;
				return linkRetval;
			}
			return null;
		}

		/// <summary>
		/// Reading owner.Handle creates the window handle if needed. If OpenClipboard returns 0,
		/// nothing is emptied or set. Emptying must follow opening and precede setting, and closing
		/// releases the clipboard for other programs.
		/// </summary>
		public static void CopyToClipboard(Control owner, int format, IntPtr hMem)
		{
			if (OpenClipboard(owner.Handle) != 0)
			{
				EmptyClipboard();
				SetClipboardData(format, hMem);
				CloseClipboard();
			}
		}

		/// <summary>
		/// A Control supplies its own drawing surface; any other owner gets a Graphics for the
		/// screen from the null window handle.
		/// </summary>
		internal static IGraphicsEx CreateGraphicsWrapper(object owner)
		{
			Graphics g;
			Control c = owner as Control;
			if (c != null)
				g = c.CreateGraphics();
			else
				g = Graphics.FromHwnd(IntPtr.Zero);
			return new GraphicsEx(g);
		}

		/// <summary>
		/// Returns the chosen font on OK and the original font on any other result.
		/// </summary>
		internal static Font ShowFontDialog(Font font)
		{
			FontDialog fontDialog = new FontDialog();
			fontDialog.Font = font;
			if (fontDialog.ShowDialog() == DialogResult.OK)
				font = fontDialog.Font;
			return font;
		}

		internal static int GetClickCount(MouseEventArgs mea)
		{
			return mea.Clicks;
		}

		/// <summary>
		/// True only for a second click while Shift, Ctrl and Alt are all held. The modifier state
		/// comes from Control.ModifierKeys at call time, not from the event.
		/// </summary>
		internal static bool IsControlDoubleClick(MouseEventArgs mea)
		{
			return GetClickCount(mea) == 2 && (Control.ModifierKeys & (Keys.Shift | Keys.Control | Keys.Alt)) == 
				(Keys.Shift | Keys.Control | Keys.Alt);
		}

		/// <summary>
		/// Measures DPI through a throwaway Label's Graphics and truncates fractional DPI values.
		/// </summary>
		internal static void GetScreenDpi(out int dpiX, out int dpiY)
		{
			Label dummyControl = new Label();
			Graphics gr = dummyControl.CreateGraphics();
			if (gr != null)
			{
				dpiX = (int)gr.DpiX;
				dpiY = (int)gr.DpiY;
			}
			else
				dpiY = dpiX = 0;
			gr.Dispose();
			dummyControl.Dispose();
		}

		/// <summary>
		/// Maps the event position from receiver's client coordinates to its parent's by way of
		/// screen coordinates, keeping button, clicks and delta. If anything throws, for example
		/// when receiver has no parent, the original args come back unchanged.
		/// </summary>
		internal static MouseEventArgs TranslateMouseEvent(Control receiver, System.Windows.Forms.MouseEventArgs mouseEventArgsOrg)
		{
			MouseEventArgs retVal = mouseEventArgsOrg;
			try
			{
				Control parent = receiver.Parent;
				Point point = new Point(mouseEventArgsOrg.X, mouseEventArgsOrg.Y);
				point = receiver.PointToScreen(point);
				point = parent.PointToClient(point);
				retVal = new MouseEventArgs(
					mouseEventArgsOrg.Button, mouseEventArgsOrg.Clicks,
					point.X, point.Y, mouseEventArgsOrg.Delta);
			}
			catch {}
			return retVal;
		}

		/// <summary>
		/// Color equality compares more than ARGB, so only Color.Transparent itself is skipped; a
		/// zero-alpha colour built with FromArgb is still drawn.
		/// </summary>
		internal static void FillAndFrameRectangle(Graphics g, Color Base, Rectangle rect)
		{
			if (Base == Color.Transparent)
				return;
			Color darker1, darker2;

			Brush brBack;
			Pen penBorder;

			brBack = new SolidBrush(Base);
			// The border uses the darker 6/8 bevel shade of Base.
			GetBevelShades(Base, out darker1, out darker2);
			penBorder = new Pen(darker2,1);
			g.FillRectangle(brBack, rect);
			g.DrawRectangle(penBorder, rect);
			brBack.Dispose();
			penBorder.Dispose();
		}

		/// <summary>
		/// Paints a preview of the palette built from liId in layers. An outer back fill comes
		/// first, then a custom-back panel inset 8 by 3, then six series swatches laid left to
		/// right. Each swatch is a sixth of the inner width less 3, stepping by its width plus 4:
		/// an inner width of 180 gives 27-pixel swatches 31 pixels apart.
		/// </summary>
		internal static void DrawColorSwatches(Graphics graphics, Rectangle r, string liId, bool preview)
		{
			ColorPalette colorsModel = new ColorPalette(liId);
			FillAndFrameRectangle(graphics, colorsModel.ResolveColor(ElementColor.Back,Color.Empty), r);
			Rectangle rPalette = r;
			rPalette.Inflate(-8, -3);
			FillAndFrameRectangle(graphics, colorsModel.ResolveColor(ElementColor.BackCustom,Color.Empty), rPalette);
			if (preview)
				rPalette.Inflate(-2, -2);
			else
				rPalette.Inflate(-4, -3);
			rPalette.Width = rPalette.Width/6-3;
			for (int i = 0; i < 6; i++)
			{
				FillAndFrameRectangle(graphics, colorsModel.SeriesColor(i), rPalette);
				rPalette.X += rPalette.Width+4;
			}
			if (preview)
				graphics.DrawRectangle(System.Drawing.Pens.Black, r);
		}

		/// <summary>
		/// A point outside barRect shows the menu that chart.aek reports for that point, then
		/// returns. Inside it, the four bar-position commands are unchecked and the one matching
		/// the bar's dock side is checked; Floating and Hidden keep the Top default. The loop walks
		/// BarOptionsTop through BarOptionsRight as consecutive IDs, mapping each to its position
		/// with the same offset.
		/// </summary>
		internal static void ShowBarCommandMenu(Chart chart, IBarImpl bar, Point point, Rectangle barRect, CommandEventHandler ceHandler)
		{
			ICommandBar commands = chart.Commands;
			if (!barRect.Contains(point))
			{
				IUIObject uiBack = chart.aek;
				int commandMenu = uiBack.GetCommandMenu(null,point.X,point.Y);
				commands.ShowCommandMenu(null,commandMenu,bar.Control,point,null,CommandMenuFlags.Right,uiBack);
				return;
			}
			int toHighlight = (int)CommandID.BarOptionsTop;
			switch (((IBarClient)bar).Docked)
			{
				case Docked.Top:
					toHighlight = (int)CommandID.BarOptionsTop;
					break;
				case Docked.Left:
					toHighlight = (int)CommandID.BarOptionsLeft;
					break;
				case Docked.Bottom:
					toHighlight = (int)CommandID.BarOptionsBottom;
					break;
				case Docked.Right:
					toHighlight = (int)CommandID.BarOptionsRight;
					break;
				case Docked.Floating:
					break;
				case Docked.Hidden:
					break;
			}
			for (int id = (int)CommandID.BarOptionsTop; id <= (int)CommandID.BarOptionsRight; id++)
				commands.GetCommandFromPos(id-29440).Checked = false;
			commands.GetCommandFromPos(toHighlight-29440).Checked = true;
			commands.ShowCommandMenu(null, 102, bar.Control, point, ceHandler, CommandMenuFlags.Right, null);
		}

		internal static void FillComboFromEnum(ComboBox comboBox, Type type)
		{
			Array enumValues = Enum.GetValues(type);
			int count = 0;
			foreach (object fs in enumValues)
			{
				comboBox.Items.Add(fs);
				count++;
			}
			// The drop-down shows at most 12 rows, however many values the enum has.
			comboBox.MaxDropDownItems = Math.Min(count, 12);
		}

		/// <summary>
		/// Adds every integer from min to max inclusive and sizes the drop-down to show them all.
		/// </summary>
		internal static void FillComboFromRange(ComboBox comboBox, int min, int max)
		{
			for (int i = min; i <= max; i++)
				comboBox.Items.Add(i);
			comboBox.MaxDropDownItems = max-min+1;
		}

		/// <summary>
		/// resName serves as a composite format string that receives the index, formatted with the
		/// chart's culture. Each result passes through F9 before it is added.
		/// </summary>
		internal static void FillComboFormatted(ComboBox comboBox, ChartCore chart, string resName, int count)
		{
			int i;
			CultureInfo culture = chart.acr;
			for (i = 0; i < count; i++)
				comboBox.Items.Add(chart.F9(string.Format(culture, resName, i)));
			comboBox.MaxDropDownItems = count;
		}

		/// <summary>
		/// Indices 0 to 3 select Top, Left, Bottom and Right; any other index leaves the dock state
		/// unchanged.
		/// </summary>
		internal static void SetBarDockedIndex(IBarImpl bar, int index)
		{
			switch (index)
			{
				case 0:
					((IBarClient)bar).Docked = Docked.Top;
					break;
				case 1:
					((IBarClient)bar).Docked = Docked.Left;
					break;
				case 2:
					((IBarClient)bar).Docked = Docked.Bottom;
					break;
				case 3:
					((IBarClient)bar).Docked = Docked.Right;
					break;
			}
		}

		/// <summary>
		/// Disposes and clears the font only when bDestructor is true; otherwise both the font and
		/// the reference stay as they are.
		/// </summary>
		internal static void DisposeFont(ref Font f, bool bDestructor)
		{
			if (bDestructor && f != null)
			{
				f.Dispose();
				f = null;
			}
		}

		internal static void NoOp(object obj)
		{
		}

		internal static double ToOADateValue(DateTime dt)
		{
			return dt.ToOADate();
		}

		/// <summary>
		/// DateTime.FromOADate throws ArgumentException for values outside the OLE Automation date
		/// range.
		/// </summary>
		internal static DateTime FromOADateValue(double dt)
		{
			return DateTime.FromOADate(dt);
		}

		internal static Color ColorFromName(string name)
		{
			return Color.FromName(name);
		}

		internal static Color ColorFromArgb(int a, int r, int g, int b)
		{
			return Color.FromArgb(a, r, g, b);
		}

		/// <summary>
		/// Keeps the RGB of baseCol and replaces its alpha; an a outside 0..255 throws
		/// ArgumentException.
		/// </summary>
		internal static Color ColorWithAlpha(int a, Color baseCol)
		{
			return Color.FromArgb(a, baseCol);
		}

		internal static Pen CreatePen(Color col, float f)
		{
			return new Pen(col, f);
		}

		internal static Pen CreatePenFromBrush(Brush brush)
		{
			return new Pen(brush);
		}

		/// <summary>
		/// The clone is a separate GDI+ pen that the caller must dispose.
		/// </summary>
		internal static Pen ClonePen(Pen pen)
		{
			return (Pen)pen.Clone();
		}

		internal static bool IsSolidPen(Pen pen)
		{
			return pen.DashStyle == System.Drawing.Drawing2D.DashStyle.Solid;
		}

		/// <summary>
		/// Reads the system setting on every access, so a change while running takes effect at the
		/// next ApplySmoothing call.
		/// </summary>
		internal static bool HighContrastMode
		{
			get
			{
				return SystemInformation.HighContrast;
			}
		}

		/// <summary>
		/// Prefers the version of the assembly's file on disk. When the assembly has no location,
		/// or reading it raises SecurityException, the assembly's own version is used instead.
		/// </summary>
		internal static Version GetAssemblyVersion()
		{
			Assembly myAssembly = typeof(DrawingUtils).Assembly;
			Version version;
			try
			{
				version = GetFileVersion(myAssembly);
			}
			catch (SecurityException)
			{
				version = null;
			}
			if (version == null)
			{
				version = myAssembly.GetName().Version;
			}
			return version;
		}

		private static Version GetFileVersion(Assembly myAssembly)
		{
			if ((myAssembly.Location != null) && (myAssembly.Location.Length != 0))
			{
				FileVersionInfo fileVersionInfo = FileVersionInfo.GetVersionInfo(myAssembly.Location);
				return new Version(fileVersionInfo.FileMajorPart, fileVersionInfo.FileMinorPart, 
					fileVersionInfo.FileBuildPart, fileVersionInfo.FilePrivatePart);
			}
			return null;
		}

		/// <summary>
		/// Takes the colour from GetBorderEffectColor and copies from pen only its width and any
		/// non-solid dash style; other pen settings are not carried over.
		/// </summary>
		internal static Pen CreateEffectPen(Pen pen, Color clr, BorderEffect frameEffect)
		{
			clr = GetBorderEffectColor(frameEffect, clr);
			Pen res = new Pen(clr, pen.Width);
			if ((int)pen.DashStyle != (int)DashStyle.Solid)
				res.DashStyle = pen.DashStyle;
			return res;
		}

		internal static float GetBrightness(Color clr)
		{
			return clr.GetBrightness();
		}

		/// <summary>
		/// An alpha of 0 picks a default faintness by background, 0.1 on light backgrounds and
		/// 0.075 on dark ones. Matrix33 scales the image's alpha channel.
		/// </summary>
		internal static void DrawFadedImage(IGraphicsEx graphics, Image image, Rectangle r, Color clrBack, float alpha)
		{
			ImageAttributes imageAttributes = new ImageAttributes();
			ColorMatrix colorMatrix = new ColorMatrix();
			if (alpha == 0.0f)
				colorMatrix.Matrix33 = GetBrightness(clrBack) >= 0.5?0.1f:0.075f;
			else
				colorMatrix.Matrix33 = alpha;
			imageAttributes.SetColorMatrix(colorMatrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap);

			int wi = image.Width;
			int hi = image.Height;
			int wr = r.Width;
			int hr = r.Height;
			Rectangle rRet = new Rectangle(0, 0, 0, 0);
			// Comparing cross products compares aspect ratios without division. When r is
			// relatively narrower than the image, the image takes 80% of the width with a 10%
			// margin on each side and is centred vertically; otherwise it takes 80% of the height.
			// For example, r at 200x100 with a 100x100 image goes to the else branch: the image is
			// drawn 80x80, offset 60 across and 10 down.
			if (wr*hi <= hr*wi)
			{
				rRet.X = r.X+wr/10;
				rRet.Width = wr-wr/5;
				rRet.Height = rRet.Width*hi/wi    ;
				rRet.Y = r.Y+(hr-rRet.Height)/2;
			}
			else
			{
				rRet.Y = r.Y+hr/10;
				rRet.Height = hr-hr/5;
				rRet.Width = rRet.Height*wi/hi;
				rRet.X = r.X+(wr-rRet.Width)/2;
			}
			graphics.Graphics.DrawImage(image, rRet, 0, 0, wi, hi, GraphicsUnit.Pixel, imageAttributes);
		}

		internal static double LogBase(double a, double nBase)
		{
			return Math.Log(a, nBase);
		}

		internal static int Identity(int a)
		{
			return a;
		}
	}
}
