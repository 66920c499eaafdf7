/*
 * Exposes the real-time buffer size and style of a SeriesData object as public properties that
 * read and write its fields directly, and creates the chart's loop-position line on first access.
 */
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	public class RealTimeSettings
	{
		private SeriesData data;
		private ChartCore chart;
 
		internal RealTimeSettings(SeriesData data)
		{
			this.data = data;
			this.chart = this.data.Chart;
		}

		public int BufferSize
		{
			get 
			{
				return data.RealTimeBufferSize;
			}
			set
			{
				// This goes through the SeriesData setter, which first clears all three data
				// channels.
				data.RealTimeBufferSize = value;
			}
		}

		public RealTimeStyle Style
		{
			get
			{
				return data.RealTimeMode;
			}
			set
			{
				data.RealTimeMode = value;						
				this.chart.OnSetProp(SetPropFlag.TailOff);
			}
		}

		public Line LoopPos
		{ 
			get 
			{ 
				return this.chart.acf ??
					(this.chart.acf = new Line(this.chart.acx, ElementColor.Default));
			}
		}
	}
}
