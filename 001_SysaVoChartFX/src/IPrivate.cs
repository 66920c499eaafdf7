/*
 * Internal contracts for highlight notification, positional numbering that
 * DrawingUtils.SetPositionRecursive assigns, value-scale conversion and stepping, and refreshing.
 */
using System;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	internal interface IHighlightListener
	{
		void OnHighlight(object s0, HighlightEventArgs s1);
	}

	internal interface IPositionable
	{
		int Position { set;}
	}

	internal interface IValueScale
	{
		/// <summary>
		/// Adjusts the range in place through its ref arguments.
		/// </summary>
		void Normalize(ref double min, ref double max);
		double Convert(double val, double delta);
		double ComputeStep(bool verticalAxis, double min, double max, double delta, ref bool roundMinMax);
		double ResolveRange(double val, double delta, out bool minIsFixed, out bool maxIsFixed, ref double pointIncrement);
		string FormatValue(double dbl, IValueFormat fmt);
		bool DataDriven { get; }
	}

	internal interface IRefreshable
	{
		void Refresh();
	}
}
