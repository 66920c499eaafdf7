/*
 * Loads or saves a title in one pass. Each key is exchanged with its default, and the returned or
 * ref-updated value becomes the field.
 */
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public partial class Title
	{
		void IPersistable.Serialize(bool saving, IPersistBase pers)
		{
			// Save and load read and write keys in this same order.
			pers.Serialize("Text", ref textValue, string.Empty);
			pers.Serialize("TextColor", ref textColorValue, Color.Empty);
			pers.Serialize("BackColor", ref backColorValue, Color.Empty);
			alignmentValue = (StringAlignment)pers.Serialize("Alignment", alignmentValue, StringAlignment.Center);
			lineAlignmentValue = (StringAlignment)pers.Serialize("LineAlignment", lineAlignmentValue, defaultLineAlignment);
			dockAreaValue = (DockArea)pers.Serialize("DockArea", dockAreaValue, defaultDockArea);
			fontOverride = (Font)pers.SerializeAsFont("Font", fontOverride, 0);
			flagsValue = (TitleFlag)pers.Serialize("Flags", flagsValue, (TitleFlag)0);
			// Width and Height of a Size can't be passed by ref, so each goes through a local int:
			// Width is stored as "Gap" and Height as "LineGap".
			int n = marginSize.Width;
			pers.Serialize("Gap", ref n, 0);
			marginSize.Width = n;
			n = marginSize.Height;
			pers.Serialize("LineGap", ref n, 0);
			marginSize.Height = n;
		}
	}
}
