using System;
using System.Drawing;
using System.Security;
using System.Windows.Forms;

using SysaVo.ChartFX.Base;
using SysaVo.ChartFX.Extensions;

namespace SysaVo.ChartFX.UI 
{
internal sealed class ChartOptionsPanel:PropertyTabPage
{
	public ChartOptionsPanel(System.Resources.ResourceSet resSet)
	{
		// The trackball radius is fixed at 55 pixels and is shared by the mouse-to-angle math in
		// On_pictureRotate_MouseMove and the angle-to-position math in OnRotate, so the two stay
		// inverse to each other only while both use this value.
		m_resSet=resSet;
		m_iRadius=55;
		m_bitmapOrigin=new Point(0,0);
		m_isRotate=false;
	}
	
	public override void SetTarget(object b,IUIObject ob,PropertyPagesDialog e)
	{
		// The cast throws if the target is not a ChartCore. SetTarget must run before the page is
		// first shown, because InitComponent and Init read m_base.
		m_base=(ChartCore)b;

		// Set title:
		Text=m_base.F9("General");
	}

	public override Boolean IsValid()
	{
		return true;
	}
#region private, internal members
	/// <summary>
	/// Controls are built lazily on the first time the page becomes visible. The Controls.Count
	/// check keeps later show/hide cycles from building a second set.
	/// </summary>
	override protected void OnVisibleChanged(EventArgs ev)
	{
		if(Visible==true && Controls.Count==0)
			InitComponent();
	}
	/// <summary>
	/// Event handlers are attached before Init runs, so the values Init writes into the up-down
	/// controls and check boxes already fire their handlers. Those handlers recompute the ball
	/// position and the enabled states during setup.
	/// </summary>
	private void InitComponent()
	{
		SuspendLayout();
		ResourceBinder resources=new ResourceBinder(m_resSet,typeof(ChartOptionsPanel));
		CommandBar cs=m_base.Commands;

		// Grid visible setting:
		labelGrid=PropertyPagesDialog.CreateLabel(resources,"lbGrid");
		comboGrid=PropertyPagesDialog.CreateComboBox(resources,"cbGrid");

		// Axes style:
		comboAxes=PropertyPagesDialog.CreateCommandComboBox(resources,"cbAxes",cs,-1,67,-1);
		labelAxes=PropertyPagesDialog.CreateLabel(resources,"lbAxes");

		// Stacked:
		comboStacked=PropertyPagesDialog.CreateCommandComboBox(resources,"cbStacked",cs,-1,64,-1);
		labelStacked=PropertyPagesDialog.CreateLabel(resources,"lbStacked");

		// Cluster/3D:
		checkCluster=PropertyPagesDialog.CreateCheckBox(resources,"checkCluster");
		check3D=PropertyPagesDialog.CreateCheckBox(resources,"check3D");
		checkRotated=PropertyPagesDialog.CreateCheckBox(resources,"checkRotated");

		// Colors:
		labelInsideColor=PropertyPagesDialog.CreateLabel(resources,"lbInsideColor");
		// The drop-down buttons start out showing the chart's current back and inside colors as
		// ARGB integers.
		buttonBackColor=PropertyPagesDialog.CreateCommandButton(resources,"cbBackColor",cs,0x16,((Control)m_base).BackColor.ToArgb());
		labelBackColor=PropertyPagesDialog.CreateLabel(resources,"lbBackColor");
		buttonInsideColor=PropertyPagesDialog.CreateCommandButton(resources,"cbInsideColor",cs,0x16,m_base.InsideColor.ToArgb());

		// Palette
		labelPalette=PropertyPagesDialog.CreateLabel(resources,"lbPalette");
		comboPalette=PropertyPagesDialog.CreateComboBox(resources,"cbPalette");

		// 3D viewing properties:
		labelXAngle=PropertyPagesDialog.CreateLabel(resources,"lbXAngle");
		numXAngle=PropertyPagesDialog.CreateNumericUpDown(resources,"udXAngle");
		labelYAngle=PropertyPagesDialog.CreateLabel(resources,"lbYAngle");
		numYAngle=PropertyPagesDialog.CreateNumericUpDown(resources,"udYAngle");
		pictureRotate=PropertyPagesDialog.CreatePictureBox(resources,"pictureRotate");

		// check smooth
		checkSmooth=PropertyPagesDialog.CreateCheckBox(resources,"checkSmooth");

		// Setup interface
		numXAngle.Increment=5;
		numXAngle.Maximum=90;
		numXAngle.Minimum=-90;

		numYAngle.Increment=5;
		numYAngle.Maximum=+180;
		numYAngle.Minimum=-180;

		pictureRotate.Image=(Image)DrawingUtils.GetResourceString("Rotate.png",true);
		((Bitmap)pictureRotate.Image).MakeTransparent(Color.Magenta);

		// The ball image holds two square frames side by side, each as wide as the image is high.
		// m_iBitmapSize takes that height, and On_pictureRotate_Paint picks one of the two frames.
		m_bitmapRotate=(Bitmap)DrawingUtils.GetResourceString("RotateBalls.png",true);
		m_bitmapRotate.MakeTransparent(Color.Magenta);
		
		m_iBitmapSize=m_bitmapRotate.Height;

		groupEffects=PropertyPagesDialog.CreateGroupBox(resources,"groupEffects",new Control[]{comboAxes,labelAxes,comboStacked,labelStacked, checkSmooth});
		groupColors=PropertyPagesDialog.CreateGroupBox(resources,"groupColors",new Control[]{labelBackColor,buttonBackColor,labelInsideColor,buttonInsideColor,
														   labelPalette,comboPalette});
		group3D=PropertyPagesDialog.CreateGroupBox(resources,"group3D",new Control[]{checkCluster, check3D,checkRotated, labelXAngle,numXAngle,
												   labelYAngle,numYAngle,pictureRotate});

		// Make a owner draw combo
		comboPalette.DrawMode=DrawMode.OwnerDrawFixed;
		comboPalette.DrawItem+=new DrawItemEventHandler(On_comboPalette_DrawItem);

		// Some events...
		numXAngle.ValueChanged+=new EventHandler(On_numXAngle_ValueChanged);
		// LostFocus reuses the ValueChanged handler so the angle is read back into m_Xangle when
		// focus leaves, not only when the value changes.
		numXAngle.LostFocus+=new EventHandler(On_numXAngle_ValueChanged);
		numYAngle.ValueChanged+=new EventHandler(On_numYAngle_ValueChanged);
		numYAngle.LostFocus+=new EventHandler(On_numYAngle_ValueChanged);

		pictureRotate.MouseDown+=new MouseEventHandler(On_pictureRotate_MouseDown);
		pictureRotate.MouseUp+=new MouseEventHandler(On_pictureRotate_MouseUp);
		pictureRotate.MouseMove+=new MouseEventHandler(On_pictureRotate_MouseMove);
		pictureRotate.Paint+=new PaintEventHandler(On_pictureRotate_Paint);
		
		check3D.CheckedChanged+=new EventHandler(On_check3d_CheckedChanged);
		// Both check boxes share one handler because each one decides which of the other 3D
		// controls may be enabled.
		checkRotated.CheckedChanged+=new EventHandler(On_check3d_CheckedChanged);

		Controls.AddRange(new Control[]{groupColors,groupEffects,group3D});

		Size=new Size(376,222);
		TabIndex=0;
		
		Init();

		ResumeLayout(false);
	}
	public override void ApplyChanges()
	{
		// The working angles m_Xangle and m_Yangle reach the chart only here. Editing them on the
		// page changes nothing until ApplyChanges runs.
		m_palette=m_base.acd;
		int i;
		Boolean threeDChanged=check3D.Checked;
		m_base.Cluster=checkCluster.Checked;
		Stacked stackin=(Stacked)comboStacked.SelectedIndex;
		if(stackin!=m_base.Stacked)
			m_base.Stacked=stackin;
		m_base.AxesStyle=(AxesStyle)comboAxes.SelectedIndex;
		m_base.View3D=checkRotated.Checked;
		m_base.AngleX=m_Xangle;
		m_base.AngleY=m_Yangle;
		m_base.Chart3D=threeDChanged;
		
		// An indeterminate state means the chart had some other mix of smoothing flags that one
		// check box cannot show. In that case the flags are left untouched instead of being
		// overwritten.
		if(checkSmooth.CheckState!=CheckState.Indeterminate)
			m_base.SmoothFlags=checkSmooth.CheckState==CheckState.Checked ? SmoothFlags.Smoothing|SmoothFlags.Markers : SmoothFlags.None;

		// Items were added in the same order as PaletteNames, so the combo index maps straight
		// back to the full palette name, not to the shortened text on screen.
		int obji=comboPalette.SelectedIndex;
		if(obji!=-1)
			m_base.Palette=((IContainerX)m_base).PaletteNames[comboPalette.SelectedIndex];

		// SelectedId is -1 when no color was picked, and then the color is left as it is.
		// Otherwise the id indexes m_base.acd.Colors.
		i=buttonBackColor.SelectedId;
		if(i!=-1)
			m_base.aca=m_base.acd.Colors[i];

		i=buttonInsideColor.SelectedId;
		if(i!=-1)
			m_base.acb=System.Drawing.Color.FromArgb((int)m_base.InsideColor.A,m_base.acd.Colors[i]);

		m_base.OnSetProp(ApplySetPropFlags);
	}
	private void Init()
	{
		// Validate controls:
		checkCluster.Enabled=((int)m_base.ade.m_dwTypeProp & 0x800008)==0;
		check3D.Checked=m_base.Chart3D;
		checkCluster.Checked=m_base.Cluster;
		checkRotated.Checked=m_base.View3D;
		comboStacked.SelectedIndex=(int)m_base.Stacked;
		comboAxes.SelectedIndex=(int)m_base.AxesStyle;
		m_Xangle=m_base.AngleX;
		m_Yangle=m_base.AngleY;
		checkSmooth.CheckState=m_base.SmoothFlags==SmoothFlags.None ? CheckState.Unchecked : m_base.SmoothFlags==(SmoothFlags.Smoothing|SmoothFlags.Markers) ? CheckState.Checked : CheckState.Indeterminate;
		// Three-state mode is turned on only when the chart's flags are a mixed combination. In
		// the common cases the user can toggle only between on and off.
		checkSmooth.ThreeState=checkSmooth.CheckState==CheckState.Indeterminate;

///////////////////////////////////////////////////////////////////////////////////////
		// Bring the angles into the -180..180 range of the up-down controls
		if(m_Xangle>180)
			m_Xangle-=360;
		if(m_Yangle>180)
			m_Yangle-=360;
		numXAngle.Value=m_Xangle;
		numYAngle.Value=m_Yangle;
		// OnRotate places the ball from the loaded angles before the picture box is first painted.
		OnRotate();
///////////////////////////////////////////////////////////////////////////////////////

		// Palettes
		ComboBox.ObjectCollection items=comboPalette.Items;
		string []sl=((IContainerX)m_base).PaletteNames;
		string selected=m_base.Palette;

		if(sl==null)
			comboPalette.Enabled=false;
		else
		{
			foreach(string s in sl)
			{
				// Only the text after the last '.' is shown, so a name "A.B" shows as "B". A name
				// without a dot is shown whole.
				int pos=s.LastIndexOf('.');
				string s1;
				if(pos==-1)
					s1=s;
				else
					s1=s.Substring(pos+1);
				int i=items.Add(s1);
				// The comparison uses the full name, so the chart's current palette is
				// preselected. If no name matches, nothing is selected.
				if(s==selected)
					comboPalette.SelectedIndex=i;
			}
		}
		OnOff3D();		
	}
	private void OnOff3D()
	{
		Boolean en=check3D.Checked;
		// check3D is enabled from the chart style test and the type-property bits, independent of
		// its own checked state.
		check3D.Enabled=m_base.EY(Chart3DStyle) && ((int)m_base.ade.m_dwTypeProp & 0x2000)==0;
		bool view3DSupported=m_base.EY(View3DStyle) && ((int)m_base.ade.m_dwTypeProp & 0x6000)==0;
		checkRotated.Enabled=en && view3DSupported;
		// The rotation ball and angle fields need 3D support, 3D turned on and the rotated view
		// checked, so turning off either check box disables all three.
		Boolean en2=view3DSupported && en && checkRotated.Checked;
		pictureRotate.Enabled=en2;
		numXAngle.Enabled=en2;
		numYAngle.Enabled=en2;
	}
	/////////////////////////////////////
	// Event handler code:
	// Translate the associated palette into a combobox item
	private void On_comboPalette_DrawItem(object o,DrawItemEventArgs ev)
	{
		string	Palette;
		// An index of -1 is the combo's edit area when no item is selected, and it is drawn with
		// the chart's current palette.
		if(ev.Index>=0)
			Palette=((IContainerX)m_base).PaletteNames[ev.Index];
		else
			Palette=m_base.Palette;
		// Some protection for exceptions
		if(Palette!=null)
			DrawingUtils.DrawColorSwatches(ev.Graphics,ev.Bounds,Palette,(ev.State & DrawItemState.Selected)!=0);
	}
	private void On_numXAngle_ValueChanged(object o,EventArgs ev)
	{
		// Convert.ToInt16 fits because the up-down ranges stay within -180..180.
		m_Xangle=Convert.ToInt16(numXAngle.Value);
		OnRotate();
		pictureRotate.Invalidate();
	}
	private void On_numYAngle_ValueChanged(object o,EventArgs ev)
	{
		m_Yangle=Convert.ToInt16(numYAngle.Value);
		OnRotate();
		pictureRotate.Invalidate();
	}
	private void On_check3d_CheckedChanged(object o,EventArgs ev)
	{
		OnOff3D();
	}
	
