namespace SysaVo.ChartFX.GalleryObj
{
	/// <summary>
	/// Specifies the exploding mode for Pie charts.
	/// </summary>
	public enum ExplodingMode {
		/// <summary>Specifies nothing (later also specified Manual).</summary>
		None,		//nothing (later also specified Manual)...
		/// <summary>Specifies all Slices.</summary>
		All,			//all slices
		/// <summary>Specifies the First Slice.</summary>
		First,		//the first slice
		/// <summary>Specifies the Last Slice.</summary>
		Last			//the last slice
	};

}
