/*
 * Small static helpers: digit parsing behind a color parser for named, #RRGGBB or #AARRGGBB text,
 * a near-square grid split, event-argument converters and assembly display names.
 */
namespace SysaVo.ChartFX {
  using System;
  using System.Reflection;
  using System.Drawing;
  using System.Windows.Forms;
  using SysaVo.ChartFX.Base;
  
	internal sealed class ChartHelpers 
  {
    public ChartHelpers()
    {
    }
    
    /// <summary>
    /// Reads at most count digits, advancing pos past each one used and stopping at the first
    /// non-digit without consuming it; e.g. "#1Fz" from pos 1, count 2, hex gives 31 and leaves pos
    /// at 3. text must hold count characters from pos unless a non-digit comes first.
    /// </summary>
    internal static int ParseDigits(String text, ref int pos, int count, bool hex) 
    {
      int i;
      int value = 0;
      int radix = hex ? 16 : 10;
      for (i = 0; i < count; i++) {
        char ch = text[pos];
        if (ch >= '0' && ch <= '9') {
          value = value * radix + (ch - '0');
        }
        else if (hex) {
          if (ch >= 'A' && ch <= 'F') {
            value = value * radix + (ch - 'A' + 10);
          }
          else if (ch >= 'a' && ch <= 'f') {
            value = value * radix + (ch - 'a' + 10);
          }
          else {
            break;
          }
        }
        else {
          break;
        }
        pos++;
      }
      return value;
    }

    internal static Color ParseColor(String text) 
    {
      // named color e.g. "red", or "#RRGGBB" / "#AARRGGBB"
      String s = text.Trim();
      if (s[0] != '#') {
        return DrawingUtils.ColorFromName(text);
      }
      // nLen excludes the '#'. Eight digits read alpha first, six are fully opaque, and any other
      // length gives black; e.g. "#80FF0000" is red with alpha 128.
      int nLen = s.Length - 1;
      int nInd = 1;
      int a;   // 8-digit form is AARRGGBB
      if (nLen == 8) {
        a = ParseDigits(s, ref nInd, 2, true);
      }
      else if (nLen == 6) {
        a = 255;
      }
      else {
        return Color.Black;
      }
      int r = ParseDigits(s, ref nInd, 2, true);
      int g = ParseDigits(s, ref nInd, 2, true);
      int bl = ParseDigits(s, ref nInd, 2, true);
      return DrawingUtils.ColorFromArgb(a, r, g, bl);
    }

    internal static void SplitTriangular(int count, out int rows, out int columns) 
    {
      // compute rc as such: either rc=[c,c-1], or rc=[c,c]
      int step, side, sum; 
      side = sum = 0;
      step = 1;
      // Adding odd steps 1, 3, 5 keeps sum equal to side², so side is the smallest value with
      // side² ≥ count. Rows drop to side−1 when side×(side−1) cells suffice, e.g. count 5 gives 3
      // columns and 2 rows, and count 7 gives 3 and 3.
      while (sum < count) {
        sum += step;
        step += 2;
        side++;
      }
      columns = side;
      rows = side * (side - 1) < count ? side: side - 1;
    }
    
    internal static DrawItemCmdEventArgs ToDrawItemArgs(DrawItemEventArgs e, Font font, int param) 
    {
      return new DrawItemCmdEventArgs(e.Graphics, font, e.Bounds, 
        e.Index, e.State, param, 0);
    }
    
    internal static MeasureItemCmdEventArgs ToMeasureItemArgs(MeasureItemEventArgs e, Font font, 
      int index, int param) 
    {
      return new MeasureItemCmdEventArgs(e.Graphics, font, index, param);
    }
    
    /// <summary>
    /// Without fullName, only the text before the first comma, the simple assembly name, is kept.
    /// </summary>
    internal static String GetAssemblyDisplayName(Assembly assembly, bool fullName) 
    {
      String s = assembly.FullName;
      if (!fullName) {
        int n = s.IndexOf(',');
        if (n != -1) {
          s = s.Substring(0, n);
        }
      }
      return s;
    }

    internal static Docked DockedFirst = Docked.FillWithWeight;
    internal static Docked DockedSecond = Docked.FillWithMinSize;
    internal static Docked DockedThird = Docked.FillWithMaxSize;
    internal static Docked DockedFourth = Docked.FillWithMinMaxSize;
  }
}
