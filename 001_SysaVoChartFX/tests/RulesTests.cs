/*
 * Unit tests for chart formatting, axis scaling, colour blending and licence checks, each building
 * the object under test directly and comparing its output with fixed expected values.
 * ValueFormatTests share one helper that builds a culture-bound ValueFormat. ScaleTests give
 * NumericScale a stub axis whose properties default to zero or a neutral value, so each scale
 * result depends only on the numbers passed in. The licence test sits in a named xUnit collection,
 * so it does not run in parallel with other tests in that collection.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;
using Xunit;

namespace SysaVo.ChartFX.Tests
{
	public class ValueFormatTests
	{
		/// <summary>
		/// Builds a ValueFormat for one culture, built-in format and decimal count, so each
		/// assertion names only the inputs that change its expected string.
		/// </summary>
		static ValueFormat Make(AxisFormat format, int decimals, string culture)
		{
			ValueFormat vf = new ValueFormat();
			vf.Culture = new CultureInfo(culture);
			vf.Format = format;
			vf.Decimals = decimals;
			return vf;
		}

		[Fact]
		public void FixedDecimalsAndCurrencyFollowTheCulture()
		{
			// Expected strings follow each culture's separators: en-US with 2 decimals gives
			// 3.14159 as "3.14", de-DE uses "." for thousands and "," for decimals, so 1234.56
			// with 1 decimal becomes "1.234,6", and en-US currency pads 12.5 to "$12.50".
			Assert.Equal("3.14", Make(AxisFormat.FreeFloatingPoint, 2, "en-US").FormatNumber(3.14159));
			Assert.Equal("1.234,6", Make(AxisFormat.FreeDecimal, 1, "de-DE").FormatNumber(1234.56));
			Assert.Equal("$12.50", Make(AxisFormat.Currency, 2, "en-US").FormatNumber(12.5));
		}

		[Fact]
		public void CustomFormatReplacesTheBuiltOne()
		{
			ValueFormat vf = Make(AxisFormat.FreeFloatingPoint, 2, "en-US");
			// A .NET custom numeric pattern where the quoted 'kW' is literal text; the expected
			// "2.5 kW" has one decimal although Decimals is 2, so the custom pattern overrides the
			// built format.
			vf.CustomFormat = "0.0 'kW'";
			Assert.Equal("2.5 kW", vf.FormatNumber(2.5));
		}
	}

	public class ScaleTests
	{
		[Fact]
		public void NormalizeRoundsTheRangeOutToRoundNumbers()
		{
			// The stub's default Style is the enum's zero value, so no style flags apply here; the
			// two other constructor arguments are left null.
			NumericScale scale = new NumericScale(new AxisStub(), null, null);
			double min = 3.7, max = 96;
			scale.Normalize(ref min, ref max);
			Assert.Equal(0, min);
			Assert.Equal(100, max);
		}

		[Fact]
		public void NonNegativeStartPinsTheMinimumAtZero()
		{
			// With NonNegativeStart the range 42..58 is expected to start at zero instead of at a
			// round number near 42, and the top still rounds up to 60.
			NumericScale scale = new NumericScale(new AxisStub { Style = AxisStyle.NonNegativeStart }, null, null);
			double min = 42, max = 58;
			scale.Normalize(ref min, ref max);
			Assert.Equal(0, min);
			Assert.Equal(60, max);
		}

		[Fact]
		public void StepIsRoundedToOneOrTwoSignificantDigits()
		{
			NumericScale scale = new NumericScale(new AxisStub(), null, null);
			// One digit of the range's power of ten: 95 of 100 becomes 100.
			Assert.Equal(100, scale.Convert(95, 100));
			// 12 would grow to 100, more than a tenth of the range, so it is rounded to tens.
			Assert.Equal(20, scale.Convert(12, 100));
		}
	}

	public class ColorBlenderTests
	{
		[Fact]
		public void ThreeStepsEndOnTheTargetColour()
		{
			// Starts at black with alpha 200 and blends towards opaque white in three steps; every
			// expected colour keeps alpha 200, so the blend is expected to leave alpha at the
			// start value.
			ColorBlender blender = new ColorBlender(Color.FromArgb(200, 0, 0, 0), Color.FromArgb(255, 255, 255), 3);
			Assert.Equal(Color.FromArgb(200, 0, 0, 0), blender.NextColor());
			// The halfway value 127.5 between 0 and 255 is expected as 127.
			Assert.Equal(Color.FromArgb(200, 127, 127, 127), blender.NextColor());
			Assert.Equal(Color.FromArgb(200, 255, 255, 255), blender.NextColor());
			// Restarts the sequence, so the next colour is the start colour again.
			blender.StartBlending();
			Assert.Equal(Color.FromArgb(200, 0, 0, 0), blender.NextColor());
		}
	}

	[Collection("Chart licence")]
	public class LicenceTests
	{
		[Fact]
		public void ChartIsRefusedWithoutAKey()
		{
			// LicenseManager.Validate throws LicenseException when no valid licence for Chart can
			// be obtained; passing null gives no instance to validate.
			Assert.Throws<LicenseException>(() => LicenseManager.Validate(typeof(Chart), null));
		}
	}

	/// <summary>
	/// The few axis values a numeric scale reads.
	/// </summary>
	class AxisStub : IAxisBase
	{
		public AxisStyle Style { get; set; }
		public AxisFormat Format { get; set; } = AxisFormat.FreeFloatingPoint;
		public int Decimals { get; set; }
		public double Min { get; set; }
		public double Max { get; set; }
		public double StepBase { get; set; }
		public double MinorStep { get; set; }
		public double ScaleUnit { get; set; }
		/// <summary>
		/// Members that throw NotSupportedException make a test fail at once if the scale calls
		/// them.
		/// </summary>
		public IValueFormat GetValueFormat(bool all) { throw new NotSupportedException(); }
		public double[] CustomStepsArray { get { return null; } }
		public LineInfo GridInfo { get { return default(LineInfo); } }
		public LineInfo LineInfo { get { return default(LineInfo); } }
		public LineInfo MinorGridInfo { get { return default(LineInfo); } }
		public int AxisPos { get { return 0; } }
		public int FirstLabel { get { return 0; } }
		public double Factor { get { return 1; } }
		public int Pane { get { return 0; } }
		public double LabelValue { get { return 0; } }
		public ILabelList GetILabelList(out int lines) { lines = 0; return null; }
		public string GetAxisLabel(string str) { return str; }
		public string GetPointLabel(string str, int series, int point) { return str; }
		public void CalculateStep(PaintMarkBase pm, int dwSpace) { throw new NotSupportedException(); }
		public void FitNewValue(double d) { throw new NotSupportedException(); }
		/// <summary>
		/// Reports the Min and Max set on the stub; the flag argument is ignored.
		/// </summary>
		public void GetMinMax(out double dMin, out double dMax, bool fMM) { dMin = Min; dMax = Max; }
		public Font MyFont { get { return null; } }
		public void ShowPointLabel(PaintMarkBase pm, double dValue, ref Point point, DrawText dt) { throw new NotSupportedException(); }
		public int ValueToPixel(double dValue) { throw new NotSupportedException(); }
	}
}
