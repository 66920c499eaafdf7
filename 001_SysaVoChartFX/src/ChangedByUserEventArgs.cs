namespace SysaVo.ChartFX
{
	using System;

	/// <include file='Doc/ChangedByUserEventArgs.xml' path='doc/member[@name="T:SysaVo.ChartFX.ChangedByUserEventArgs"]/*' />
	public sealed class ChangedByUserEventArgs : EventArgs
	{
	}
}
