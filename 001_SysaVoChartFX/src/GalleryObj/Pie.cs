/*
 * Draws a chart series as a pie or doughnut, maps a mouse position back to the slice under it, and
 * reads or writes the pie options. Paint and HitTest both call CalcPieRect, so a slice is drawn
 * and hit-tested with the same centre, semi-axes, explode room and 3D depth. Paint draws slices
 * outward from a starting slice chosen by the Y rotation, first clockwise and then, once a slice
 * would end in the left half, counter-clockwise from the same start. Labels go inside a slice
 * where they fit, or outside with optional leader lines. Property setters change the option fields
 * and ask the display info, once SetDisplayInfo has supplied it, for a repaint.
 */
namespace SysaVo.ChartFX.GalleryObj
{
	using System;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using SysaVo.ChartFX.Base;
	using SysaVo.ChartFX.Design;
	using System.ComponentModel;
	using System.ComponentModel.Design;
	using System.ComponentModel.Design.Serialization;

	/// <summary>
	/// Provides the attributes for the Pie gallery
	/// </summary>
	[DesignerSerializer("SysaVo.ChartFX.Designer.GalleryObjSerializer,ChartFX.Designer, Version=6.2.1342.0", typeof(CodeDomSerializer))]
	public sealed class Pie : IGalleryType, IGalleryTypeHitTest, IRequiresDisplayInfo, IPersistable
	{
		#region Enumerations

		/// <summary>
		/// Bit flags kept together in the flags field; each boolean property reads or sets one bit
		/// through SetFlag.
		/// </summary>
		private enum PieOptions // flags
		{
			Square2 = 1, // Square pie
			Shadows2 = 2, // Display shadows
			LabelsInside2 = 4, // Try to place labels inside the slices
			ShowLines2 = 8, // Should lines be drawn to connect chart objects with labels
			Stacked2 = 16, // Stacked
			/// <summary>
			/// Default is 1 | 4 | 8 = 13: square pie, labels inside and leader lines on, with
			/// shadows and stacking off.
			/// </summary>
			Default = (Square2 | LabelsInside2 | ShowLines2), // default flags
		}

		#endregion

		#region Data Members

		/// <summary>
		/// Share of the chart width and height, in percent, that the pie keeps when room is taken
		/// for point labels; the property clamps it to 0..100.
		/// </summary>
		int minPercentage;

		PieOptions flags;
		ExplodingMode explodingMode;
		/// <summary>
		/// Explode distance as a percent of the horizontal semi-axis, used when the exploding mode
		/// picks a slice that has no separation of its own.
		/// </summary>
		short sliceSeparation;
		/// <summary>
		/// Percent of each semi-axis cut from the doughnut's outer rectangle to get its hole; with
		/// 50 and a semi-axis of 100 the hole's semi-axis is 50.
		/// </summary>
		short doughnutThickness;
		/// <summary>
		/// Gap in screen units between the pie and its labels; it is added to the label size when
		/// room is reserved and converted with XScrToPrn for leader lines.
		/// </summary>
		short lineBreak;

		/// <summary>
		/// Stays null until SetDisplayInfo runs, and while it is null RequestRepaint does nothing.
		/// </summary>
		private IDisplayInfo displayInfo;

		#endregion

		#region Construction & Initialization

		/// <summary>
		/// Initializes a new instance of the Pie class
		/// </summary>
		public Pie()
		{
			InitDefaults();
		}

		/// <summary>
		/// Called by the constructor and by the Defaults attribute request; the values match the
		/// defaults given to Serialize and to the DefaultValue attributes.
		/// </summary>
		private void InitDefaults()
		{
			minPercentage = 30;

			flags = PieOptions.Default;
			explodingMode = ExplodingMode.None;
			sliceSeparation = 20;
			doughnutThickness = 50;
			lineBreak = 10;
		}

		#endregion

		#region IPersistable

		/// <summary>
		/// One method serves both reading and writing, chosen by read. Streams in the
		/// 2.2-compatible format keep each option as a separate named boolean, while newer streams
		/// keep the whole enum under "Flags".
		/// </summary>
		void IPersistable.Serialize(bool read, IPersistBase pb)
		{
			if ((pb.Flags & PersFlags.ChartFX_2_2_Compatible) != 0)
			{
				// Each SerializeFlag call passes the flag word in and returns it with one named
				// bit read or written; the result is stored back into flags at the end.
				uint i = (uint)flags;
				i = DrawingUtils.SerializeFlag(pb, "Square", i, (uint)PieOptions.Square2, true, true);
				i = DrawingUtils.SerializeFlag(pb, "Shadows", i, (uint)PieOptions.Shadows2, false, true);
				i = DrawingUtils.SerializeFlag(pb, "LabelsInside", i, (uint)PieOptions.LabelsInside2, true, true);
				i = DrawingUtils.SerializeFlag(pb, "ShowLines", i, (uint)PieOptions.ShowLines2, true, true);
				i = DrawingUtils.SerializeFlag(pb, "Stacked", i, (uint)PieOptions.Stacked2, false, true);
				flags = (PieOptions)i;
			}
			else
				flags = (PieOptions)pb.Serialize("Flags", (Enum)flags, (Enum)PieOptions.Default);

			pb.Serialize("MinPercentage", ref minPercentage, 30);
			pb.Serialize("SliceSeparation", ref sliceSeparation, 20);
			explodingMode = (ExplodingMode)pb.Serialize("ExplodingMode", (Enum)explodingMode, (Enum)ExplodingMode.None);

			// DoughnutThickness and LineBreak are stored only for file versions 18 and 19 and for
			// 25 or above; for any other version both fields keep their current values.
			if (pb.FileVersion >= 25 || pb.FileVersion < 20 && pb.FileVersion >= 18)
			{
				pb.Serialize("DoughnutThickness", ref doughnutThickness, 50);
				pb.Serialize("LineBreak", ref lineBreak, 10);
			}
		}

