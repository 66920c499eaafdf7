/*
 * Chart titles: a Title holds text, colours, alignments, a dock area, flags and a margin, and
 * draws itself into one slot of the chart's dock-area rectangles, then shrinks that slot by its
 * measured size so the next title stacks beside it. It gets its display context through
 * SetDisplayInfo. Setters that change a title's size call UpdateMargin, and the rest only repaint
 * through UpdateDisplay. As a UI object it answers strings, values and menu commands, and runs an
 * in-place TextBox editor that commits on lost focus. TitleCollection creates TitleDockable items,
 * reserves margin space for them, draws them in list order and hit-tests by rerunning that draw
 * pass.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Design;

namespace SysaVo.ChartFX
{
   [DefaultProperty("Text")]
   public partial class Title : MarshalByRefObject, IRequiresDisplayInfo, IPersistable, IUIObject, IPositionable, IDisposable
   {
	  internal	string				textValue;
	  internal	Color				textColorValue;
	  internal	Color				backColorValue;
	  internal	StringAlignment 	alignmentValue;
	  internal	StringAlignment 	lineAlignmentValue;
	  /// <summary>
	  /// Captured by the constructor as the baseline ShouldSerializeLineAlignment compares against.
	  /// </summary>
	  internal	StringAlignment 	defaultLineAlignment;
	  internal	DockArea			dockAreaValue;
	  /// <summary>
	  /// Captured by the constructor as the baseline ShouldSerializeDockArea compares against.
	  /// </summary>
	  internal	DockArea			defaultDockArea;
	  /// <summary>
	  /// Null means the font comes from the display info (see EffectiveFont); a set font is passed
	  /// to DrawingUtils.DisposeFont when replaced and on Dispose.
	  /// </summary>
	  internal	Font				fontOverride;
	  internal	TitleFlag			flagsValue;
	  /// <summary>
	  /// Width is Gap, inset from both ends of the title along its edge in Draw; Height is LineGap.
	  /// MeasureSize adds both to the text size.
	  /// </summary>
	  internal	Size				marginSize = new Size(0,0);
	  internal	Link				linkObject;

	  /// <summary>
	  /// Layout rectangle from the last painted Draw, before any vertical swap; TitleEdit_D places
	  /// the editor box from it.
	  /// </summary>
	  private	Rectangle	m_rectText;
	  /// <summary>
	  /// Set through IPositionable; -1 makes GetString return null for the element name.
	  /// </summary>
	  private	int			m_nPosition;
      internal IDisplayInfo     displayInfo = null;

	  /// <summary>
	  /// The delegate instances are kept so InPlaceEditor_LostFocus can unhook the same objects it
	  /// hooked.
	  /// </summary>
	  private EventHandler		m_virtual_OnLostFocus;
	  private KeyEventHandler	m_virtual_OnKeyDown;

	  // The defaults the property attributes name: empty text, centred, on top at the outer edge
	  // (Far), inside the drawing area, a line gap of 2.
	  public Title()
	  {
		 textValue = string.Empty;
		 alignmentValue = StringAlignment.Center;
		 lineAlignmentValue = defaultLineAlignment = StringAlignment.Far;
		 dockAreaValue = defaultDockArea = DockArea.Top;
		 flagsValue = TitleFlag.Clientarea;
		 marginSize.Height = 2;
	  }

      void IDisposable.Dispose()
      {
         DrawingUtils.DisposeFont(ref fontOverride, false);
      }

      /// <summary>
      /// The link is re-initialized against the new display, and margins are recomputed because
      /// measuring depends on displayInfo.
      /// </summary>
      void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo disp)
      {
         displayInfo = disp;
         if (linkObject != null)
            linkObject.Initialize(this, disp as ChartDisplayInfo);
         UpdateMargin();
      }

	  int IPositionable.Position 
	  { 
         set {m_nPosition = value;} 
	  }
   
	  string IUIObject.GetString(UIString nStringID)
	  {
         switch (nStringID)
         {
            case UIString.DataLabelName:
               return textValue;
            case UIString.DataElementName:
			   // The element name is "Title" plus the position, formatted with the owner chart's
			   // culture, so position 2 gives "Title2". The cast needs a ChartDisplayInfo to have
			   // been set.
			   if (m_nPosition == -1)
				   return null;
               return string.Format(((ChartDisplayInfo) displayInfo).OwnerChart.CurrentCulture, 
                  "Title{0}", m_nPosition);
         }
         return null;
      }

	  object IUIObject.GetValue(UIValue nValueID)
      {
         switch (nValueID)
         {
            case UIValue.URL:
               // Returns the field, not the Link property, so this is null until Link has been
               // read or set up.
               return linkObject;
            case UIValue.DataColor:
            case UIValue.LabelColor:
               return TextColor;
         }
         return null;
      }

	  void IUIObject.OnCommandEvent(object sender, CommandsEventArgs e)
	  {
	   ChartDisplayInfo di = displayInfo as ChartDisplayInfo;
	   if (di == null)
		  return;

	   switch ((CommandID) e.nID)
	   {
	   case CommandID.Font:
		  Font = DrawingUtils.ShowFontDialog(Font);
		  break;			 
	   case CommandID.FontColor:
		  // The palette entry chosen by e.nID2 replaces the colour, but the current alpha of
		  // TextColor is kept.
		  TextColor = DrawingUtils.ColorWithAlpha(TextColor.A, di.OwnerChart.acd.Colors[e.nID2]);
		  break;
	   case CommandID.EditText:
		  TitleEdit_D(di);
		  break;
	   default:
		  // Unhandled commands set bContinue so the caller can process them further.
		  e.bContinue = true;
		  break;
	   }
	  }

      int IUIObject.GetCommandMenu(object sender, int nHotSpot, int nHotSpot2)
	  {
		  return (int) CommandID.TitleMenu;
	  }

	  HitType IUIObject.HitType
	  {
         get {return HitType.Title;}
	  }

      bool IUIObject.MouseTrack(int x, int y)
      {return false;}    


	  private void InPlaceEditor_KeyDown(object sender, KeyEventArgs e)
	  {
	   ChartDisplayInfo  di = displayInfo as ChartDisplayInfo;
	   // Enter only moves focus to the chart, which raises LostFocus, and that handler commits the
	   // text.
	   if (e.KeyCode == Keys.Enter)
	   {
		  // enter
		  di.OwnerChart.Focus();
		  return;
	   }
	   if (e.KeyCode == Keys.Escape)
	   {
		  // escape
		  TextBox box = (TextBox) sender;

	      // Escape first restores the box to the current Text, so the commit in LostFocus writes
	      // back the unchanged value.
	      box.Text = Text;
		  di.OwnerChart.Focus();
		  return;
	   }
	  }

	  private void InPlaceEditor_LostFocus(object sender, EventArgs e)
	  {
	   TextBox box = (TextBox) sender;
	   ChartDisplayInfo      di = displayInfo as ChartDisplayInfo;

	   // The text is committed before the handlers are unhooked and the box is removed. The
	   // SecurityException catches below let the remaining steps still run.
	   Text = box.Text;
		
	   try
	   {
		   box.LostFocus -= m_virtual_OnLostFocus;
		 box.KeyDown -= m_virtual_OnKeyDown;
	   }
	   catch (System.Security.SecurityException){}
		
	   di.OwnerChart.Focus();

	   try
	   {
	   box.Hide();
	   box.Parent.Controls.Remove(box);
	   }
	   catch (System.Security.SecurityException){}
	  }

	  internal void BeginEdit()
	  {
	   ChartDisplayInfo di = (ChartDisplayInfo) displayInfo;
	   if (di == null)
		  return;

	   // An empty title gets a placeholder resource string, and the chart is updated so a paint
	   // pass can lay it out and record m_rectText before the box is placed.
	   if (textValue.Length == 0)
	   {
		  Text = di.OwnerChart.GetResourceString("Title");
		  di.OwnerChart.m_chart.Update();
	   }

       this.TitleEdit_D(di);
	  }

	  private void TitleEdit_D(ChartDisplayInfo di)
	  {
	   // Left and right titles run vertically. The box is still horizontal, so its size swaps the
	   // stored rectangle's width and height.
	   bool bVertical = (dockAreaValue == DockArea.Left || dockAreaValue == DockArea.Right);

	   TextBox box = new TextBox();
	   box.Text = textValue;
	   box.BorderStyle = BorderStyle.FixedSingle;
	   box.ForeColor = TextColor;
	   Color colorBack = BackColor;
   	   try
       {box.BackColor = (colorBack.A == 255) ? colorBack : di.OwnerChart.BackColor;}
       catch (System.Security.SecurityException) {}
	   // Far alignment turns the box right-to-left so typing follows the title's alignment.
	   box.RightToLeft = (   (alignmentValue == StringAlignment.Far)   ?   RightToLeft.Yes   :   RightToLeft.Inherit   );
	  
	   if (bVertical)
	   {
		  // For a left title at X=0, Y=100, 20 wide and 200 tall, the box goes to (0, 200) with
		  // size 200×20. For a right title, Left is Right minus the height.
		  box.Left = (dockAreaValue == DockArea.Left) ? 
			 m_rectText.X : 
			 m_rectText.Right - m_rectText.Height;
		  box.Top = (m_rectText.Y + m_rectText.Bottom) / 2;

		  box.Size = new Size(m_rectText.Height, m_rectText.Width);
	   }
	   else
	   {
		  box.Left = m_rectText.X;
		  box.Top = m_rectText.Y;

		  box.Size = new Size(m_rectText.Width, m_rectText.Height);
	   }
	   
	   box.Font = Font;
	   box.Parent = di.OwnerChart.m_chart;			
	   box.Show();

	   m_virtual_OnLostFocus = new EventHandler(this.InPlaceEditor_LostFocus);
       m_virtual_OnKeyDown = new KeyEventHandler(this.InPlaceEditor_KeyDown);

       try
	   {
	   box.Focus();
       box.SelectAll();

       box.LostFocus += m_virtual_OnLostFocus;
	   box.KeyDown += m_virtual_OnKeyDown;
	   }
	   catch (System.Security.SecurityException){}
	  }

		internal Font EffectiveFont
		{
         get
         {
            // The font is chosen in this order: own font, then the display's font, then a newly
            // created default.
            if (fontOverride != null)
               return fontOverride;
            else if (displayInfo != null)
               return ((IDisplayInfo) displayInfo).Font;
            else
               return DrawingUtils.CreateDefaultFont();
         }
		}      
		
		internal void Draw(MarkerPaint graphics, 
		    Rectangle[] recDockArea, 
			ref Rectangle rectIfEmpty, 
			bool bNoDrawing)
		{
	   // bNoDrawing only selects which suppress flag is checked: MeasureDA for measuring passes,
	   // PaintDA for painting passes.
	   TitleFlag tfRender = 
		(bNoDrawing)   ?   TitleFlag.MeasureDA   :   TitleFlag.PaintDA;

			IGraphicsEx gx = graphics.m_gx;

				// A suppressed title is skipped entirely, leaving recDockArea untouched for later
				// titles.
				if ((flagsValue & tfRender) != 0)
					return;

			gx.CurrentObject = (IUIObject) this;

			int nDockArea = (int) dockAreaValue;
			bool bVertical = (dockAreaValue == DockArea.Left || dockAreaValue == DockArea.Right);

			Rectangle recLayout;
			// A non-empty rectIfEmpty overrides layout. Otherwise the title takes its dock slot,
			// and without Clientarea its extent along the edge is cut to the None slot.
			if (rectIfEmpty.IsEmpty)
			{
				recLayout = new Rectangle(recDockArea[nDockArea].X, 
					recDockArea[nDockArea].Y, 
					recDockArea[nDockArea].Width, 
					recDockArea[nDockArea].Height);

				if ((flagsValue & TitleFlag.Clientarea) == 0)
					if (bVertical)
					{
						recLayout.Y = recDockArea[(int)DockArea.None].Top;
						recLayout.Height = recDockArea[(int)DockArea.None].Height;
					}
					else
					{
						recLayout.X = recDockArea[(int)DockArea.None].Left;
						recLayout.Width = recDockArea[(int)DockArea.None].Width;
					}
			}
			else
				recLayout = rectIfEmpty;

			// Measured with docking, so for left and right titles width and height are already
			// swapped.
			Size recMeasured = MeasureSize(gx, true);

			int nDrawTypeRotation = (dockAreaValue == DockArea.Left) ? 900 : 
										((dockAreaValue == DockArea.Right) ? 2700 : 0);

			// For vertical titles the two alignments trade axes, because the text runs along Y.
			// The boolean is true for Left and Top.
			Rectangle recDisplay = DrawingUtils.AlignRectangle(ref recLayout, ref recMeasured, 
				(bVertical) ? lineAlignmentValue : alignmentValue, 
				(bVertical) ? alignmentValue : lineAlignmentValue, 
				(dockAreaValue == DockArea.Left || dockAreaValue == DockArea.Top), 
				false);

			// The layout is narrowed to the measured breadth and inset by Gap at both ends, so a
			// width of 400 with Gap 10 becomes X+10 and a width of 380.
			if (bVertical)
			{
				recLayout.Width = recDisplay.Width;
				recLayout.X = recDisplay.X;
				recLayout.Y += marginSize.Width;
				recLayout.Height -= 2 * marginSize.Width;
			}
			else
			{
				recLayout.Height = recDisplay.Height;
				recLayout.Y = recDisplay.Y;
				recLayout.X += marginSize.Width;
				recLayout.Width -= 2 * marginSize.Width;
			}

			// In detecting mode only the title's measured area is filled with the marker brush, so
			// hit-testing sees that rectangle instead of glyphs.
			if (graphics.m_bDetecting)
				graphics.m_gx.FillRectangle(graphics.m_brushFill, recDisplay);
			else
			{
					Color colorText = TextColor;
					Color colorBack = BackColor;
					// Inverted titles draw white on black when the background is opaque, and black
					// text on a transparent background.
					if (graphics.IsTypeEx(ChartTypeEx.TitleInverted))
					{
					if (colorBack != Color.Transparent)
					{
						colorBack = Color.Black;
						colorText = Color.White;
					}
					else
						colorText = Color.Black;
					}

				if (colorBack != Color.Transparent)
				{
				Brush brushTransient = new SolidBrush(colorBack);
				gx.FillRectangle(brushTransient, recLayout);
				brushTransient.Dispose();
				}

				// This is stored before the swap below, so the editor gets the on-screen
				// orientation.
				m_rectText = recLayout;
				if (bVertical)
					DrawingUtils.SwapRectangleDimensions(ref recLayout);
				DrawText drawText = new DrawText(colorText, 
                        alignmentValue, 
                        StringAlignment.Near, 
                        DT.NoClip, 
                        nDrawTypeRotation, 
                        nDrawTypeRotation, 
                        true);
                
                        drawText.DrawString(gx, EffectiveFont, textValue, ref recLayout);
                drawText.Dispose();
			}


			// The title uses up part of its slot. With Far, a top slot at Y=0, height 100 and a
			// 20-high title becomes Y=20, height 80. With Near only the height shrinks. Center
			// uses up nothing.
			if (recDockArea != null)
			{
                if (lineAlignmentValue == StringAlignment.Far)
                {
                    switch (dockAreaValue)
                    {
                        case DockArea.Left:
                            recDockArea[nDockArea].X += recMeasured.Width;
                            recDockArea[nDockArea].Width -= recMeasured.Width;
                            break;
                        case DockArea.Top:
                            recDockArea[nDockArea].Y += recMeasured.Height;
                            recDockArea[nDockArea].Height -= recMeasured.Height;
                            break;
                        case DockArea.Right:
                            recDockArea[nDockArea].Width -= recMeasured.Width;
                            break;
                        case DockArea.Bottom:
                            recDockArea[nDockArea].Height -= recMeasured.Height;
                            break;
                    }
                }
                else if (lineAlignmentValue == StringAlignment.Near)
                {
					switch (dockAreaValue)
					{
					case DockArea.Left:
						recDockArea[nDockArea].Width -= recMeasured.Width;
						break;
					case DockArea.Top:
						recDockArea[nDockArea].Height -= recMeasured.Height;
						break;
					case DockArea.Right:
						recDockArea[nDockArea].X += recMeasured.Width;
						recDockArea[nDockArea].Width -= recMeasured.Width;
						break;
					case DockArea.Bottom:
						recDockArea[nDockArea].Y += recMeasured.Height;
						recDockArea[nDockArea].Height -= recMeasured.Height;
						break;
					}
                }
			}

			// Cleared so later drawing is not attributed to this title.
			gx.CurrentObject = null;
		}

		internal Size MeasureSize(IGraphicsEx graphics, bool bDocking)
		{
		// Both margins are converted with XScrToPrn, the X conversion, for width and height alike.
		Size size = graphics.MeasureString(textValue, EffectiveFont).ToSize();
		if (displayInfo != null)
		{
			size.Width += ((IDisplayInfo) displayInfo).XScrToPrn(marginSize.Width);
			size.Height += ((IDisplayInfo) displayInfo).XScrToPrn(marginSize.Height);
		}

			// bDocking swaps the size for left and right docks, giving the size as it lies on the
			// chart.
			if (bDocking)
				if (dockAreaValue == DockArea.Left || dockAreaValue == DockArea.Right)
					DrawingUtils.SwapSize(ref size);

		return size;
		}

		/// <summary>
		/// The unswapped height is the title's thickness whatever its orientation, which
		/// ReserveArea uses as the breadth to reserve.
		/// </summary>
		internal int MeasureHeight(IGraphicsEx graphics)
		{
			return MeasureSize(graphics, false).Height;
		}

      protected void UpdateMargin()
      {
    	if (displayInfo != null)
    		((IDisplayInfo) displayInfo).UpdateMargin(DrawingUtils.DockAreaToFlag(dockAreaValue));
      }
      
      protected void UpdateDisplay()
      {
    	if (displayInfo != null)
    		((IDisplayInfo) displayInfo).Repaint();
      }

	  [System.ComponentModel.NotifyParentProperty(true)]
	  [EldevexDescription("Title.TextColor")]
	  public Color TextColor
	  {
         get
         {
            // With a display set, the display may substitute the element colour for the stored
            // one.
            if (displayInfo != null)
               return ((IDisplayInfo) displayInfo).GetElementColor(ElementColor.TitleText, textColorValue);
            return textColorValue;
         }
         set
         {
            textColorValue = value;
            UpdateDisplay();
         }
	  }

      [System.ComponentModel.NotifyParentProperty(true)]
	  [EldevexDescription("Title.Text")]
	  [DefaultValue("")]
	  public string Text
	  {
         get 
         {return textValue;}
         set 
         {
            textValue = value;
            UpdateMargin();
         }
	  }

      [EditorBrowsable(EditorBrowsableState.Never)]
	  public bool ShouldSerializeTextColor()
	  {
		// An unset (Empty) colour is not serialized.
		return !textColorValue.IsEmpty;
	  }

	  [EldevexDescription("Title.BackColor")]
	  [System.ComponentModel.NotifyParentProperty(true)]
	  public Color BackColor
	  {
         get 
         {return backColorValue;}
         set 
         {
            backColorValue = value;
            UpdateDisplay();
         }
	  }

      [System.ComponentModel.NotifyParentProperty(true)]
	  [EldevexDescription("Title.Alignment")]
	  [DefaultValue(StringAlignment.Center)]
	  public StringAlignment Alignment
	  {
         get 
         {return alignmentValue;}
         set 
         {
            alignmentValue = value;
            UpdateDisplay();
         }
	  }
      [EldevexDescription("Title.Font")]
	  [System.ComponentModel.NotifyParentProperty(true)]
	  public Font Font
	  {
         // Reading goes through EffectiveFont, so it returns an inherited or default font when
         // none was set.
         get 
         {return EffectiveFont;}
         set 
	     {
         	// The previous own font is disposed before the new one is stored; setting null returns
         	// to the inherited font.
         	DrawingUtils.DisposeFont(ref fontOverride, false);
         	
            fontOverride = value;
            
            UpdateMargin();
         }
	  }

	  [System.Obsolete("Use Link.Url")]
      [Browsable(false)]
	  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
	  public string URL
	  {
         // Goes through Link, so reading this creates the Link object if needed.
         get 
         {return Link.Url;}
         set 
         {Link.Url = value;}
	  }

      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [Browsable(false)]
      public Link Link
	  {
         get 
         {
         if (linkObject == null)
			 	linkObject = new Link(this, displayInfo as ChartDisplayInfo, false);
         return linkObject;
         }
	  }

      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [Browsable(false)]
      public TitleFlag Flags
	  {
         get 
         {return flagsValue;}
         set 
         {
            flagsValue = value;
            UpdateDisplay();
         }
	  }

      [System.ComponentModel.NotifyParentProperty(true)]
	  [EldevexDescription("Title.DrawingArea")]
	  [DefaultValue(true)]
	  public bool DrawingArea
	  {
         get 
         {
            // DrawingArea is a view of the Clientarea bit; Draw clips the title's length to the
            // drawing area when it is clear.
            return ((flagsValue & TitleFlag.Clientarea) != 0);
         }
         set 
         {
            if (value)
            {
               flagsValue |= TitleFlag.Clientarea;
            }
            else
            {
               flagsValue &= ~TitleFlag.Clientarea;
            }
            UpdateDisplay();
         }
	  }


      [System.ComponentModel.NotifyParentProperty(true)]
	  [EldevexDescription("Title.LineGap")]
	  [DefaultValue(typeof(int), "2")]
	  public int LineGap
	  {
         get 
         {return marginSize.Height;}
         set 
         {
            marginSize.Height = value;
            // LineGap adds to the measured height, so margins are recomputed, while Gap below only
            // repaints.
            UpdateMargin();
         }
	  }

      [System.ComponentModel.NotifyParentProperty(true)]
	  [DefaultValue(typeof(int), "0")]
	  [EldevexDescription("Title.Gap")]
	  public int Gap
	  {
         get 
         {return marginSize.Width;}
         set 
         {
            marginSize.Width = value;
            UpdateDisplay();
         }
	  }




      [EditorBrowsable(EditorBrowsableState.Never)]
	  public bool ShouldSerializeBackColor()
	  {
      	// A fully transparent colour (alpha 0) is not serialized.
      	return !(backColorValue.A == 0);
	  }

      [EditorBrowsable(EditorBrowsableState.Never)]
	  public bool ShouldSerializeFont()
	  {
		return (fontOverride != null);
	  }

      public override string ToString()
      {
         return textValue;
      }

   }

   [DefaultProperty("Text")]
[TypeConverter("SysaVo.ChartFX.Designer.InstanceDescriptorConverter,ChartFX.Designer, Version=6.2.1342.0")]
   public class TitleDockable : Title
   {
      public TitleDockable() : base() {;}

      [System.ComponentModel.NotifyParentProperty(true)]
      [EldevexDescription("TitleDockable.DockArea")]
      public DockArea DockArea
      {
         get {return dockAreaValue;}
         set
         {
            // The DefaultOnly flag locks the dock area: assignments are silently ignored.
            if ((flagsValue & TitleFlag.DefaultOnly) != 0)
                return;

            // UpdateMargin runs after the change, so it recomputes the margin of the new dock
            // area.
            dockAreaValue = value;
            UpdateMargin();
         }
      }

      [System.ComponentModel.NotifyParentProperty(true)]
      [EldevexDescription("TitleDockable.LineAlignment")]
      public StringAlignment LineAlignment
      {
         get {return lineAlignmentValue;}
         set
         {
            lineAlignmentValue = value;
            UpdateDisplay();
         }
      }


      [EditorBrowsable(EditorBrowsableState.Never)]
      public bool ShouldSerializeLineAlignment()
      {
		  // Serialized only when different from the constructor's default.
		  return (lineAlignmentValue != defaultLineAlignment);
      }

      [EditorBrowsable(EditorBrowsableState.Never)]
      public bool ShouldSerializeDockArea()
      {
         return (dockAreaValue != defaultDockArea);
      }
   }


   public sealed partial class TitleCollection : DisplayBaseCollection
   {

      protected override object NewItem()
      {return new TitleDockable();}

	  internal void DrawAll(MarkerPaint graphics, Rectangle[] recDockArea)
	  {
	   // The shared empty rectangle makes every title lay out from its dock slot, and Draw shrinks
	   // those slots so titles in the same area stack in list order.
	   if (Count == 0)
		  return;

	   Rectangle recIfEmpty = new Rectangle(0,0,0,0);
	   
	   foreach (TitleDockable title in List)
		  title.Draw(graphics, recDockArea, ref recIfEmpty, false);
	  }

	  internal void ReserveArea(SetPropFlag sp, 
		  ref Rectangle rectAdjust, IGraphicsEx gx)
	  {
		  foreach (TitleDockable title in List)
   	      {
		  // A title reserves space only when its dock area is among the positions in sp and it is
		  // not Detached.
		  SetPropFlag winPos = DrawingUtils.DockAreaToFlag(title.dockAreaValue);
		  if (title != null && (sp & winPos) != 0 && ((title.flagsValue & TitleFlag.Detached) == 0))
		  {
		  // Reserves the unswapped measured height, so rectAdjust grows on that side by the
		  // title's thickness.
		  int nBreadth = title.MeasureHeight(gx);

		  DrawingUtils.InflateByFlag(ref rectAdjust, winPos, nBreadth);
			  }
		  }
	  }

	  internal TitleDockable FindByDockArea(DockArea da, TitleFlag tf)
	  {
	   // Returns the first title in that dock area whose flags share no bit with tf, or null.
	   foreach (TitleDockable title in List)
		  if (title.dockAreaValue == da
			  && ((title.flagsValue & tf) == 0))
			 return title;
		return null;
	  }

      internal IUIObject HitTest(MarkerPaint graphics, Rectangle[] recDockArea)
      {
         Rectangle recIfEmpty;

         if (Count != 0)
         {
            recIfEmpty = new Rectangle(0, 0, 0, 0);
            foreach (TitleDockable title in List)
            {
               // The same draw pass as DrawAll is run, and the first title in list order whose
               // area the detection marks is returned.
               title.Draw(graphics, recDockArea, ref recIfEmpty, false);

               if (graphics.DetectCheck())
                  return title;
            }
         }
         return null;
      }

	  public TitleDockable this[int n]
	  {
         get
         {
		  EnsureCount(n);
		  return (TitleDockable) List[ n ];
         }
	  }

      [EditorBrowsable(EditorBrowsableState.Never)]
	  public void AddRange(TitleDockable[] items)
	  {
      // After adding, margins for all dock positions are recomputed, because the new titles may
      // sit in any area.
      AddItems(items);
    	if (displayInfo != null)
		    	displayInfo.UpdateMargin(SetPropFlag.WINPOS_ALL_LSET);
	  }

      [EditorBrowsable(EditorBrowsableState.Never)]
      public void Add(TitleDockable title)
      {
         // Goes through AddRange so single adds also trigger the margin update.
         AddRange(new TitleDockable[1] { title });
      }

	  public void CopyTo(Title[] items, int index)
	  {
		  List.CopyTo(items, index);
	  }

	  public int IndexOf(Title title)
	  {
	   return base.IndexOf(title);
	  }

   }

}
