/*
 * Defines a drawing surface with create, take and dispose steps, and a version backed by an
 * in-memory Bitmap of the requested size that ignores the parent Graphics. CreateGraphics has to
 * run before TakeBitmap can return anything.
 */
using System.Drawing;

namespace SysaVo.ChartFX.Base
{
	internal abstract class RenderTarget
	{
		public abstract Graphics CreateGraphics ( Graphics parent, int w, int h);

		public abstract Bitmap TakeBitmap ( bool prior );

		public abstract void Dispose();
	}

	internal sealed class BitmapRenderTarget : RenderTarget
	{
		private Bitmap m_bitmap;
		private Graphics m_graphics;
		
		public override Graphics CreateGraphics ( Graphics parent, int w, int h)
		{
			m_bitmap = new Bitmap ( w, h );
			m_graphics = Graphics.FromImage ( m_bitmap );
			return m_graphics;
		}

		public override Bitmap TakeBitmap ( bool prior )
		{
			Bitmap bitmap = m_bitmap;
			// With prior set, the caller takes the bitmap, so Dispose no longer frees it.
			if ( prior )
				m_bitmap = null;
			return bitmap;
		}

		public override void Dispose()
		{
			if (m_graphics != null) 
			{
				m_graphics.Dispose();
				m_graphics = null;
			}
			if (m_bitmap != null) 
			{
				m_bitmap.Dispose();
				m_bitmap = null;
			}
		}
	}
}