		#endregion

		#region IGalleryType Members

		/// <summary>
		/// The pie keeps no cached layout or per-series state, so there is nothing to reset.
		/// </summary>
		void IGalleryType.Reset()
		{
		}

		/// <summary>
		/// The pie always asks for one series, whatever count it is given.
		/// </summary>
		int IGalleryType.GetNumSeries(int numSeries)
		{
			return 1;
		}

		/// <summary>
		/// The Stacked option swaps Stacked100 for NoLegendMarkers, which is why the Stacked setter
		/// makes the owning chart recompute these properties.
		/// </summary>
		GalleryProp IGalleryType.GetProperties(int numSeries)
		{
			return (GalleryProp.ZeroBased | GalleryProp.VetScaled | GalleryProp.CanSelectPoints |
				GalleryProp.HasMarkers | GalleryProp.CanYGrid | GalleryProp.Multi1 |
				GalleryProp.AllowSideBySide | GalleryProp.Exploding | GalleryProp.Points2D |
				((flags & PieOptions.Stacked2) != 0 ? GalleryProp.Stacked100 : GalleryProp.NoLegendMarkers));
		}

		/// <summary>
		/// Only two requests are handled: Defaults restores the option fields and Type returns the
		/// pie gallery code. Every other request, and Defaults too, returns null.
		/// </summary>
		object IGalleryType.GetAttr(int numSeries, GalleryAttribute ga, int numAttribute, PaintMarkBase paint)
		{
			switch (ga)
			{
				case GalleryAttribute.Defaults:
					InitDefaults();
					break;

				case GalleryAttribute.Type:
					return ChartWinForms.GZ(Gallery.Pie, numAttribute);
			}

			return null;
		}

		/// <summary>
		/// Shrinks rc to leave room for exploded slices and for 3D depth, then takes the centre and
		/// semi-axes from the final rectangle. The largest separation percent is returned in
		/// separate.
		/// </summary>
		private void CalcPieArea(PaintMarkBase paint, ref Rectangle rc, out int voidRadius, ref int x, ref int y, ref int semiHoriz, ref int semiVert, out int separate)
		{
			separate = 0;
			int voidHoriz, voidVert;
			int val, semiHorizFull, semiVertFull;

			if (paint.m_attributesThis.m_nSeparateSlice != 0 || paint.IsMulti(MultiFlag.Value2) || explodingMode != ExplodingMode.None)
			{
				separate = paint.m_attributesThis.m_nSeparateSlice;
				if (separate == 0 && explodingMode != ExplodingMode.None)
					separate = sliceSeparation;

				// With MultiFlag.Value2 each point can carry its own separation, so every point is
				// visited through BeginLoop and EndLoop to find the largest one; the loop's
				// remembered series and value are then set back to -1.
				if (paint.IsMulti(MultiFlag.Value2))
				{
					int i, j = paint.m_data.Points;
					for (i = 0; i < j; i++)
					{
						paint.BeginLoop();
						val = paint.m_attributesThis.m_nSeparateSlice;
						if (val > separate)
							separate = val;
						paint.EndLoop(0, 1);
					}
					paint.m_nOldSer = paint.m_nOldVal = -1;
				}

				if (separate == 0)
					voidHoriz = voidVert = 0;
				else
				{
					semiHorizFull = rc.Width / 2;
					semiVertFull = rc.Height / 2;
					// Worked example: a width of 200 gives a semi-axis of 100, and with separate
					// 20 the room is 20 * 100 / 120 = 16 per side. The pie then has a radius of
					// 84, and pushing a slice out by 20% of it (about 17) stays inside the
					// original 100.
					voidHoriz = separate * semiHorizFull / (100 + separate);
					voidVert = separate * semiVertFull / (100 + separate);
					rc.Inflate(-voidHoriz, -voidVert);
				}
			}

			voidRadius = 0;
			if (paint.IsType(ChartType.Pie3D))
			{
				// The 3D depth follows the chart's X angle (the pie itself is seen straight on)
				// folded into the range 0 to 85. Example: 200 becomes 160, then 20.
				I3DX chart3D = ((MarkerPaint)paint).chart.abz;
				int view = chart3D.Show3DView ? chart3D.AngleX : 40;
				if (view > 180)
					view = 360 - view;
				if (view >= 90)
					view = 180 - view;
				if (view >= 90)
					view = 85;

				// Worked example: a height of 300 at view 45 gives subHeight 150 and voidRadius
				// 50. The pie ellipse is 150 high and moves down by (150 - 50) / 2 = 50, which
				// leaves voidRadius of depth below it.
				int subHeight = DrawingUtils.MultiplyDivide(rc.Height, view, 90);
				voidRadius = DrawingUtils.MultiplyDivide(rc.Height/3, view, 90);
				rc.Height -= subHeight;
				rc.Y += (subHeight - voidRadius)/2;
			}

			semiHoriz = rc.Width / 2;
			semiVert = rc.Height / 2;
			x = (rc.Left + rc.Right) / 2;
			y = (rc.Top + rc.Bottom) / 2;
		}

