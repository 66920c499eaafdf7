using System.Drawing;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// A rectangle by its four edges, as Win32 keeps it. Also used as four margins (left, top,
	/// right and bottom widths) that grow or shrink a Rectangle.
	/// </summary>
	public struct RECT
	{
		internal int left;
		internal int top;
		internal int right;
		internal int bottom;

		internal RECT(int l, int t, int r, int b)
		{
			left = l;
			top = t;
			right = r;
			bottom = b;
		}

		internal int Width
		{
			get { return right - left; }
		}

		internal int Height
		{
			get { return bottom - top; }
		}

		internal bool IsEmpty()
		{
			return right <= left || bottom <= top;
		}

		internal bool Contains(Point pt)
		{
			return pt.X >= left && pt.X < right && pt.Y >= top && pt.Y < bottom;
		}

		/// <summary>
		/// Grows r by the four margins.
		/// </summary>
		internal void InflateRectangle(ref Rectangle r)
		{
			r.X -= left;
			r.Y -= top;
			r.Width += left + right;
			r.Height += top + bottom;
		}

		internal void DeflateRectangle(ref Rectangle r)
		{
			DeflateRectangle(ref r, true, true);
		}

		/// <summary>
		/// Shrinks r by the left and right margins when bHorz is set, and by the top and bottom
		/// margins when bVert is set.
		/// </summary>
		internal void DeflateRectangle(ref Rectangle r, bool bHorz, bool bVert)
		{
			if (bHorz)
			{
				r.X += left;
				r.Width -= left + right;
			}
			if (bVert)
			{
				r.Y += top;
				r.Height -= top + bottom;
			}
		}

		public static implicit operator RECT(Rectangle r)
		{
			return new RECT(r.Left, r.Top, r.Right, r.Bottom);
		}

		public static implicit operator Rectangle(RECT r)
		{
			return Rectangle.FromLTRB(r.left, r.top, r.right, r.bottom);
		}
	}
}
