/*
 * Presents the first row of the data's X values as a list of strings: reading formats a value with
 * the axis value format, giving an empty string for empty values. Writing parses text back and
 * stores it between OpenData and CloseData.
 */
using System;
using System.Drawing;
namespace SysaVo.ChartFX
{
	internal class DataLabelList : SysaVo.ChartFX.Base.ILabelList
	{
		private const double EmptyValue = 1e+108;

		private SysaVo.ChartFX.Base.IData m_data;
		private ValueFormat m_valueFormat;
		private Axis m_axis;

		public DataLabelList(Axis axis, SysaVo.ChartFX.Base.IData data)
		{
			m_axis = axis;
			m_valueFormat = axis.GetValueFormat(true);
			m_data = data;
		}

		public string this[int n]
		{
			get
			{
				double f = ((SysaVo.ChartFX.Base.IDataArray)this.m_data.XValues)[0, n];
				if (!SeriesData.IsEmptyValue(f))
				{
					return this.m_valueFormat.FormatNumber(f);
				}
				return string.Empty;
			}
			set
			{
				// Negative indexes map to -(n + 1), so -1 becomes 0 and -3 becomes 2.
				if (n < 0)
				{
					n = -(n + 1);
				}
				double d;
				try
				{
					double f = ((SysaVo.ChartFX.Base.IDataArray)this.m_data.XValues)[0, n];

					// Empty text stores EmptyValue. Unparsable text is dropped by the catch, and
					// an unchanged value returns before the data is opened.
					d = ((value.Length == 0) ? EmptyValue : this.m_valueFormat.ParseNumber(value));
					if (d == f)
					{
						return;
					}
				}
				catch (FormatException)
				{
					return;
				}
				m_data.OpenData(DataAccessMode.XValues, 0, 0);
				((SysaVo.ChartFX.Base.IDataArray)m_data.XValues)[0, n] = d;
				m_data.CloseData(DataAccessMode.XValues);
			}
		}

		public int Count
		{
			get
			{
				return m_data.Points;
			}
		}
		/// <summary>
		/// The size comes from the axis measurement, and fresh is always false.
		/// </summary>
		public Size GetTextExtent(SysaVo.ChartFX.Base.IGraphicsEx gx, Font font, bool setFont, out bool fresh)
		{
			fresh = false;
			return this.m_axis.MeasureAxisSize(gx, font, true);
		}
	}
}
