/*
 * Holds one division of the chart area: its weight, separation gap, optional title and inside
 * fill, and it reports changes to the display info it is given. Layout runs in order:
 * PaneCollection.LayoutPanes calls MeasureExtent, which caches the title-plus-gap size in
 * LayoutExtent, then sets LeftInset and RightInset. GetInnerBounds and PaintTitle read those
 * insets to cut the chart rectangle along X when horizontal, or along Y otherwise. AllocateAxes
 * must run before AddAxis, which fills the array it sizes.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using SysaVo.ChartFX.Base;
using Name = SysaVo.ChartFX.Design.EldevexDescriptionAttribute;
namespace SysaVo.ChartFX
{	/// <summary>
	/// A pane 
	/// </summary>
	[ 
	DefaultProperty("Text"),
	TypeConverter("SysaVo.ChartFX.Designer.InstanceDescriptorConverter,ChartFX.Designer, Version=6.2.1342.0")
	]
	public class Pane: MarshalByRefObject, IRequiresDisplayInfo, IPersistable
	{
		/// <summary>
		/// ChangePane sends the first flag when a change affects sizes and the second when it
		/// affects painting only.
		/// </summary>
		private const SetPropFlag LayoutChanged = (SetPropFlag)4143;
		private const SetPropFlag AppearanceChanged = (SetPropFlag)32;

		// A division of space
		public Pane()
		{
			// -1 means no explicit gap: MeasureExtent then adds 2 below a title, or 15 before an
			// untitled pane that is not the first.
			SeparationGap = -1;
			PaneWeight = 1;
		}

		// Set the display information
		void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo di)
		{
			// The title gets the same display info so its changes reach the chart; a title created
			// later is given it in the Title getter.
			pDisplayInfo = (ChartDisplayInfo)di;
			if (TitleElement!= null)
				((IRequiresDisplayInfo)TitleElement).SetDisplayInfo(di);
		}

		void IPersistable.Serialize(bool bSaving, IPersistBase pb)
		{
			pb.Serialize("Proportion", ref PaneWeight, 1);
			pb.Serialize("InsideColor", ref InsideFillColor, Color.Empty);
			InsideBackAdornment = (IAdornment)pb.Serialize("InsideBackObject", InsideBackAdornment, null,  
				ObjFlags.SaveSimple | ObjFlags.Optional);
			// Compatibility 2
			if ((pb.FileMask & 8)!=0)
				TitleElement = (Title)pb.Serialize("Title", TitleElement, "Title", 0);
			// Files older than version 25 leave SeparationGap unchanged on load.
			if (pb.FileVersion >= 25)
				pb.Serialize("Separation", ref SeparationGap, -1);
		}

		/// <summary>
		/// Does nothing until display info has been set, so a detached pane can be configured
		/// freely.
		/// </summary>
		private void ChangePane(bool bRefresh)
		{
			if (pDisplayInfo != null)
				pDisplayInfo.NotifySetProp(bRefresh?LayoutChanged:AppearanceChanged);
		}

		/// <summary>
		/// Resets the count and the four spans; AddAxis then fills slots in order and throws once
		/// more than n axes are added.
		/// </summary>
		internal void AllocateAxes(int n)
		{
			Axes = new Axis[n];
			AxisCount = 0;
			HeaderSpan = 0;
			FooterSpan = 0;
			RightSpan = 0;
			LeftSpan = 0;
		}
		internal void AddAxis(Axis a)
		{
			Axes[AxisCount++] = a;
		}

		// Computes the inside size of the pane
		internal int MeasureExtent(IGraphicsEx g, bool bFirstPane)
		{
			// Example: a title 20 high with Separation -1 gives 22; an untitled second pane with
			// -1 gives 15, the first gives 0.
			int nRtn = 0;
			// Size of the titles
			if (TitleElement != null)
			{
				nRtn += TitleElement.MeasureHeight(g);
				if (SeparationGap < 0)	
					nRtn += 2;
				else
					nRtn += SeparationGap;
			}
			else
			{	// No title
				if (SeparationGap < 0)	
					nRtn += (bFirstPane ? 0 : 15);	
				else
					nRtn += SeparationGap;
			}
			// Cached so LayoutPanes and PaintTitle reuse it without measuring again.
			return LayoutExtent = nRtn;
		}

		// This returns the bounds of the pane from the chart
		internal Rectangle GetInnerBounds()
		{
			// The insets are the space LayoutPanes leaves at each end for the other panes;
			// vertically RightInset is the offset from the top.
			Rectangle rc = (Rectangle)pDisplayInfo.m_rcChart;
			if (pDisplayInfo.m_bHorizontal)
			{
				rc.X += LeftInset;
				rc.Width -= LeftInset + RightInset;
			}else
			{
				rc.Y += RightInset;
				rc.Height -= LeftInset + RightInset;
			}
			return rc;
		}

		// Draw the title of the pane
		internal void PaintTitle(MarkerPaint p)
		{
			// Titles are not drawn in 3D view.
			if (TitleElement != null && !p.m_b3DViewVal)
			{
				Rectangle rc = (Rectangle)pDisplayInfo.m_rcChart;
				// Shifts the rectangle by the depth offset, matching the drawn front face.
				rc.Y -= pDisplayInfo.m_zDesp;
				rc.X += pDisplayInfo.m_zDesp;
				int nIncrease = LayoutExtent;
				// The title band, LayoutExtent deep, sits at the right edge of the inner area when
				// horizontal, otherwise just above it.
				if (pDisplayInfo.m_bHorizontal)
				{
					rc.X = rc.Right - RightInset - 1;
					rc.Width = nIncrease;
				}else
				{
					rc.Y += RightInset - nIncrease + 1;
					rc.Height = nIncrease;
				}
				TitleElement.Draw(p, null, ref rc, true);
			}

		}

		// Called when we are about to draw, it computes appropriate values
		internal void UpdateTitleDockArea()
		{	// Sets the docking position
			// Matches the side where PaintTitle places the band.
			if (TitleElement!= null)
				TitleElement.dockAreaValue = (pDisplayInfo.m_bHorizontal ? DockArea.Right: DockArea.Bottom);
		}
		

		/// <summary>
		/// Proportion
		/// </summary>
		[
		Name("Pane.Proportion"),
		NotifyParentProperty(true),
		DefaultValue(0)
		]
		public int Proportion
		{
			get{return PaneWeight;}
			set
			{
				// A weight of 0 makes LayoutPanes skip this pane when measuring and give it no
				// share of space.
				PaneWeight = value;
				ChangePane(true);
			}
		}

		/// <summary>
		/// Gets/sets the space between a pane and the previous one.
		/// </summary>
		[
		NotifyParentProperty(true),
		Name("Pane.Separation"),
		DefaultValue(-1)
		]
		public int Separation
		{
			get{return SeparationGap;}
			set
			{
				SeparationGap = value;
				ChangePane(true);
			}
		}

		/// <summary>
		/// Title
		/// </summary>
		[
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter)),
		Name("Pane.Title"),
		NotifyParentProperty(true)
		]
		public Title Title
		{
			get
			{
				// Reading Title creates one, so later layouts count its height even if no text is
				// set.
				if (TitleElement == null)
				{
					TitleElement = new Title();
					TitleElement.lineAlignmentValue = System.Drawing.StringAlignment.Center;
					TitleElement.alignmentValue = System.Drawing.StringAlignment.Near;
					((IRequiresDisplayInfo)TitleElement).SetDisplayInfo(pDisplayInfo);	
				}
				return TitleElement;
			}
			set
			{
				TitleElement = value;
				ChangePane(true);
			}
		}

		/// <summary>
		/// InsideBackObject property
		/// </summary>
		[
		Name("Pane.InsideBackObject"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Browsable(false)
		]
		public IAdornment InsideBackObject
		{
			get{return InsideBackAdornment;}
			set
			{
				InsideBackAdornment = value;
				ChangePane(false);
			}
		}

		/// <summary>
		/// Inside Color
		/// </summary>
		[Name("Pane.InsideColor")]
		public System.Drawing.Color InsideColor
		{
			get{return InsideFillColor;}
			set
			{
				InsideFillColor = value;
				ChangePane(false);
			}
		}

		// The bounds of the pane
		[
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Browsable(false)
		]
		public Rectangle Bounds
		{
			get{return GetInnerBounds();}
		}
		[EditorBrowsable(EditorBrowsableState.Never)] 
		public bool ShouldSerializeInsideColor()
		{
			// Lets the designer omit the color while it is empty.
			return !InsideFillColor.IsEmpty;
		}

		// Fields
		private ChartDisplayInfo pDisplayInfo;
		/// <summary>
		/// Filled by LayoutPanes and read by GetInnerBounds and PaintTitle.
		/// </summary>
		internal int LeftInset;
		internal int RightInset;	
		internal int PaneWeight;
		internal int SeparationGap;
		internal int AxisCount;
		internal Axis[] Axes;
		internal Color InsideFillColor;
		internal IAdornment InsideBackAdornment;
		internal Title TitleElement;
		/// <summary>
		/// Reset to 0 by AllocateAxes.
		/// </summary>
		internal int HeaderSpan;
		internal int FooterSpan;
		internal int LeftSpan;
		internal int RightSpan;
		internal int LayoutExtent;
	}
}
