/*
 * Represents a clicked or hovered data point, series or point column as a UI object, so menus,
 * tooltips, links and drag editing can act on it. Attribute lookups check up to three override
 * tables in priority order, then fall back to chart-wide values. Dragging follows BeginMouseTrack,
 * then MouseTracking, then EndMouseTrack. The begin step stores the grab offsets and the axis that
 * the later steps rely on.
 */
using System;
using System.Drawing;

using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	//===========================================================================
	// DataPoint Class
	//===========================================================================
	internal sealed class PointHitTarget : ILink, IUIObjectTrack, IUIObject
	{
		internal int SeriesIndex;
		internal int PointIndex;
		internal HitType HitKind;
		internal Rectangle HitRect;
		internal GalleryProp GalleryProp;
		internal int ScrollDelta;

		public PointHitTarget(ChartCore chart, int nSeries, int nPoint)
		{
			this.chart = chart;
			displayInfo = chart.acx;
			SeriesIndex = nSeries;
			PointIndex = nPoint;
			HitKind = HitType.LegendBox;

			bool swapped = (this.chart.adg != null && !this.chart.ade.N0());

			// Fills the override array in priority order: the exact series/point entry, then the
			// per-point entry (series -1), then the series-level entry. A -1 index skips the
			// entries that need it, and at most three of the four slots are used.
			if ((this.chart.adh != null) || swapped)
			{
				int n = 0;
				attributes = new PointAttributes[4];
				if ((this.chart.adh != null) && (nPoint != -1))
				{
					if (nSeries != -1)
						attributes[n++] = this.chart.adh.GetPointAttributes(nSeries,nPoint);
					attributes[n++] = this.chart.adh.GetPointAttributes(-1,nPoint);
				}
				if (swapped && (nSeries != -1))
				{
					attributes[n++] = this.chart.adg.N3(nSeries);
				}
			}
		}

		private object GetAttributeValue (AttributeCode code)
		{
			int i;

			// The first override that has a non-null value for the code wins.
			if (attributes != null)
			{
				for (i = 0; i < 4; i++)
				{
					if (attributes[i] != null)
					{
						object oColor = attributes[i].GetAttribute (code);
						if (oColor != null)
							return oColor;
					}
				}
			}

			switch (code)
			{
				case AttributeCode.Link:
					return chart.acs;
				case AttributeCode.Color:
				{
					// Colors are indexed by point when ade.N0() is true and by series otherwise,
					// the same choice SetAttributeValue makes.
					int nIndex = chart.ade.N0() ? PointIndex : SeriesIndex;
					return displayInfo.GetSeriesColor(nIndex);
				}
				case AttributeCode.PointLabels:
					return chart.PointLabels;
				default :
					break;
			}
			return null;
		}

		private void SetAttributeValue (AttributeCode offsetCode, object oColor)
		{
			// The new value goes into the first override that already defines this code. Otherwise
			// it falls to the chart-level series or point property below. Codes not listed there
			// have no fallback write.
			if (attributes != null)
			{
				for (int i = 0; i < 4; i++)
				{
					if (attributes[i] != null)
					{
						object oCheck = attributes[i].GetAttribute (offsetCode);
						if (oCheck != null)
						{
							attributes[i].SetAttribute (offsetCode, oColor);
							chart.OnSetProp(SetPropFlag.Full);
							return;
						}
					}
				}
			}

			switch (offsetCode)
			{
				case AttributeCode.Color:
					if (chart.ade.N0())
						chart.Point[PointIndex].Color = (Color)oColor;
					else
						chart.Series[SeriesIndex].Color = (Color)oColor;
					break;
				case AttributeCode.PointLabels:
					chart.Series[SeriesIndex].PointLabels = (bool)oColor;
					break;
			}
		}

		public string GetString(UIString nType)
		{
			switch (nType)
			{
				case UIString.InfoText:			// show tooltips
					// Targets covering a whole series or a whole point column (index -1) get no
					// tooltip.
					if (SeriesIndex < 0 || PointIndex < 0)
						return(null);
					MarkerPaint paintMark = new MarkerPaint(chart, true, true);
					return (displayInfo.GetInfoString (paintMark, chart.acm, HitKind, SeriesIndex, PointIndex, GetInfoStringFlag.Basic, null));
				default:
					break;
			}
			return(null);
		}

		int IUIObject.GetCommandMenu(object uio, int x, int y)
		{
			ICommandBar cmdBar = displayInfo.OwnerChart.Commands;
			cmdBar.GetCommandFromPos((int)CommandMenuPos.View).Enabled = chart.EY(ChartStyle.ReverseSeriesData);
			cmdBar.GetCommandFromPos((int)CommandMenuPos.View_ShowValuesOnPoints).Checked = (bool)GetAttributeValue (AttributeCode.PointLabels);
			return (int)CommandMenu.PointCtx;
		}

		HitType IUIObject.HitType
		{
			get	{return(HitKind);}
		}

		object IUIObject.GetValue(UIValue nType)
		{
			switch (nType)
			{
				case UIValue.LinkProvider:			// is it a Link
					return(this);
				case UIValue.PointIndex:			// ask for X,Y,Label
					return(PointIndex);
				case UIValue.SeriesIndex:			// series index
					return(SeriesIndex);
				case UIValue.DataColor:
					return((Color)GetAttributeValue (AttributeCode.Color));
				default :
					break;
			}
			return(null);
		}

		void IUIObject.OnCommandEvent(object uio, CommandsEventArgs e)
		{
			switch ((CommandID)e.nID)
			{
				case CommandID.PointSkins:
					// For PointSkins only click notifications apply, while PointSkinsAll offsets
					// nID by nID2.
					if (e.nNotify == CommandEventNotify.Click)
						chart.EG(SeriesIndex, e.nID2);
					return;
				case CommandID.PointSkinsAll:
					chart.EG (SeriesIndex, e.nID + e.nID2);
					return;
				case CommandID.Font:
				{
					Font oldFont = (Font)GetAttributeValue (AttributeCode.Font);
					Font newFont = DrawingUtils.ShowFontDialog(oldFont);
					if (newFont != oldFont)
						SetAttributeValue (AttributeCode.Font, newFont);
					return;
				}
				case CommandID.ShowLegend:
				{
					// Keeps the current alpha and takes only the RGB from the chosen palette
					// entry.
					int alpha = ((Color)GetAttributeValue (AttributeCode.Color)).A;
					Color newColor = Color.FromArgb (alpha, chart.acd.Colors[e.nID2]);
					SetAttributeValue (AttributeCode.Color, newColor);
					return;
				}
				case CommandID.View_ShowValuesOnPoints:
					SetAttributeValue (AttributeCode.PointLabels, !((bool)GetAttributeValue (AttributeCode.PointLabels)));
					return;
				case CommandID.Set:
				{
					Chart ctl = (Chart)chart;
					SysaVo.ChartFX.UI.BinaryResourceSet cfp = (SysaVo.ChartFX.UI.BinaryResourceSet)
						chart.F7("UI.PropertyFrame", typeof(SysaVo.ChartFX.UI.BinaryResourceSet));
					SysaVo.ChartFX.UI.PropertyPagesDialog.Show (ctl.aek, chart, this, cfp, 1);
					return;
				}
				default :
					break;
			}

			// Unhandled commands are passed on for other handlers.
			e.bContinue = true;
		}

		bool IUIObject.MouseTrack(int X, int Y)
		{
			// Dragging requires single (non-dual) data, AllowDrag, and the point-editing style.
			// Only then does a hit inside HitRect start tracking.
			if (((IChartData)chart).DualData || !chart.AllowDrag || !chart.EY(ChartStyle.AllowPointEditing))
			{
				return(false);
			}
			return(HitRect.Contains(X,Y));
		}

		/// <summary>
		/// Set by BeginMouseTrack and read by MouseTracking, so tracking must begin before any
		/// tracking move.
		/// </summary>
		private double yOffset;
		private double xOffset;
		private Axis axis;

		UITrackDirection IUIObjectTrack.BeginMouseTrack(int X, int Y)
		{
			// On horizontal charts the coordinates are swapped, so X always maps to the X axis and
			// Y to the value axis.
			if (displayInfo.m_bHorizontal)
				DrawingUtils.SwapInts(ref X, ref Y);

			double val1 = chart.AxisX.PixelToValue(X);
			object axisIndex = GetAttributeValue (AttributeCode.Whichone);
			// Uses the axis chosen by the Whichone attribute, or axis 0 when none is set.
			axis = chart.adc[(axisIndex == null) ? 0 : (short)axisIndex];
			double val2 = axis.PixelToValue(Y);

			// Compute the offsets where the item is grabbed
			yOffset = (axis.logBase == 0.0) ? (val2 - ((IDataArray)chart.abp.Values)[SeriesIndex, PointIndex]) : 0.0;
			// The offset keeps the point from jumping to the cursor. Grabbing a point stored at 50
			// at value 52 gives an offset of 2, so dragging to 60 stores 58. Log axes use no
			// offset.
			if (displayInfo.m_bUseXData)
				xOffset = (chart.adb.logBase == 0.0) ? (val1 - ((IDataArray)chart.abp.XValues)[SeriesIndex, PointIndex]) : 0.0;

			if (displayInfo.m_bUseXData == false)
			{
				if (displayInfo.m_bHorizontal == false)
					return (UITrackDirection.Vertical);
				return (UITrackDirection.Horizontal);
			}

			return (UITrackDirection.Both);
		}

		void IUIObjectTrack.MouseTracking(int X, int Y)
		{
			bool bChanged = false;

			if (displayInfo.m_bHorizontal)
				DrawingUtils.SwapInts(ref X, ref Y);

			double dX = chart.AxisX.PixelToValue(X) - xOffset;
			double dY = axis.PixelToValue(Y) - yOffset;

			var eventArgs = new PointLabelEventArgs(dY.ToString(chart.acr),
				SeriesIndex, PointIndex, axis);
			// The event runs before the write, so a handler can set HandledFlag to veto it. The
			// stored value is then re-read instead.
			chart.OnDataChangedByUser (eventArgs);
			if (!eventArgs.HandledFlag)
			{
				((IDataArray)chart.abp.Values)[SeriesIndex, PointIndex] = dY;
				bChanged = true;
			}
			else
			{
				dY = ((IDataArray)chart.abp.Values)[SeriesIndex, PointIndex];
			}

			if (displayInfo.m_bUseXData)
			{
				eventArgs = new PointLabelEventArgs(dX.ToString(chart.acr),
					SeriesIndex, PointIndex, chart.adb);
				chart.OnDataChangedByUser (eventArgs);
				if (!eventArgs.HandledFlag)
				{
					((IDataArray)chart.abp.XValues)[SeriesIndex, PointIndex] = dX;
					bChanged = true;
				}
				else
				{
					dX = ((IDataArray)chart.abp.XValues)[SeriesIndex, PointIndex];
				}
			}

			// When every change was vetoed there is nothing to show or refresh.
			if (!bChanged)
				return;

			if (chart.ShowTips)
			{
				string s;
				if (displayInfo.m_bUseXData)
					s = String.Format(chart.acr, "{0},{1}", chart.adb.GetValueFormat(true).FormatNumber(dX), axis.GetValueFormat(true).FormatNumber(dY));
				else
					s = axis.GetValueFormat(true).FormatNumber(dY);
				chart.EL (s);
			}

			if (displayInfo.m_bUseXData)
			{
				chart.OnSetProp(SetPropFlag.Binding);
			}
			else
			{
				// Without X data only this point is refreshed. Scrolling is requested only when
				// the gallery supports it and the point is not already the scroll position.
				chart.EJ(PointIndex, GalleryProp, (GalleryProp & GalleryProp.Scroll) != 0 && PointIndex != displayInfo.m_nScrollPos, false, (GalleryProp & GalleryProp.ExtraScrollAccounting) != 0 ? ScrollDelta : 0);
			}
		}

		void IUIObjectTrack.EndMouseTrack(int X, int Y)
		{
			// An empty HitRect contains no point, so MouseTrack refuses new drags until HitRect is
			// set again.
			HitRect = Rectangle.Empty;
			if (chart.ShowTips)
				chart.EL (string.Empty);
		}

		string ILink.Target
		{
			get
			{
				ILink link = GetAttributeValue (AttributeCode.Link) as ILink;
				return (link == null) ? null : link.Target;
			}
			set
			{
				// The getter resolves the point's own link, but the setter always writes the
				// chart-level link.
				ILink link = chart.Link;
				if (link != null)
					link.Target = value;
			}
		}

		string ILink.FinalUrl
		{
			get
			{
				Link link = GetAttributeValue (AttributeCode.Link) as Link;
				// The chart's resolution from G2 takes precedence over the link's own FinalUrl.
				string r = chart.G2 (link, SeriesIndex, PointIndex);
				if (r != null)
					return (r);
				return (link == null ? null : ((ILink)link).FinalUrl);
			}
		}

		bool ILink.Reload
		{
			get
			{
				ILink link = GetAttributeValue (AttributeCode.Link) as ILink;
				return (link == null) ? false : link.Reload;
			}
		}

		PointAttributes[] attributes;
		private ChartCore chart;
		private ChartDisplayInfo displayInfo;
	}
}
