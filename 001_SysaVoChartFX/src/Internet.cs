namespace SysaVo.ChartFX.Internet
{
	// The files name this namespace in a using directive; nothing in it is used.
}