		/// <summary>
		/// Used by both Paint and HitTest. When point labels are shown, room for the label size
		/// plus LineBreak is cut from each side, but never below MinPercentage of the chart; when
		/// that limit applies, clip is set so labels are clipped to rcClip. Example: width 200,
		/// label 80 wide, LineBreak 10 gives xDif 90 and only 20 left, which is less than 30% (60),
		/// so xDif becomes 70 and the width 60.
		/// </summary>
		private Rectangle CalcPieRect(PaintMarkBase paint, out PercLabelInfo percInfo, out int centerX, out int centerY, out int semiHoriz, out int semiVert, out Rectangle rcClip, out bool clip, out int voidRadius, out int separate)
		{
			Rectangle rc = paint.m_rcChart;
			paint.InitPercentageLabel(out percInfo);
			clip = false;

			rcClip = rc;
			rcClip.Width += 1;
			rcClip.Height += 1;
			if (paint.IsType(ChartType.PointLabels))	// Pie with labels
			{
				int xDif = percInfo.m_szSizeLabel.Width + this.LineBreak;
				int yDif = percInfo.m_szSizeLabel.Height + this.LineBreak;
				int xLim = rc.Width * this.MinPercentage / 100;
				if (rc.Width - xDif*2 < xLim)
				{
					xDif = (rc.Width - xLim) / 2;
					clip = true;
				}
				rc.Width -= xDif*2;
				rc.X += xDif;
				int yLim = rc.Height * this.MinPercentage / 100;
				if (rc.Height - yDif*2 < yLim)
				{
					yDif = (rc.Height - yLim) / 2;
					clip = true;
				}
				rc.Height -= yDif*2;
				rc.Y += yDif;
			}
			// SquareRectangle gives a first centre and semi-axes, making the area square when the
			// Square flag is set; CalcPieArea then overwrites them after its own shrinking.
			DrawingUtils.SquareRectangle(ref rc, paint.IsType(ChartType.Pie3D), out centerX, out centerY,
				out semiHoriz, out semiVert, (flags & PieOptions.Square2) != 0);
			CalcPieArea(paint, ref rc, out voidRadius, ref centerX, ref centerY, ref semiHoriz, ref semiVert, out separate);
			return rc;
		}

		/// <summary>
		/// A slice's own separation wins when it is not zero. Otherwise All explodes every slice,
		/// First only index 0, Last only index points - 1, and any other mode gives 0. Example:
		/// with 5 points and Last, only value 4 gets sliceSeparation.
		/// </summary>
		private int GetSeparation(int var, int val, int points)
		{
			if (var == 0)
				switch (explodingMode)
				{
					case ExplodingMode.All:
						return sliceSeparation;
					case ExplodingMode.First:
						if (val == 0)
							return sliceSeparation;
						break;
					case ExplodingMode.Last:
						if (val == points - 1)
							return sliceSeparation;
						break;
				}

			return var;
		}