	private void On_pictureRotate_MouseDown(object o,MouseEventArgs ev)
	{
		// A drag starts only when the press lands on the ball's square. That square is
		// m_iBitmapSize wide and centred on m_bitmapOrigin.
		Rectangle rectBitmap=new Rectangle(m_bitmapOrigin.X-m_iBitmapSize/2,m_bitmapOrigin.Y-m_iBitmapSize/2,m_iBitmapSize,m_iBitmapSize);
		if(rectBitmap.Contains(ev.X,ev.Y)==false)
			return;

		m_isRotate=true;
		// A SecurityException from capturing the mouse is ignored. The drag then still works while
		// the pointer stays over the picture box.
		try{pictureRotate.Capture=true;}catch(SecurityException){}
	}
	private void On_pictureRotate_MouseUp(object o,MouseEventArgs ev)
	{
		m_isRotate=false;
		try{pictureRotate.Capture=false;}catch(SecurityException){}
	}
	private void On_pictureRotate_MouseMove(object o,MouseEventArgs ev)
	{
		if(m_isRotate==false)
			return;

		int	w=pictureRotate.Width/2,
			h=pictureRotate.Height/2;

		// The offset is taken from the centre of the picture box, with y flipped so that up is
		// positive.
		double	x=(double)(ev.X-w),
				y=(double)(h-ev.Y);

		double	xPow2	=x*x,	// x^2
				yPow2	=y*y,	// y^2
				rPow2	=((double)m_iRadius)*((double)m_iRadius); // r^2

		// Points outside the circle of radius m_iRadius are ignored, so z below is never the root
		// of a negative number.
		if(xPow2+yPow2>rPow2)
			return; // outside the box.

		// The following is very tricky because the y-z plane has its own coordinate system :)
		double	zPow2	=rPow2-xPow2-yPow2,
				zLen	=Math.Sqrt(zPow2),

				zPow2Y	=zPow2+yPow2,
				zLenY	=Math.Sqrt(zPow2Y),

				zPow2X	=zPow2+xPow2,
				zLenX	=Math.Sqrt(zPow2X);


		// Xangle is the tilt in the y-z plane and Yangle the turn in the x-z plane. With r=55, the
		// centre (x=0, y=0) gives z=55, acos(1)=0 and 90-asin(1)=0, so both angles are 0. At (55,
		// 0), z=0, so Yangle=90-asin(0)=90 and Xangle=0 because zLenY is 0.
		if (zLenY!=0)
			m_Xangle=(int)Math.Round(DrawingUtils.RadiansToDegrees(Math.Acos(zLen/zLenY)));
		else
			m_Xangle=0;

		if (zLenX!=0)
			m_Yangle=90-(int)Math.Round(DrawingUtils.RadiansToDegrees(Math.Asin(zLen/zLenX)));
		else
			m_Yangle=0;

		// Holding Shift mirrors the turn onto the back half of the sphere, giving 90..180. The
		// paint handler then draws the second frame.
		if((ModifierKeys & Keys.Shift)!=0)
			m_Yangle=180-m_Yangle;

		if(y<0) m_Xangle=-m_Xangle;
		if(x<0) m_Yangle=-m_Yangle;

		if(m_Xangle>180)	m_Xangle-=360;
		if(m_Yangle>180)	m_Yangle-=360;

		// Setting the up-down values fires their ValueChanged handlers. Those handlers read the
		// values back, move the ball with OnRotate and repaint it.
		numXAngle.Value=m_Xangle;
		numYAngle.Value=m_Yangle;
	}
	private void On_pictureRotate_Paint(object o,PaintEventArgs ev)
	{
		if(this.pictureRotate.Enabled!=true)
			return;
		// Select proper bitmap on top or bottom:
		Rectangle rectSource;

		// Beyond ±90 degrees of turn the ball is behind the sphere, so the second frame of the
		// strip is drawn.
		if(m_Yangle<-90 || m_Yangle>90)
			rectSource=new Rectangle(m_iBitmapSize,0,m_iBitmapSize,m_iBitmapSize);
		else
			rectSource=new Rectangle(0,0,m_iBitmapSize,m_iBitmapSize);

		ev.Graphics.DrawImage(m_bitmapRotate,m_bitmapOrigin.X-m_iBitmapSize/2,m_bitmapOrigin.Y-m_iBitmapSize/2,rectSource,GraphicsUnit.Pixel);
	}
	/// <summary>
	/// The inverse of the mouse mapping projects the two angles back onto the picture box. With
	/// Xangle=0 and Yangle=90: st=0, sp=1, dval=1, npct2=3025 and pst2=0, so r=55, s=0, and the
	/// ball sits 55 pixels right of centre. Xangle=90 with Yangle=0 gives s=55, so the ball sits 55
	/// pixels above centre.
	/// </summary>
	private void OnRotate()
	{
		double st=Math.Sin(DrawingUtils.DegreesToRadians(m_Xangle)),
			   ct=Math.Cos(DrawingUtils.DegreesToRadians(m_Xangle));
		double sp=Math.Cos(DrawingUtils.DegreesToRadians(90-m_Yangle));

		double	pct2	=m_iRadius*m_iRadius,
				dval	=1.0-(st*st)*(sp*sp),
				npct2	=dval==0 ? pct2 : Math.Abs((pct2)*(sp*sp)*(ct*ct)/dval),
				pst2	=Math.Abs((pct2-npct2)*st*st);

		int r	=(int)Math.Sqrt(npct2),
			s	=(int)Math.Sqrt(pst2);

		if(m_Yangle<0)
			r=-r;
		if(m_Xangle<0)
			s=-s;

		int w=pictureRotate.Width/2,
			h=pictureRotate.Height/2;

		m_bitmapOrigin.X=w+r;
		m_bitmapOrigin.Y=h-s;
	}
#endregion

#region private, internal data
	private const SetPropFlag ApplySetPropFlags=(SetPropFlag)1557472;
	private const ChartStyle Chart3DStyle=(ChartStyle)0x2000;
	private const ChartStyle View3DStyle=(ChartStyle)0x2000000;

