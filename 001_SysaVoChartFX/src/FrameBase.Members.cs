using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal abstract partial class FrameBase
	{
		protected FrameBase(IFrameClient frameClient) { throw new NotImplementedException(); }
	}
}
