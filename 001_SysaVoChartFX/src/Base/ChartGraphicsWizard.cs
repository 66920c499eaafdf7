using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// The off-screen canvas of image export, drawn through a BitmapRenderTarget.
	/// </summary>
	internal partial class ChartGraphicsWizard : IGraphicsWizard
	{
		private RenderTarget m_target;

		internal ChartGraphicsWizard()
		{
			m_target = new BitmapRenderTarget();
		}

		/// <summary>
		/// A Graphics on a new w x h canvas; p0 is the Graphics the canvas is made for, or null.
		/// </summary>
		public Graphics GetBitmap(object p0, int p1, int p2)
		{
			return m_target.CreateGraphics(p0 as Graphics, p1, p2);
		}

		/// <summary>
		/// true hands the canvas to the caller, who then disposes it; false lends it.
		/// </summary>
		public Bitmap GetCanvas(bool p0)
		{
			return m_target.TakeBitmap(p0);
		}

		public void Dispose()
		{
			m_target.Dispose();
		}
	}
}