	private System.Resources.ResourceSet m_resSet;

	private ChartCore m_base;
	private System.Windows.Forms.GroupBox groupEffects;
	private System.Windows.Forms.GroupBox groupColors;
	private System.Windows.Forms.Label labelGrid;
	private System.Windows.Forms.ComboBox comboGrid;
	private System.Windows.Forms.Label labelAxes;
	private CommandComboBox comboAxes;
	private System.Windows.Forms.Label labelStacked;
	private CommandComboBox comboStacked;
	private System.Windows.Forms.CheckBox checkCluster;
	private System.Windows.Forms.CheckBox check3D;
	private System.Windows.Forms.CheckBox checkRotated;
	private System.Windows.Forms.Label labelInsideColor;
	private System.Windows.Forms.Label labelBackColor;
	private System.Windows.Forms.Label labelPalette;
	private System.Windows.Forms.ComboBox comboPalette;
	private ColorPalette m_palette;
	private CommandDropDown buttonInsideColor;
	private CommandDropDown buttonBackColor;
	private System.Windows.Forms.PictureBox pictureRotate;
	private System.Windows.Forms.GroupBox group3D;
	private System.Windows.Forms.Label labelXAngle;
	private System.Windows.Forms.NumericUpDown numXAngle;
	private System.Windows.Forms.Label labelYAngle;
	private System.Windows.Forms.NumericUpDown numYAngle;
	private System.Windows.Forms.CheckBox checkSmooth;

	/// <summary>
	/// These are the working angles in degrees, kept within -180..180 and applied to the chart only
	/// by ApplyChanges.
	/// </summary>
	private int m_Xangle,
			   m_Yangle;

	private int			m_iRadius;		// The length of rotation ball:-)
	private Bitmap		m_bitmapRotate;
	/// <summary>
	/// This is the centre of the ball in picture-box pixels, set by OnRotate and used for both hit
	/// testing and painting.
	/// </summary>
	private Point		m_bitmapOrigin;
	private int			m_iBitmapSize;
	/// <summary>
	/// This flag is true only between a mouse press on the ball and the next mouse release, and it
	/// gates MouseMove.
	/// </summary>
	private bool		m_isRotate;
#endregion
}
}
