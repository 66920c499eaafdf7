using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public sealed partial class LabelList
	{
		// Set for the labels of the chart's category axis (AxisBase.IsDependent).
		internal bool dependentAxis;

		/// <summary>A new list has never been measured.</summary>
		internal LabelList()
		{
			NeedsRemeasure = true;
		}

		/// <summary>The number of label positions held, empty ones between them included.</summary>
		internal int MaxCount
		{
			get { return Count; }
		}

		/// <summary>The index of the widest label, as found by the last measure.</summary>
		internal int avd
		{
			get { return WidestIndex; }
		}

		/// <summary>
		/// Measures every label with font: the largest width and height, the labels that have
		/// them and the count of non-empty labels. Without a graphics the screen's is used.
		/// </summary>
		internal void ND(IGraphicsEx gx, Font font)
		{
			IGraphicsEx gxScreen = null;
			if (gx == null)
				gx = gxScreen = GraphicsEx.FromScreen();
			try
			{
				MaxTextSize = new Size(0, 0);
				WidestIndex = TallestIndex = 0;
				NonEmptyCount = 0;
				int n = InnerList.Count;
				for (int i = 0; i < n; i++)
				{
					string s = (string)InnerList[i];
					if (s == null || s.Length == 0)
						continue;
					NonEmptyCount++;
					Size size = gx.MeasureString(s, font).ToSize();
					if (size.Width > MaxTextSize.Width)
					{
						MaxTextSize.Width = size.Width;
						WidestIndex = i;
					}
					if (size.Height > MaxTextSize.Height)
					{
						MaxTextSize.Height = size.Height;
						TallestIndex = i;
					}
				}
			}
			finally
			{
				if (gxScreen != null)
					gxScreen.Dispose();
			}
		}
	}
}