		/// <summary>
		/// Walks the slices with crVal, starting at slice crDent and angle dir2, going forward and
		/// clockwise. When a slice would end between 90 and 270 degrees it is skipped, the walk
		/// restarts from crDent going backward and counter-clockwise from the original angle, and
		/// cur is stepped back so exactly points slices are still handled.
		/// </summary>
		void IGalleryType.Paint(int numSeries, PaintMarkBase paint, out int barWidth, out int offset)
		{
			barWidth = 1;
			offset = 0;

			Flag3D d3 = 0;
			int yNeg = 0, yNeg2 = 0;

			bool is3D = paint.IsType(ChartType.Pie3D);
			bool exploded = paint.m_attributesThis.m_nSeparateSlice != 0 || paint.IsMulti(MultiFlag.Value2) || (explodingMode != ExplodingMode.None);

			PercLabelInfo percInfo;
			int x, y, semiHoriz, semiVert, voidRadius, separate;
			Rectangle rcClip;
			bool clip;
			Rectangle rc = CalcPieRect(paint, out percInfo, out x, out y, out semiHoriz, out semiVert, out rcClip, out clip, out voidRadius, out separate);
			if (semiHoriz == 0 || semiVert == 0)
				return;

			// 3D-unit tilted for height of 0 not in 3D
			if (voidRadius <= 0)
				is3D = false;

			IData data = paint.m_data;
			int points = data.Points;

			double dir2 = -90d;

			int crDent = 0;
			// The Y angle rotates the pie unless it is both exploded and 3D. h starts at that
			// fraction of the total and adds absolute values until it passes the total; that slice
			// becomes crDent. Example: total 100, angle 90 gives h = 25; with values 30, 40, 30, h
			// passes 100 at index 2 (25+30+40+30 = 125), so dir2 = -90 + 0.95 * 360 = 252.
			int red = exploded && is3D ? 0 : paint.m_px3D.AngleY;
			if (red != 0)
			{
				paint.m_nCurVal = 0;
				paint.BeginLoop();
				double h = red * paint.m_dTotalSeries / 360d;
				for (int i = 0; i < points; i++)
				{
					double val = Math.Abs(data.NoHiddenValue(data.GetDataIndex(paint.m_nCurSer, i)));
					h += val;
					if (h > paint.m_dTotalSeries)
					{
						dir2 = -90d + ((h - val) / paint.m_dTotalSeries) * 360d;
						crDent = i;
						break;
					}
				}
			}
			// Kept so that the backward pass can restart from the same angle as the forward pass.
			double oriDir2 = dir2;

			int direction = 1;
			int crVal = crDent;
			Rectangle rc2;

			// For a doughnut, rc2 is the hole rectangle. For other galleries it stays empty, and
			// that empty rc2 is also the condition for trying inside labels.
			if (paint.m_attributesThis.m_nGallery == Gallery.Doughnut)
			{
				rc2 = rc;
				rc2.Inflate(-(semiHoriz * this.DoughnutThickness / 100), -(semiVert * this.DoughnutThickness / 100));
				d3 |= Flag3D.SingleBorderSided;
			}
			else
				rc2 = Rectangle.Empty;

			Rectangle rcLastLabel = Rectangle.Empty;

			Rectangle rcLabel = Rectangle.Empty;
			Rectangle rcArea;
			Region oldClip, curClip = null;
			// The clip region replaced here is restored and disposed after the slice loop.
			if (clip)
			{
				curClip = new Region(rcClip);
				oldClip = paint.m_gx.Clip;
				paint.m_gx.Clip = curClip;
			}
			else
				oldClip = curClip = null;

			for (int cur = 0; cur < points; cur++, crVal += points + direction)
			{
				// Going forward adds points + 1, which gives the next index after the modulo;
				// going backward adds points - 1, which gives the previous one. Example: 5 points,
				// crVal 0 going backward becomes 4.
				crVal %= points; // maximum arcs as amount of points

				paint.m_nCurVal = crVal;
				paint.BeginLoop();

				// A zero total would make every portion divide by zero, so painting stops.
				if (paint.m_dTotalSeries == 0)
					break; // interruption test

				if (paint.m_dAcumMax > paint.m_dTotalSeries)
					paint.m_dAcumMax -= paint.m_dTotalSeries;

				// Slices with a zero or negative portion are skipped without drawing or moving the
				// running angle.
				double portion = paint.m_dMarkerValue / paint.m_dTotalSeries; //relative value of the total value of the 360 degrees
				if (portion <= 0)
					continue;
				double sweep = portion * 360d;
				double sweepDir = direction * sweep;
				double endDegree = dir2 + sweepDir;
				double fontposDegree = dir2 + sweepDir / 2;
				DrawingUtils.NormalizeAngle(ref endDegree);
				DrawingUtils.NormalizeAngle(ref fontposDegree);

				// This is the only place where direction becomes -1, so the switch happens at most
				// once per paint.
				if (direction > 0 && endDegree > 90d && endDegree < 270d)
				{
					direction = -1;
					crVal = crDent;
					dir2 = oriDir2;
					paint.m_dAcumMax = 0;
					cur--;
					continue;
				}

				// An exploded slice moves along its mid-angle by car pixels across and car *
				// semiVert / semiHoriz pixels down. Example: semi-axes 100 and 50 with separation
				// 20 give radii of 20 and 10.
				int separateHere = GetSeparation(paint.m_attributesThis.m_nSeparateSlice, crVal, points);
				paint.SelectPoint(paint.m_nCurSer, crVal, false);
				paint.SelectObjects(true);

				rcArea = rc;
				Rectangle rcArea2 = rc2;

				int car = 0, xCar = 0, yCar = 0;
				if (separateHere != 0)
				{
					car = separateHere * semiHoriz / 100;
					DrawingUtils.PolarToCartesianRounded(fontposDegree, car, car * semiVert / semiHoriz, 0, 0, out xCar, out yCar);
					rcArea.Offset(xCar, yCar);
					rcArea2.Offset(xCar, yCar);
				}

				// Flat pies and exploded pies get SingleSided; otherwise the flag is cleared,
				// because d3 carries over from the previous slice.
				if (paint.IsType(ChartType.Pie) || exploded)
					d3 |= Flag3D.SingleSided;
				else
					d3 &= ~Flag3D.SingleSided;

				paint.m_px3D.SelectMarker(paint.m_gx, paint.m_nCurSer, crVal);

				double startDegree;
				double sweepDegree;
				double fontposDegree2;
				// On an ellipse the slice edges are changed into drawing angles with
				// GetAngleToPoint, and the sweep is then made to follow the walk's direction. A
				// full 360 sweep is kept as it is so it does not collapse to 0.
				if (semiHoriz != semiVert)
				{
					startDegree = DrawingUtils.GetAngleToPoint(dir2, semiHoriz, semiVert);
					if (sweepDir == 360d)
						sweepDegree = 360d;
					else
						sweepDegree = DrawingUtils.GetAngleToPoint(dir2 + sweepDir, semiHoriz, semiVert) - startDegree;
					if (direction < 0 && sweepDegree > 0)
						sweepDegree -= 360d;
					if (direction > 0 && sweepDegree < 0)
						sweepDegree += 360d;
					fontposDegree2 = DrawingUtils.GetAngleToPoint(fontposDegree, semiHoriz, semiVert);
				}
				else
				{
					sweepDegree = sweepDir;
					startDegree = dir2;
					fontposDegree2 = fontposDegree;
				}

				bool shadows;

				// Shadows are drawn only with the SunGlass or Rainbow schemes and only when the
				// Shadows option is on.
				if (paint.m_attributesThis.m_nScheme == Scheme.SunGlass || paint.m_attributesThis.m_nScheme == Scheme.Rainbow)
					shadows = ((flags & PieOptions.Shadows2) != 0);
				else
					shadows = false;

				paint.m_px3D.PieSlice(paint.m_gx,
					ref rcArea, //Bounding
					startDegree, sweepDegree,
					paint.m_brushFill, paint.m_penBorder, d3, voidRadius, ref rcArea2,
					exploded, shadows);

				string sLabel = null;

				// The percentage text is built first and then passed to the axis, which can
				// replace it with the point's own label.
				if (paint.IsType(ChartType.PointLabels))
				{
					sLabel = paint.GetPercentageLabel(percInfo, portion);
					sLabel = paint.m_attributesThis.m_axis.GetPointLabel(sLabel, paint.m_nCurSer, paint.m_nCurVal);
				}

				if (sLabel != null)
				{
					int charBlank;
					StringAlignment hor = StringAlignment.Near;
					StringAlignment ver = StringAlignment.Near;
					int x1 = 0, y1 = 0;
					bool processed = false;

					bool lines = ((flags & PieOptions.ShowLines2) != 0);
					Size lab = paint.m_gx.MeasureString(sLabel, paint.m_fontLabels).ToSize();
					Pen pen = new Pen(paint.m_attributesThis.m_clrLabel);

                    // Inside placement runs only for non-doughnut pies with LabelsInside set. The
                    // edge angles are normalized and put in start-to-end order. Each branch,
                    // picked by which quadrants hold the two edges, works out an offset of the
                    // label's corner from the centre from the edge tangents and the label size.
                    if (rc2.IsEmpty && (flags & PieOptions.LabelsInside2) != 0)
				    {
                        // try to place the label inside the slice
                        double startAngle = startDegree;
                        double endAngle = startDegree + sweepDegree;
                        // to be able to use the same mathematical formulas we're sorting the angles
                        DrawingUtils.NormalizeAngle(ref startAngle);
                        DrawingUtils.NormalizeAngle(ref endAngle);
                        if (sweepDir < 0)
                            DrawingUtils.SwapDoubles(ref startAngle, ref endAngle);
                        double lowTan = Math.Tan (DrawingUtils.DegreesToRadians (startAngle));
                        double hiTan = Math.Tan (DrawingUtils.DegreesToRadians (endAngle));
                        double xDisplacement, yDisplacement;
                        // Slices sweeping more than 270 degrees put the label corner at the centre
                        // with no offset.
                        if (Math.Abs(sweepDir) > 270d) // full pie
                            xDisplacement = yDisplacement = 0;
                        else if (startAngle >= 270d && endAngle >= 270d)
                        {
                            yDisplacement = ((lab.Width * lowTan * hiTan) - (lab.Height * lowTan)) / (lowTan - hiTan);
                            xDisplacement = yDisplacement / lowTan;
                        }
                        else if (startAngle >= 270d && endAngle <= 90d)
                        {
                            xDisplacement = lab.Height / (hiTan - lowTan);
                            yDisplacement = xDisplacement * lowTan;
                        }
                        else if (startAngle >= 270d)
                            xDisplacement = yDisplacement = 0;
                        else if (startAngle <= 90d && endAngle <= 90d)
                        {
                            xDisplacement = ((lab.Width * lowTan) + lab.Height) / (hiTan - lowTan);
                            yDisplacement = (xDisplacement * hiTan) - lab.Height;
                        }
                        else if (startAngle <= 90d && endAngle <= 180d)
                        {
                            xDisplacement = (-(lab.Width * lowTan)) / (lowTan - hiTan);
                            yDisplacement = xDisplacement * hiTan;
                        }
                        else if (startAngle <= 90d)
                        {
                            xDisplacement = -lab.Width;
                            yDisplacement = 0;
                        }
                        else if (startAngle <= 180d && endAngle <= 180d)
                        {
                            xDisplacement = (lab.Height - (lab.Width * lowTan)) / (lowTan - hiTan);
                            yDisplacement = xDisplacement * hiTan;
                        }
                        else if (startAngle <= 180d && endAngle <= 270d)
                        {
                            yDisplacement = (-(lab.Height * hiTan)) / (hiTan - lowTan);
                            xDisplacement = (yDisplacement / hiTan) - lab.Width;
                        }
                        else if (startAngle <= 180d)
                        {
                            xDisplacement = -lab.Width;
                            yDisplacement = -lab.Height;
                        }
                        else if (endAngle <= 180d)
                        {
                            xDisplacement = 0;
                            yDisplacement = -lab.Height;
                        }
                        else
                        {
                            yDisplacement = (-((lab.Width * lowTan) + lab.Height)*hiTan) / (hiTan - lowTan);
                            xDisplacement = (yDisplacement + lab.Height) / lowTan;
                        }

                        // The corner is moved by the slice's explode offset. MoveRectangleToEdge
                        // then slides it along the mid-angle inside rcArea; a false result sends
                        // the label to outside placement.
                        rcLabel.X = (int)xDisplacement + x + xCar;
                        rcLabel.Y = (int)yDisplacement + y + yCar;
                        rcLabel.Size = lab;

                        // and if its really there
                        if (DrawingUtils.MoveRectangleToEdge(ref rcLabel, ref rcArea, DrawingUtils.DegreesToRadians(fontposDegree2)))
                        {
                            // if yes, lets use it
                            x1 = rcLabel.X;
                            y1 = rcLabel.Y;
                            processed = true;
                        }
				    }

					if (!processed)
					{
						// With leader lines, mid-angles between 90 and 270 put the label to the
						// left of the pie and right-aligned, and other angles put it to the right.
						// yNeg and yNeg2 hold the bottom of the last label on each side, so a
						// label is never placed above the one before it on that side.
						if (lines)
						{
							// Offset
							charBlank = paint.XScrToPrn((int)lineBreak);
							int charBlank2 = semiVert * charBlank / semiHoriz;

							// +1 for mid-angles above 180, which are the upper half, and -1 for
							// the rest; it flips the comparison of heights at the test below.
							int direction2 = (fontposDegree > 180d) ? 1 : -1;
							ver = StringAlignment.Center;

							int plotLeft;
							if (fontposDegree > 90d && fontposDegree < 270d)
							{
								hor = StringAlignment.Far;
								x1 = rc.Left - charBlank - separate;
								y1 = yNeg;
								plotLeft = rc.Left;
							}
							else
							{
								hor = StringAlignment.Near;
								x1 = rc.Right + charBlank + separate;
								y1 = yNeg2;
								plotLeft = rc.Right;
							}

							int xInc;
							int yInc;
							int xDec;
							int yDec;
							// The leader line's inner end lies charBlank inside the rim along the
							// mid-angle and its bend lies charBlank outside it, both moved with an
							// exploded slice.
							DrawingUtils.PolarToCartesianRounded(fontposDegree, semiHoriz - charBlank, semiVert - charBlank2, x + xCar, y + yCar, out xInc, out yInc);
							DrawingUtils.PolarToCartesianRounded(fontposDegree, semiHoriz + charBlank, semiVert + charBlank2, x + xCar, y + yCar, out xDec, out yDec);

							// When the point outside the rim is not above the side's running
							// bottom, the label sits level with it and the line is two straight
							// pieces.
							if (yDec >= y1)
							{
								y1 = yDec;
								paint.m_gx.DrawLine(pen, xInc, yInc, xDec, yDec);
								paint.m_gx.DrawLine(pen, xDec, yDec, x1, y1);
							}
							else
							{
								int xTemp,yTemp;
								DrawingUtils.PolarToCartesianRounded(fontposDegree, semiHoriz + 2, semiVert + 2, x, y, out xTemp, out yTemp);

								// Otherwise the label has been pushed away from its slice. If it
								// is still short of the point just outside the rim, the line runs
								// along the slice's ray to the label's row, or to the pie's edge
								// if that comes first, and then to the label. If not, the line
								// bends at the rim and goes through the pie's edge only when the
								// label is more than a third of its height lower.
								if (direction2 * y1 < direction2 * yTemp)
								{
									int xAux, yAux;
									// lineSlant

									if (yDec != y)
									{
										xAux = (y1 - y) * (xDec - x) / (yDec - y) + x;
										yAux = y1;
									}
									else
									{
										yAux = (x1 - x) * (yDec - y) / (xDec - x) + y;
										xAux = x1;
									}
									// shortened lines
									if ((fontposDegree > 90d && fontposDegree < 270d && xAux < plotLeft) ||
											((fontposDegree <= 90d || fontposDegree >= 270d) && xAux > plotLeft))
									{
										xAux = plotLeft;
										yAux = (xAux - x) * (yDec - y) / (xDec - x) + y;
									}

									paint.m_gx.DrawLine(pen, xInc, yInc, xAux, yAux);
									paint.m_gx.DrawLine(pen, xAux, yAux, x1, y1);
								}
								else
								{
									paint.m_gx.DrawLine(pen, xInc, yInc, xTemp, yTemp);

									if (y1 - yTemp > lab.Height / 3)
									{
										paint.m_gx.DrawLine(pen, xTemp, yTemp, plotLeft, yTemp);
										paint.m_gx.DrawLine(pen, plotLeft, yTemp, x1, y1);
									}
									else
									{
										paint.m_gx.DrawLine(pen, xTemp, yTemp, x1, yTemp);
									}
								}
							}

							// The running bottom of this side moves to the end of the label just
							// placed.
							if (fontposDegree > 90d && fontposDegree < 270d)
								yNeg = y1 + lab.Height;
							else
								yNeg2 = y1 + lab.Height;
						}
						else
						{
							// Without lines, the label is anchored at the rim on the mid-angle and
							// aligned away from the pie: right-aligned on the left half and
							// bottom-aligned on the upper half. On a 3D pie, labels on the lower
							// half move down past the depth.
							DrawingUtils.PolarToCartesianRounded(fontposDegree, semiHoriz, semiVert, x + xCar, y + yCar, out x1, out y1);

							rcLabel.Size = lab;

							if (fontposDegree > 90d && fontposDegree < 270d)
							{
								hor = StringAlignment.Far;
								rcLabel.X = x1 - lab.Width;
							}
							else
							{
								hor = StringAlignment.Near;
								rcLabel.X = x1;
							}

							if (fontposDegree > 180d)
							{
								ver = StringAlignment.Far;
								rcLabel.Y = y1 - lab.Height;
							}
							else
							{
								ver = StringAlignment.Near;
								rcLabel.Y = y1;
							}
							if (is3D && fontposDegree < 180d)
							{
								rcLabel.Y += voidRadius + 1;
								y1 += voidRadius + 1;
							}
							// Only the previous label is checked. An overlap pushes the new label
							// down, left, up or right by the overlap plus 1, picked by the
							// 90-degree sector of the mid-angle that starts at 45. Example:
							// previous bottom 120 and new top 110 move the new label down by 11.
							Rectangle r = Rectangle.Intersect(rcLastLabel, rcLabel);
							if (!r.IsEmpty)
							{
								if (fontposDegree >= 45d && fontposDegree < 135d)
								{
									int yChange = Math.Abs(rcLastLabel.Bottom-rcLabel.Top)+1;
									y1 += yChange;
									rcLabel.Y += yChange;
								}
								else if (fontposDegree >= 135d && fontposDegree < 225d)
								{
									int xChange = Math.Abs(rcLastLabel.Left-rcLabel.Right)+1;
									x1 -= xChange;
									rcLabel.X -= xChange;
								}
								else if (fontposDegree >= 225d && fontposDegree < 315d)
								{
									int yChange = Math.Abs(rcLastLabel.Top-rcLabel.Bottom)+1;
									y1 -= yChange;
									rcLabel.Y -= yChange;
								}
								else
								{
									int xChange = Math.Abs(rcLastLabel.Right-rcLabel.Left)+1;
									x1 += xChange;
									rcLabel.X += xChange;
								}
							}
							// rcLastLabel is only updated on this path, so leader-line and inside
							// labels never take part in the overlap check.
							rcLastLabel = rcLabel;
						}
					}
					pen.Dispose();

					// Inside labels leave both alignments at Near, so for them (x1, y1) is the
					// label's top-left corner.
					DrawText dt = new DrawText(paint.m_attributesThis.m_clrLabel, hor, ver);
					dt.DrawString(paint.m_gx, paint.m_fontLabels, sLabel, new Point(x1, y1));
				}

				// Adding the signed sweep turns the start angle clockwise on the forward pass and
				// counter-clockwise on the backward pass.
				dir2 += sweepDir;

				paint.EndLoop(0, 0);
			}

			if (curClip != null)
			{
				paint.m_gx.Clip = oldClip;
				curClip.Dispose();
			}

			paint.m_nValues -= (points-1);
			paint.m_nCurVal = paint.m_nLastVal;
		}

