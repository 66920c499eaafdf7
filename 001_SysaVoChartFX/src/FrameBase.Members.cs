using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal abstract partial class FrameBase
	{
		/// <summary>
		/// The client is also the host that paints backgrounds and relayouts (the chart is both).
		/// Shadow is not set here: the chart sets it on its first resize, and until then no layout
		/// runs against a half-built control. Border makes that first layout take the adornment
		/// flags.
		/// </summary>
		protected FrameBase(IFrameClient frameClient)
		{
			this.frameClient = frameClient;
			adornmentHost = frameClient as IAdornmentHost;
			currentAdornment = CreateDefaultBorder();
			UpdateAdornmentFlags(currentAdornment);
			frameFlags |= RenderFlags.Border;
		}
	}
}
