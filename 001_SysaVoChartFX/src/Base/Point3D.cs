namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// A point of the 3D view: x and y in pixels, z the depth.
	/// </summary>
	public struct Point3D
	{
		internal int x;
		internal int y;
		internal int z;
	}
}
