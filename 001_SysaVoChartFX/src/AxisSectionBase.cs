using System;
using System.Drawing;
using System.ComponentModel;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Design;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// A base class for <see cref="Axis.TickMarks">TickMarks</see> class.
	/// </summary>
	public abstract class AxisSectionBase : MarshalByRefObject, IUIObject
	{
		/// <summary>
		/// A class constructor.
		/// </summary>
		public AxisSectionBase()
		{
		}

		/// <summary>
		/// Both gridlines are tagged with the axis-grid element colour so themed colours apply
		/// after attaching.
		/// </summary>
		internal void AttachDisplayInfo(IDisplayInfo displayInfo)
		{
			DisplayInfo = (ChartDisplayInfo)displayInfo;
			DrawingUtils.SetDisplayInfoRecursive(GridLine, DisplayInfo);
			DrawingUtils.SetDisplayInfoRecursive(MinorGridLine, DisplayInfo);
			if (GridLine != null)
				GridLine.elementColor = ElementColor.Axis_Grid;
			if (MinorGridLine != null)
				MinorGridLine.elementColor = ElementColor.Axis_Grid;

			if (LinkSettings != null)
				LinkSettings.Initialize (this, DisplayInfo);
		}

		internal Line CreateGridLine()
		{
			return new Line (DisplayInfo, ElementColor.Axis_Grid);
		}

		/// <summary>
		/// The same call reads or writes depending on the form; older files below version 20 carry
		/// no text colour, alternate colour or link.
		/// </summary>
		internal void SerializeSettings (bool bSerializing, IPersistBase form)
		{
			int nMask = form.FileMask;

			GridLine = (Line)form.Serialize ("Grid", GridLine, "Line", ObjFlags.None);
			MinorGridLine = (Line)form.Serialize ("MinorGrid", MinorGridLine, "Line", ObjFlags.None);
			MajorTickMark = (TickMark)form.Serialize ("TickMark", MajorTickMark, TickMark.Line);
			MinorTickMarkKind = (TickMark)form.Serialize ("MinorTickMark", MinorTickMarkKind, TickMark.None);
			form.Serialize ("Gridlines", ref gridlinesValue, false);
			form.Serialize ("MinorGridlines", ref minorGridlinesValue, false);
			if (form.FileVersion >= 20)
			{
				form.Serialize ("TextColor", ref textColorValue, Color.Empty);
				form.Serialize ("AlternateColor", ref alternateColorValue, Color.Empty);
				LinkSettings = (Link)form.Serialize ("Link", LinkSettings, "Link", ObjFlags.None);
			}
		}

		/// <summary>
		/// Gets or sets the x-axis and y-axis text color.
		/// </summary>
		[NotifyParentProperty(true)]
		[EldevexDescription ("AxisSectionBase.TextColor")]
		public Color TextColor
		{
			get
			{
				// An empty stored colour lets the display info supply the element default.
				return DisplayInfo.GetElementColor (ElementColor.AxisText, textColorValue);
			}
			set
			{
				textColorValue = value;
				if (DisplayInfo != null)
					DisplayInfo.NotifySetProp (SetPropFlag.Full);
			}
		}

		/// <summary>
		/// Gets or sets the tick mark style: None, Inside, Outside, Line, InsideAndOutside or Cross.
		/// </summary>
		[NotifyParentProperty(true)]
		[EldevexDescription ("AxisSectionBase.TickMark")]
		[DefaultValue (TickMark.Line)]
		public TickMark TickMark
		{
			get
			{
				return MajorTickMark;
			}
			set
			{
				MajorTickMark = value;
				DisplayInfo.NotifySetProp (SetPropFlag.Full);
			}
		}

		/// <summary>
		/// Gets or sets a value that indicates wether the gridlines corresponding to this axis should be drawn.
		/// </summary>
		[NotifyParentProperty(true)]
		[EldevexDescription ("AxisSectionBase.Gridlines")]
		[DefaultValue(false)]
		public bool Gridlines
		{
			get
			{
				return gridlinesValue;
			}
			set
			{
				gridlinesValue = value;
				// Gridlines also trigger a row and column size recalculation, unlike the other
				// setters.
				DisplayInfo.NotifySetProp (SetPropFlag.Full | SetPropFlag.RowColsize);
			}
		}

		/// <summary>
		/// Gets a reference to the <see cref="Line"/> class used to draw gridlines.
		/// </summary>
		[NotifyParentProperty(true)]
		[EldevexDescription ("AxisSectionBase.Grid")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Line Grid
		{
			get
			{
				// Created on first access, so a reader of Grid always gets a line even if none was
				// loaded.
				if (GridLine == null)
					GridLine = CreateGridLine();
				return GridLine;
			}
		}

		/// <summary>
		/// Gets or sets the minor tick mark style: None, Inside, Outside, Line, InsideAndOutside or Cross.
		/// </summary>
		[NotifyParentProperty(true)]
		[EldevexDescription ("Axis.MinorTickMark")]
		[DefaultValue (TickMark.None)]
		public TickMark MinorTickMark
		{
			get
			{
				return MinorTickMarkKind;
			}
			set
			{
				MinorTickMarkKind = value;
				DisplayInfo.NotifySetProp (SetPropFlag.Full);
			}
		}

		/// <summary>
		/// Gets a reference to the <see cref="Line"/> class used to minor draw gridlines.
		/// </summary>
		[NotifyParentProperty(true)]
		[EldevexDescription ("AxisSectionBase.MinorGrid")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Line MinorGrid
		{
			get
			{
				if(MinorGridLine==null)
					MinorGridLine = CreateGridLine();
				return  MinorGridLine;
			}
		}

		/// <summary>
		/// Gets/sets the *minor* gridlines flag
		/// </summary>
		[NotifyParentProperty(true)]
		[EldevexDescription ("AxisSectionBase.MinorGridlines")]
		[DefaultValue(false)]
		public bool MinorGridlines
		{
			get
			{
				return minorGridlinesValue;
			}
			set
			{
				minorGridlinesValue = value;
				DisplayInfo.NotifySetProp (SetPropFlag.Full);
			}
		}

		/// <summary>
		/// Designer serialization skips the text colour while it is empty, the default.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Never)]
		public bool ShouldSerializeTextColor()
		{
			return !textColorValue.IsEmpty;
		}

		/// <summary>
		/// Gets a reference to the link for this axis.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Link Link
		{
			get
			{
				if (LinkSettings == null)
					LinkSettings = new Link ((object)this, DisplayInfo, false);
				return LinkSettings;
			}
		}

		/// <summary>
		/// Gets and sets the alternate color for this axis.
		/// </summary>
		[NotifyParentProperty(true)]
		[EldevexDescription ("AxisBase.AlternateColor")]
		public Color AlternateColor
		{
			get
			{
				return DisplayInfo.GetElementColor (ElementColor.AxisAltBackground, alternateColorValue);
			}
			set
			{
				alternateColorValue = value;
				DisplayInfo.NotifySetProp (SetPropFlag.Full);
			}
		}

		[EditorBrowsableAttribute(EditorBrowsableState.Never)]
		public bool ShouldSerializeAlternateColor()
		{
			return !alternateColorValue.IsEmpty;
		}

		string IUIObject.GetString(UIString nType)
		{
			return(null);
		}

		object IUIObject.GetValue(UIValue nType)
		{
			switch (nType)
			{
				case UIValue.LinkProvider:			// is it a Link
					return (LinkSettings);
				case UIValue.Color:
					return (TextColor);
			}
			return null;
		}

		/// <summary>
		/// Base handler for menu command messages routed from the command bar.
		/// </summary>
		protected virtual void OnCmdEvent(object objSender, CommandsEventArgs command)
		{
			switch ((CommandID)command.nID)
			{
				case CommandID.ShowLegend:
					TextColor = DrawingUtils.ColorWithAlpha (TextColor.A, DisplayInfo.OwnerChart.acd.Colors[command.nID2]);
					break;
				case CommandID.Gridlines:
					Gridlines = !Gridlines;
					break;
				default:
					// Unhandled commands set bContinue so the command is passed on to other
					// handlers.
					command.bContinue = true;
					break;
			}
		}

		void IUIObject.OnCommandEvent(object objSender, CommandsEventArgs command)
		{
			OnCmdEvent(objSender, command);
		}

		/// <summary>
		/// Retrieves and returns the command menu for this axis.
		/// </summary>
		protected internal virtual int GetCmdMenu ()
		{
			return ((int)CommandMenu.NONE);
		}

		int IUIObject.GetCommandMenu(object uio, int x, int y)
		{
			return GetCmdMenu();
		}

		HitType IUIObject.HitType
		{
			get
			{
				return HitType.Axis;
			}
		}

		bool IUIObject.MouseTrack(int x, int y)
		{
			return (false);
		}

		internal ChartDisplayInfo DisplayInfo;

		internal Color textColorValue;
		internal Color alternateColorValue;
		internal bool gridlinesValue;
		internal bool minorGridlinesValue;
		internal Link LinkSettings;
		internal Line GridLine;// gridlines
		internal Line MinorGridLine;// minor gridlines
		internal TickMark MajorTickMark;
		internal TickMark MinorTickMarkKind;
	}
}