		/// <summary>
		/// Uses the same geometry as Paint. The click becomes an offset with y pointing up, a
		/// distance in pixels and an angle measured on the ellipse scaled to a circle, counted
		/// counter-clockwise from 0 to 2π. Slices are laid out clockwise from 90 degrees minus the
		/// rotation. The first slice whose end angle drops below the click angle is chosen, and the
		/// click's distance must then lie inside that slice's ring.
		/// </summary>
		bool IGalleryTypeHitTest.HitTest(int nGallery, PaintMarkBase paint, int xCoord, int yCoord, ref IUIObject ui)
		{
			if (paint.m_dTotalSeries == 0)
				return false;

			bool is3D = paint.IsType(ChartType.Pie3D);

			PercLabelInfo percInfo;
			int centerX, centerY, semiHoriz, semiVert, voidRadius, separate;
			Rectangle rcClip;
			bool clip;
			CalcPieRect(paint, out percInfo, out centerX, out centerY, out semiHoriz, out semiVert, out rcClip, out clip, out voidRadius, out separate);
			if (semiHoriz == 0 || semiVert == 0)
				return false;

			bool exploded = paint.m_attributesThis.m_nSeparateSlice != 0 || paint.IsMulti(MultiFlag.Value2) || (explodingMode != ExplodingMode.None);
			// Screen y grows downward, so it is negated here to match Atan2's counter-clockwise
			// angles.
			int y = centerY - yCoord;
			int x = xCoord - centerX;

			int ratio = (int)Math.Sqrt((double)(x * x) + (double)(y * y));
			double ang = Math.Atan2((double)y / (double)semiVert, (double)x / (double)semiHoriz);
			double ang2 = DrawingUtils.RadiansToDegrees(ang);
			if (ang < 0)
				ang += 2 * Math.PI;

			int val;
			IData data = paint.m_data;
			// The start angle follows the same rule as Paint: the Y rotation is ignored for
			// exploded 3D pies.
			double angle = 90 - (exploded && is3D ? 0 : paint.m_px3D.AngleY);
			DrawingUtils.NormalizeAngle(ref angle);
			angle = DrawingUtils.DegreesToRadians(angle);

			// When the click angle is greater than the start angle, slices are taken off until the
			// angle goes below 0. The walk then steps back one slice and adds 2π, so the search
			// goes on above the wrap point. Example: start at 90 degrees with shares 25%, 25%, 50%
			// and a click at 135 degrees: the walk restarts at slice 1 from 360, reaches 270 and
			// then 90, and so picks slice 2.
			if (ang > angle)
			{
				val = 0;
				while (angle >= 0)
				{
					angle -= Math.Abs(data.NoHiddenValue(data.GetDataIndex(paint.m_nCurSer, val)) / paint.m_dTotalSeries * (2 * Math.PI));
					val++;
				}
				val--;
				angle += Math.Abs(data.NoHiddenValue(data.GetDataIndex(paint.m_nCurSer, val)) / paint.m_dTotalSeries * (2 * Math.PI));
				angle += 2 * Math.PI;
			}
			else
				val = 0;

			for (; val < data.Points; val++)
			{
				double value = data.NoHiddenValue(data.GetDataIndex(paint.m_nCurSer, val));

				angle -= Math.Abs(value / paint.m_dTotalSeries * (2 * Math.PI));
				if (angle < ang)
				{
					int ratioStart = 0;
					int ratioEnd = 0;
					int xCar = 0, yCar = 0;

					paint.SelectPoint(paint.m_nCurSer, val, false);

					int xPoint, yPoint;
					int variaHere = GetSeparation(paint.m_attributesThis.m_nSeparateSlice, val, data.Points);
					if (variaHere != 0)
					{
						xCar = variaHere * semiHoriz / 100;
						yCar = variaHere * semiVert / 100;
					}
					// The outer limit is the rim along the click direction, pushed out by any
					// separation of this slice.
					DrawingUtils.PolarToCartesianRounded(ang2, semiHoriz + xCar, semiVert + yCar, 0, 0, out xPoint, out yPoint);
					ratioEnd = (int)Math.Sqrt((double)(xPoint * xPoint + yPoint * yPoint));

					// For a doughnut the inner limit adds the hole, which is DoughnutThickness
					// percent of each semi-axis on top of the separation.
					if (nGallery == (int)Gallery.Doughnut)
					{
						xCar += semiHoriz * this.DoughnutThickness / 100;
						yCar += semiVert * this.DoughnutThickness / 100;
					}

					if (xCar != 0 || yCar != 0)
					{
						DrawingUtils.PolarToCartesianRounded(ang2, xCar, yCar, 0, 0, out xPoint, out yPoint);
						ratioStart = (int)Math.Sqrt((double)(xPoint * xPoint + yPoint * yPoint));
					}

					// A click inside the chosen slice's angle but outside its ring stops the
					// search and returns false.
					if (ratio < ratioStart || ratio > ratioEnd)
						break;

					paint.m_nCurVal = val;
					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// Gives the pie the chart display it uses to request repaints; the Stacked setter also
		/// casts it to ChartDisplayInfo.
		/// </summary>
		void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo di)
		{
			displayInfo = di;
		}

		private void RequestRepaint()
		{
			if (displayInfo == null)
				return;
			displayInfo.Repaint();
		}

		/// <summary>
		/// Every boolean option change goes through here, so each one also requests a repaint.
		/// </summary>
		private void SetFlag(PieOptions flag, bool val)
		{
			if (val)
				flags |= flag;
			else
				flags &= ~flag;
			RequestRepaint();
		}

		#endregion

		#region Properties

		/// <summary>
		/// Values outside 0..100 are clamped rather than rejected; unlike the other setters it does
		/// not request a repaint.
		/// </summary>
		[NotifyParentProperty(true)]
		[EldevexDescription("Pie.MinPercentage")]
		[DefaultValue(30)]
		public int MinPercentage
		{
			get { return minPercentage; }
			set { minPercentage = Math.Max(0, Math.Min(value, 100)); }
		}

		[DefaultValue(true)]
		[EldevexDescription("Pie.Square")]
		[NotifyParentProperty(true)]
		public bool Square
		{
			get { return (flags & PieOptions.Square2) != 0; }
			set { SetFlag(PieOptions.Square2, value); }
		}

		[EldevexDescription("Pie.Shadows")]
		[DefaultValue(false)]
		[NotifyParentProperty(true)]
		public bool Shadows
		{
			get { return (flags & PieOptions.Shadows2) != 0; }
			set { SetFlag(PieOptions.Shadows2, value); }
		}

		[DefaultValue(true)]
		[EldevexDescription("Pie.LabelsInside")]
		[NotifyParentProperty(true)]
		public bool LabelsInside
		{
			get { return (flags & PieOptions.LabelsInside2) != 0; }
			set { SetFlag(PieOptions.LabelsInside2, value); }
		}

		[EldevexDescription("Pie.ShowLines")]
		[DefaultValue(true)]
		[NotifyParentProperty(true)]
		public bool ShowLines
		{
			get { return (flags & PieOptions.ShowLines2) != 0; }
			set { SetFlag(PieOptions.ShowLines2, value); }
		}

		[EldevexDescription("Pie.ExplodingMode")]
		[DefaultValue(ExplodingMode.None)]
		[NotifyParentProperty(true)]
		public ExplodingMode ExplodingMode
		{
			get { return explodingMode; }
			set { explodingMode = value; RequestRepaint(); }
		}

		[DefaultValue((short)20)]
		[NotifyParentProperty(true)]
		[EldevexDescription("Pie.SliceSeparation")]
		public short SliceSeparation
		{
			get { return sliceSeparation; }
			set { sliceSeparation = value; RequestRepaint(); }
		}

		[EldevexDescription("Pie.Stacked")]
		[NotifyParentProperty(true)]
		[DefaultValue(false)]
		public bool Stacked
		{
			get { return (flags & PieOptions.Stacked2) != 0; }
			set
			{
				SetFlag(PieOptions.Stacked2, value);
				// Stacking changes the gallery properties, so the owning chart's cached property
				// word is computed again from its current gallery type.
				if (displayInfo != null)
				{
					GlobalAttributes d = ((ChartDisplayInfo)displayInfo).OwnerChart.ade;
					d.m_dwTypeProp = d.m_pGalleryType.GetProperties((int)d.m_nGallery);
				}
			}
		}

		[EldevexDescription("Pie.DoughnutThickness")]
		[NotifyParentProperty(true)]
		[DefaultValue(50)]
		public short DoughnutThickness
		{
			get { return doughnutThickness; }
			set { doughnutThickness = value; RequestRepaint(); }
		}

		[NotifyParentProperty(true)]
		[EldevexDescription("Pie.LineBreak")]
		[DefaultValue(10)]
		public short LineBreak
		{
			get { return lineBreak; }
			set { lineBreak = value; RequestRepaint(); }
		}

		#endregion
	}
}
