/*
 * Supplies the property tab pages for a given property pages dialog and dialog state.
 */
namespace SysaVo.ChartFX.UI
{
	internal interface IItemProvider
	{
		PropertyTabPage[] GetItems(PropertyPagesDialog dialog, DialogState state);
	}
}
