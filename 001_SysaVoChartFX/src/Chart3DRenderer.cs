/*
 * Projects chart geometry from 3D model coordinates to 2D device points and draws shaded shapes
 * with the result: boxes, cylinders and cones, spheres, pie and ring slices, and flat planes. In
 * view-transform mode, SelectView must run before drawing, because it sets the centre, scale,
 * offsets and depth range that Transform and ApplyPerspective read. SelectColor then derives the
 * shaded brushes and edge pens from one base colour, and the drawing methods choose among them by
 * which way each face points. EndPaint, Dispose or the next SelectColor releases those brushes and
 * pens. Polygons, lines and faces convert their points through Proyect. Proyect keeps x/y as they
 * are when Show3D is off, applies an oblique 45-degree shift when the view transform is off, and
 * otherwise applies a table-driven rotation.
 */
using System;
using SysaVo.ChartFX.Base;
using System.Drawing;
using System.Drawing.Drawing2D;


namespace SysaVo.ChartFX
{
	
	//=======================================================================
    internal sealed class Chart3DRenderer : I3DX, IPersistable, IDisposable
	{
		// Const
		internal const int MaxFaces = 32;
		/// <summary>
		/// Degrees per rotation step. AngleXSteps and AngleYSteps count in these units and index
		/// the sine/cosine tables, so a step count of 6 means 30 degrees.
		/// </summary>
		public const int AngleStep = 5;
		internal const int DefaultTilt = 30;

		// Global Variables
		static double[] dSin_Table = null;
		/// <summary>
		/// Sine and cosine tables shared by every instance, with one entry per 5-degree step from 0
		/// to 360 inclusive (73 entries). The first constructed renderer fills them, and RotateXYZ
		/// indexes them by step count.
		/// </summary>
		static double[] dCos_Table = null;

		// Param.
		internal bool UseViewTransform;
		/// <summary>
		/// Master 3D switch. When false, Proyect drops z, SelectColor builds only bevel edge pens,
		/// and Cube, Cylinder and PieSlice take their flat drawing paths.
		/// </summary>
		internal bool m_bShow3D;

		// General
		internal int CenterX;
		/// <summary>
		/// Centre of the scene rectangle, set by SelectView. Transform rotates points around it,
		/// with y flipped so that up is positive during the rotation.
		/// </summary>
		internal int CenterY;

		/// <summary>
		/// Rotation about the horizontal axis (pitch) and the vertical axis (yaw), counted in
		/// AngleStep units. Both act as direct indexes into the sine/cosine tables, so they must
		/// stay within 0..72.
		/// </summary>
		internal int AngleXSteps;
		internal int AngleYSteps;

		/// <summary>
		/// Perspective strength. ApplyPerspective divides it by 200, so 100 shrinks the deepest
		/// point to half size; 0 turns perspective off.
		/// </summary>
		internal int PerspectiveDepth;
		/// <summary>
		/// Fit-to-rectangle scale computed by SelectView. Values are capped at 1, so the scene is
		/// only ever shrunk; they are applied after rotation and before OffsetX/OffsetY.
		/// </summary>
		internal double ScaleX;
		internal double ScaleY;
		/// <summary>
		/// Translation that SelectView computes to centre the scaled scene inside the scene
		/// rectangle. Only the view-transform branch of Transform adds it.
		/// </summary>
		internal int OffsetX;
		internal int OffsetY;	
		/// <summary>
		/// Depth range of the projected scene box, found by SelectView. ApplyPerspective scales
		/// each point by where its z falls inside this range.
		/// </summary>
		internal int MaxDepth;
		internal int MinDepth;

		/// <summary>
		/// Base colour of the last SelectColor call. Cylinder, Sphere and PieSlice derive their
		/// gradients and face shades from it.
		/// </summary>
		internal Color CurrentColor;

		// Brushes X Colors
		internal Brush BackBrush;
		/// <summary>
		/// Face brushes built by SelectColor. Plane, Cube and Cylinder treat a non-null SideBrush
		/// as the sign that shading is active, and fall back to the caller's brush wherever one of
		/// these is null.
		/// </summary>
		internal Brush SideBrush;
		internal Brush TopBrush;
		/// <summary>
		/// Bevel edge pens, created only in flat mode with a ThreeD border. Wall_Simple draws the
		/// dark one along the lower-right edges and the light one along the upper-left edges.
		/// </summary>
		internal Pen DarkEdgePen;
		internal Pen LightEdgePen;
		internal Pen FillPen;
		internal Pen SidePen;
		internal Pen TopPen;
		internal Pen BackPen;
		internal Shadow ShadowStyle;		// Shading Algorithm.
		internal Point LastPoint;			// Last position of MoveTo3D.
		internal Blend ShadeBlend;			// Shading Blend
		/// <summary>
		/// Set by BeginPaint from the device's smoothing capability; DrawPolyLine reads it to
		/// choose between separate line segments and one polygon outline.
		/// </summary>
		private bool m_bAntiAliased;


		//=======================================================================
		// Object Creation
		//=======================================================================
		internal static Chart3DRenderer CreateDefault()
		{
			// Both angles go through the property setters, so the step counts become 0 and the
			// default view is unrotated.
			Chart3DRenderer renderer = new Chart3DRenderer();
			renderer.AngleX = 0;
			renderer.AngleY = 0;
			return renderer;
		}

		//=======================================================================
		internal Chart3DRenderer()
			//=======================================================================
		{
			// Six steps of 5 degrees give a 30-degree default tilt on both axes; a scale of 1
			// leaves points unscaled until SelectView runs.
			AngleXSteps = AngleYSteps = 6;
			ScaleX = ScaleY = 1;

            // Set Default Shading
			ShadowStyle = Shadow.Phong;

			// Global Variables
			if( dSin_Table == null )
			{
				// The tables are filled once for all instances; later constructors see them
				// non-null and skip this block.
				dSin_Table = new double[73];
				dCos_Table = new double[73];
				
				// Entry l holds sin/cos of l*5 degrees, so index 72 is 360 degrees and equals
				// index 0. This lets a step count equal to a full turn still index safely within
				// the array.
				for( int l = 0; l <= 72; ++l )
				{
					dSin_Table[l] = Math.Sin( DrawingUtils.DegreesToRadians( l * 5 ) );
					dCos_Table[l] = Math.Cos( DrawingUtils.DegreesToRadians( l * 5 ) );
				}
			}

		}

		//=======================================================================
		void IDisposable.Dispose()
        //=======================================================================
		{
            // Releases the pens and brushes that SelectColor built; the renderer can keep drawing
            // after a new SelectColor.
            DisposePens();
		}


		//=======================================================================
		// set/read
		//=======================================================================
		void IPersistable.Serialize( bool bWrite, IPersistBase pb )
		{
			// Each call reads or writes the named value through the ref argument, with the given
			// default. Only these five settings are persisted; Show3D itself is not among them.
			pb.Serialize( "Show3DView", ref UseViewTransform, false );
			pb.Serialize( "AngleX", ref AngleXSteps, 6 );
			pb.Serialize( "AngleY", ref AngleYSteps, 6 );
			pb.Serialize( "Perspective", ref PerspectiveDepth, 0 );
            ShadowStyle = (Shadow)pb.Serialize("Shadow", (Enum)ShadowStyle, (Enum)Shadow.Phong);
		}

		//=======================================================================
		public bool Show3D
		//=======================================================================
		{
			// Show3D gates projection as a whole, while Show3DView only chooses between the
			// rotating view and the fixed oblique shift.
			get { return m_bShow3D; }
			set { m_bShow3D = value; }
		}


		//=======================================================================
		// Public Properties
		//=======================================================================
		public bool Show3DView
		{
			get
			{
				// Reads and writes UseViewTransform, the flag that selects the rotating view in
				// Transform, IsVisible and SelectColor.
				return UseViewTransform;
			}
			set
			{
				UseViewTransform = value;
			}
		}

		/// <summary>
		/// Exposed in degrees but stored as a step count, so reading back returns the value
		/// truncated to a multiple of 5 (47 becomes 45).
		/// </summary>
		public int AngleX
		{
			get
			{
				return AngleXSteps * AngleStep;
			}
			set
			{
				// Folds any angle into 0..359. For example, -30 becomes 330.
				while( value < 0 )
					value += 360;
				value %= 360;
				// Pitch is kept within 90 degrees of level: angles up to 180 are capped at 90, and
				// angles above 180 are raised to at least 270. So 120 gives 18 steps (90 degrees),
				// 200 gives 54 steps (270 degrees), and 330 gives 66 steps.
				AngleXSteps = ( value <= 180 ? Math.Min( 90, value ) : Math.Max( 270, value ) ) / AngleStep;
			}
		}
		
		/// <summary>
		/// Yaw may take any angle. It is folded into 0..359 and truncated to whole steps, so -30
		/// gives 66 steps and 359 gives 71.
		/// </summary>
		public int AngleY
		{
			get
			{
				return AngleYSteps * AngleStep;
			}
			set
			{
				while( value < 0 )
					value += 360;
				value %= 360;
				// Dividing a 0..359 angle by 5 keeps the step count within 0..71, inside the
				// 73-entry tables.
				AngleYSteps = value / AngleStep;
			}
		}

		//=======================================================================
		public int Perspective
			//=======================================================================
		{
			// Read by ApplyPerspective on every transformed point; SelectView saves this value,
			// sets it to 0 while measuring, and then restores it.
			get	{ return PerspectiveDepth; }
			set	{ PerspectiveDepth = value; }
		}


		//=======================================================================
		public Shadow Shadow
			//=======================================================================
		{
			get { return ShadowStyle; }
			set	{ ShadowStyle = value; }
		}


		//=======================================================================
		// Public Methods
		//=======================================================================

		//=======================================================================
		public Point Proyect( ref Point3D p3D )
		//=======================================================================
		{
			// With 3D off, the model point is already a device point and z is ignored.
			if( !m_bShow3D )
				return new Point( p3D.x, p3D.y );

			// Point3D is a value type, so the transform works on a copy and the caller's point
			// stays unchanged even though it is passed by ref.
			Point3D p3DCopy = p3D;
			Transform( ref p3DCopy );
			return new Point( p3DCopy.x, p3DCopy.y );
		}


		//=======================================================================
		public void Transform( ref Point3D p3D )
		//=======================================================================
		{
			// The order matters: rotation and perspective need coordinates relative to the scene
			// centre with y pointing up; scale and offset are applied afterwards, in device
			// coordinates.
			if( UseViewTransform )
			{
				// Converts to centre-relative coordinates with y flipped, so the rotations turn
				// the scene around its own middle.
				p3D.x -= CenterX;
				p3D.y = CenterY - p3D.y;

				RotateXYZ( ref p3D, AngleXSteps, AngleYSteps, 0 );
				ApplyPerspective( ref p3D );

				// RESTORE:
				p3D.x += CenterX;
				// Converts back to device coordinates with y pointing down again.
				p3D.y = CenterY - p3D.y;

				// Apply Scale
				ApplyScale( ref p3D );
				
				// Translate to Origin
				p3D.x += OffsetX;
				// OffsetX/OffsetY come from SelectView and shift the scaled scene so that it is
				// centred in the scene rectangle.
				p3D.y += OffsetY;
			}
			else
			{
				int z = p3D.z;
				p3D.z += (int)( -p3D.x * 0.7071 + p3D.x * 0.7071 );
				// Oblique projection: depth moves a point right and up by about 0.7071 of z. For
				// example, z = 100 gives x + 70 and y - 70.
				p3D.x += (int)( z * 0.7071 );
				p3D.y -= (int)( z * 0.7071 );
			}
		}

		//=======================================================================
		public void Resize( ref RECT r, int z, int zf, int nViews )
        //=======================================================================
		{
		}

		//=======================================================================
		public void SelectView(ref RECT rWorld, ref RECT rScene, int z, int zf)
		//=======================================================================
		{
			// Objects
			Point3D[] p3D = new Point3D[8];

			// Basic Handling
			int l, r, t, b, i;
			// Both ratios start at 0 and are only set when the projected box has extent along that
			// axis.
			double dRatioX = 0, dRatioY = 0;

			// Proceedure Data
			ScaleX = ScaleY = 1;
			// Resets the fit so that the measuring Transform calls below see unscaled,
			// untranslated coordinates.
			OffsetX = OffsetY = 0;

			// Adjust to Center
			CenterX = ( rScene.right + rScene.left ) / 2;
			// Sets the rotation centre before any corner is transformed, because Transform reads
			// it.
			CenterY = ( rScene.top + rScene.bottom ) / 2;

			// UnAdjusted  RECTANGLE
			p3D[0].x = p3D[1].x = rScene.left;
			// Builds the eight corners of the scene box. Corners 0-3 lie on the top edge, at
			// depths z and zf and at left and right; corners 4-7 copy them onto the bottom edge.
			p3D[0].y = p3D[1].y = p3D[2].y = p3D[3].y = rScene.top;
			p3D[0].z = p3D[3].z = z;
			p3D[1].z = p3D[2].z = zf;
			p3D[2].x = p3D[3].x = rScene.right;
			// Each bottom corner i copies x and z from top corner i-4.
			for( i = 4; i < 8; ++i )
			{
				p3D[i].x = p3D[i - 4].x;
				p3D[i].z = p3D[i - 4].z;
				p3D[i].y = rScene.bottom;
			}		


			// PROYECT TO GET REFERENCE
			// Force "garanteed" dimentions:
			int nPerspectiveBackup = PerspectiveDepth;
			// Measures the box without perspective, so the bounds and depth range depend only on
			// rotation; ApplyPerspective does nothing while this is 0.
			PerspectiveDepth = 0;
			Transform( ref p3D[0] );
			// The depth range seeds from corner 0 and then widens over the other seven corners;
			// ApplyPerspective uses it later as its 0..1 depth scale.
			MinDepth = MaxDepth = p3D[0].z;
			l = r = p3D[0].x;
			t = b = p3D[0].y;
			// Each remaining corner is transformed in place and widens the running bounds l, r, t,
			// b and the depth range.
			for( i = 1; i < 8; ++i )
			{
				Transform( ref p3D[i] );
				if( p3D[i].x > r )
					r = p3D[i].x;
				else if( p3D[i].x < l )
					l = p3D[i].x;

				if( p3D[i].y > b )
					b = p3D[i].y;
				else if( p3D[i].y < t )
					t = p3D[i].y;

				if( p3D[i].z > MaxDepth )
					MaxDepth = p3D[i].z;
				else if( p3D[i].z < MinDepth )
					MinDepth = p3D[i].z;
			}
			// The caller's perspective setting comes back only after the reference measurements
			// are done.
			PerspectiveDepth = nPerspectiveBackup;


			// ADJUST TO RECT
			if( l != r )
				dRatioX = (double)( rScene.Width - 2 ) / ( r - l );
			// The margin of 2 pixels keeps the fitted scene one pixel inside each edge of the
			// rectangle.
			if( t != b )
				dRatioY = (double)( rScene.Height - 2 ) / ( b - t );

			// Capping at 1 means the scene is shrunk to fit but never enlarged.
			dRatioX = Math.Min( dRatioX, 1 );
			dRatioY = Math.Min( dRatioY, 1 );

			// Scales the bounds the same way ApplyScale will scale points, so the offsets below
			// centre the actual scaled image.
			l = (int)( dRatioX * l );
			r = (int)( dRatioX * r );
			t = (int)( dRatioY * t );
			b = (int)( dRatioY * b );

			// Centres the scaled bounds in the rectangle. For example, with a scene from 0 to 200,
			// projected bounds -20..240 give a ratio of 198/260 ≈ 0.76, scaled bounds -15..182,
			// and OffsetX = (15 + 18) / 2 = 16, which places the image at 1..198.
			OffsetX = ( rScene.left - l + rScene.right - r ) / 2;
			OffsetY = ( rScene.bottom - b + rScene.top - t ) / 2;

			// SAVE:
			ScaleX = dRatioX;
			// Saved last, so that every later Transform call scales and then translates by these
			// values.
			ScaleY = dRatioY;
		}

		//=======================================================================
		public bool IsVisible( int x, int y, int z, out Point3D p3DNormal )
		//=======================================================================
		{
			// Project normal to Eye
			if( UseViewTransform )
			{
				// Treats (x, y, z) as a direction, not a position: it is rotated and put through
				// perspective but not re-centred, and the result's sign tells whether the
				// direction faces the viewer.
				p3DNormal.x = x;
				p3DNormal.y = y;
				p3DNormal.z = z;
				RotateXYZ( ref p3DNormal, AngleXSteps, AngleYSteps, 0 );
				ApplyPerspective( ref p3DNormal );
			}
			else
			{
				// A fixed linear approximation for the oblique view. For example, the direction
				// (0, 0, -50) gives z = -50, which faces the viewer.
				p3DNormal.x = (int)( x * 0.7071 );
				p3DNormal.y = (int)( y * 0.7071 );
				p3DNormal.z = -x / 2 + z - y * 3 / 4;
			}

			// A negative z after projection counts as pointing toward the viewer.
			return( p3DNormal.z < 0 );
		}

		//=======================================================================
		public bool IsPlaneVisible( ref Point3D[] pPlane, out Point3D p3DNormal )
		//=======================================================================
		{
			// Three points are enough to define the plane.
			int i;
			// Only the first three points are transformed and used, so pPlane needs at least three
			// points, and they must not lie on one line for the normal to mean anything.
			Point3D[] pPlaneTransform = new Point3D[3];
			
			// Points are copied before transforming, so the caller's plane stays in model
			// coordinates.
			for( i = 0; i < 3; ++i )
			{
				pPlaneTransform[i] = pPlane[i];
				Transform( ref pPlaneTransform[i] );
			}
			
			// Computes the cross-product normal of the three projected points, one component per
			// line. The winding order of the three points sets the normal's sign, so callers list
			// corners in a consistent order.
			p3DNormal.x = pPlaneTransform[0].y * ( pPlaneTransform[1].z - pPlaneTransform[2].z ) + 
				pPlaneTransform[1].y * ( pPlaneTransform[2].z - pPlaneTransform[0].z ) + 
				pPlaneTransform[2].y * ( pPlaneTransform[0].z - pPlaneTransform[1].z );
			p3DNormal.y = pPlaneTransform[0].z * ( pPlaneTransform[1].x - pPlaneTransform[2].x ) + 
				pPlaneTransform[1].z * ( pPlaneTransform[2].x - pPlaneTransform[0].x ) + 
				pPlaneTransform[2].z * ( pPlaneTransform[0].x - pPlaneTransform[1].x );
			p3DNormal.z = pPlaneTransform[0].x * ( pPlaneTransform[2].y - pPlaneTransform[1].y ) + 
				pPlaneTransform[1].x * ( pPlaneTransform[0].y - pPlaneTransform[2].y ) + 
				pPlaneTransform[2].x * ( pPlaneTransform[1].y - pPlaneTransform[0].y );
			
			// Same rule as IsVisible: a negative z means the face is turned toward the viewer.
			return( p3DNormal.z < 0 );
		}

		//=======================================================================
		public void BeginPaint( IGraphicsEx gx )
        //=======================================================================
		{
            // Cached per paint pass; DrawPolyLine reads it to decide how outlines are drawn.
            m_bAntiAliased = ( gx.Caps & GraphicsExCaps.Smoothing ) != 0;
		}
        
		//=======================================================================
		public void EndPaint(IGraphicsEx gx)
		//=======================================================================
		{
			// Releases the brushes and pens that SelectColor created for this pass; nothing shaded
			// can be drawn until SelectColor runs again.
			DisposePens();
		}

		//=======================================================================
		public void SelectColor(IGraphicsEx gx, Brush brush, Color clr, BorderEffect borderEffect)
		//=======================================================================
		{
			// Store for outters to see.
			CurrentColor = clr;

			// Drops the previous colour's objects first, so each call starts with every brush and
			// pen null and sets only those its branch needs.
			DisposePens();
			
			// FillPen is the fallback outline pen that goes with the caller's fill brush when no
			// shaded brush applies.
			if( brush != null )
				FillPen = DrawingUtils.CreatePenFromBrush( brush );
			else
				FillPen = new Pen( clr );

			// Whether to Shade or not.
			if( ShadowStyle == Shadow.None )
			{
				// No shading: only TopBrush is built. SideBrush stays null, which makes Plane,
				// Cube, Cylinder and Sphere use the caller's brush.
				TopBrush = new SolidBrush( clr );
				TopPen = DrawingUtils.CreatePenFromBrush( TopBrush );
				return;
			}

			// Flat mode builds no face brushes, only the bevel edge pens that the ThreeD border
			// uses.
			if( !m_bShow3D )
			{
				// Edge pens exist only for the ThreeD border; Wall_Simple and Cube check them for
				// null before drawing with them.
				if( borderEffect == BorderEffect.ThreeD )
				{
					Color clrShadow;
					Color clrDim;
					Color clrLight;
					Color clrHighlight;
					
					// Derives four shades from the base colour; only the shadow and light shades
					// are used here.
					DrawingUtils.GetBevelColors( clr, out clrShadow, out clrDim, out clrLight, out clrHighlight );
				
					// Solid Border
					DarkEdgePen = new Pen( clrShadow );
					LightEdgePen = new Pen( clrLight );
				}
				return;
			}

			// Phong shading, or the oblique view, uses two fixed bevel shades; BackBrush stays
			// null, so faces that would use it fall back to the caller's brush.
			if( ShadowStyle == Shadow.Phong || !UseViewTransform )
			{
				Color clrSide;
				Color clrTop;
				
				// Produces one shade for side faces and one for top faces from the base colour.
				DrawingUtils.GetBevelShades( clr, out clrSide, out clrTop );
				TopBrush	= new SolidBrush( clrTop );
				SideBrush	= new SolidBrush( clrSide );
			}
			else
			{
				// Create Colors
				int nRed = clr.R;
				// Other shading in the rotating view derives brightness from how much each axis
				// direction faces the viewer, so the shades follow the current angles.
				int nGreen = clr.G;
				int nBlue = clr.B;
				int nAlpha = clr.A;

				// Compute three different brightness levels corresponding to the direction
				// the shaded surface is facing.  Compute 3 brushes for these colors. 
				Point3D p3DPoint;
				// A direction of length 50 keeps |z| at or below 50 after rotation, so brightness
				// ranges from 50 to 100 percent of the base colour.
				int nBrightness;
				// Brightness for faces whose normal is the x axis. A face turned straight at the
				// viewer (z = -50) gets 100 percent, and one seen edge-on (z = 0) gets 50 percent,
				// so a red channel of 200 becomes 100.
				IsVisible( 50, 0, 0, out p3DPoint );
				// The absolute value makes faces turned toward and away from the viewer equally
				// bright.
				nBrightness = Math.Abs( p3DPoint.z ) + 50;
				TopBrush = new SolidBrush(
					DrawingUtils.ColorFromArgb(
						nAlpha,
						nRed * nBrightness / 100,
						nGreen * nBrightness / 100,
						nBlue * nBrightness / 100 ) );
				IsVisible( 0, -50, 0, out p3DPoint );
				nBrightness = Math.Abs( p3DPoint.z ) + 50;
				SideBrush = new SolidBrush(
					DrawingUtils.ColorFromArgb(
						nAlpha,
						nRed * nBrightness / 100,
						nGreen * nBrightness / 100,
						nBlue * nBrightness / 100 ) );
				IsVisible( 0, 0, -50, out p3DPoint );
				nBrightness = Math.Abs( p3DPoint.z ) + 50;
				BackBrush = new SolidBrush(
					DrawingUtils.ColorFromArgb(
						nAlpha,
						nRed * nBrightness / 100,
						nGreen * nBrightness / 100,
						nBlue * nBrightness / 100 ) );
				// Only this branch builds BackBrush and BackPen; in the other branches, Plane and
				// Cube use the caller's brush and FillPen for back-facing surfaces.
				BackPen = DrawingUtils.CreatePenFromBrush( BackBrush );
			}

			// The top and side outline pens match their brushes, so face edges blend into the
			// fill.
			TopPen = DrawingUtils.CreatePenFromBrush( TopBrush );
			SidePen = DrawingUtils.CreatePenFromBrush( SideBrush );
		}

		//=======================================================================
		public void Plane(IGraphicsEx gx, Point3D[] p3D, int nPoints, Brush brush, Pen pen)
		//=======================================================================
		{
			// Picks one brush and pen for the whole plane, from its orientation when shading is
			// active, otherwise from the caller.
			Brush brPaint;
			Pen penPaint;
			// A non-null SideBrush means SelectColor built shaded brushes for the current mode.
			if( SideBrush != null )
			{
				Point3D p3DNormal;

				// Normal is a "ray".  take away the origin.
				IsPlaneVisible( ref p3D, out p3DNormal );
				// The projected normal chooses the shade: positive z uses the top shade, otherwise
				// a non-negative x uses the side shade, and a negative x uses the back shade.
				if( p3DNormal.z > 0 )
				{
					brPaint = TopBrush;
					penPaint = TopPen;
				}
				else if( p3DNormal.x >= 0 )
				{
					// Side shade, for planes whose normal has a non-negative x.
					brPaint = SideBrush;
					penPaint = SidePen;
				}
				else
				{
					// Back shade; this is null unless SelectColor built brightness-based brushes.
					brPaint = BackBrush;
					penPaint = BackPen;
				}

				// Patch with default brush when necessary
				if( brPaint == null )
				{
					// Falls back to the caller's brush with FillPen when the chosen shade was not
					// built.
					brPaint = brush;
					penPaint = FillPen;
				}
			}
			else
			{
				// Unshaded mode: the caller's brush, outlined with FillPen.
				brPaint = brush;
				penPaint = FillPen;
			}

			// Face flags of 0 mean no ThreeD border, so pen is drawn as a plain outline after the
			// fill.
			FillFace( gx, p3D, nPoints, brPaint, penPaint, pen, 0 );
		}

		//=======================================================================
		public void Polygon3D( IGraphicsEx gx, Point3D[] p3D, int nPoints, Brush brush, Pen pen )
        //=======================================================================
		{
			// Unshaded polygon: projects every point and fills and outlines with the caller's
			// objects; a null brush or pen skips that step.
			int i;
			// One device point per model point; nPoints must not exceed the length of p3D.
			Point[] pt = new Point[nPoints];

			// Convert to 2D
			for( i = 0; i < nPoints; ++i )
				pt[i] = Proyect( ref p3D[i] );

			// Draw Object
			if( brush != null )
				gx.FillPolygon( brush, pt );
			// Outlines go through DrawPolyLine, so anti-aliased output is drawn segment by
			// segment.
			if( pen != null )
				DrawPolyLine( gx, pt, nPoints, pen );
		}

		//=======================================================================
		private void DrawPolyLine( IGraphicsEx gx, Point[] pt, int nPoints, Pen pen )
		//=======================================================================
		{
			// With smoothing on, the outline is drawn as separate lines, including the closing
			// segment back to point 0.
			if( m_bAntiAliased )
			{
				// Segments join consecutive points; nPoints must be at least 1, because the
				// closing line indexes nPoints - 1.
				for( int i = 1; i < nPoints; ++i )
					gx.DrawLine( pen, pt[i - 1].X, pt[i - 1].Y, pt[i].X, pt[i].Y );
				// Closes the outline from the last point back to the first.
				gx.DrawLine( pen, pt[nPoints - 1].X, pt[nPoints - 1].Y, pt[0].X, pt[0].Y );
			}
			else
				gx.DrawPolygon( pen, pt );
		}

		//=======================================================================
		// Design for visible surface rendering => uses shading
		public void FillFace( IGraphicsEx gx, Point3D[] pt, int nPoints, Brush brush, Pen pen, Pen penBorder, Face nFaceFlags )
        //=======================================================================
		{
			// The low 16 bits of the face flags carry the border effect, the same encoding Cube
			// and Cylinder use.
			int i;

			// Objects
			Point[] ptProyected = new Point[nPoints];

			// Converted Constructors.
			BorderEffect nBorder = (BorderEffect)( (int)nFaceFlags & 0xFFFF );

			// Convert to 2D
			for( i = 0; i < nPoints; ++i )
				ptProyected[i] = Proyect( ref pt[i] );



			// FILL
			if( brush != null )
			{
				// Fills the projected polygon with the supplied shade.
				gx.FillPolygon( brush, ptProyected );
				
				// Anti-Alias Filled Polygon.
				if( pen != null && ( gx.Smooth & SmoothFlags.Fill ) != 0 )
					DrawPolyLine( gx, ptProyected, nPoints, pen );
			}

			// A ThreeD border replaces the plain outline: penBorder is not drawn in this case.
			if( nBorder == BorderEffect.ThreeD )
			{
				// LightEdgePen exists only in flat mode with a ThreeD border, so in other modes
				// this draws nothing.
				if( LightEdgePen != null )
				{
                    // The highlight covers only the first edge, from point 0 to point 1.
                    Point[] ptBorder = new Point[2];

                    ptBorder[0] = ptProyected[0];
                    ptBorder[1] = ptProyected[1];

                    // No highlight when point 0 lies above point 1 on screen. The method ends
                    // here, because nothing follows the border step.
                    if (ptProyected[0].Y < ptProyected[1].Y)
                        return;

                    // Moves the highlight one pixel right and down, inside the filled area.
                    ptBorder[0].Offset(1, 1);
                    ptBorder[1].Offset(1, 1);

                    // Draws the offset edge as a two-point polyline; in smoothing mode this also
                    // draws the closing segment back over the same line.
                    DrawPolyLine(gx, ptBorder, 2, LightEdgePen);
                }
			}
			else if( penBorder != null )
				DrawPolyLine( gx, ptProyected, nPoints, penBorder );
		}


		//=======================================================================
		public void DrawLine( IGraphicsEx gx, Pen pen, int x1, int y1, int z1, int x2, int y2, int z2 )
		//=======================================================================
		{
			// Projects both ends separately and draws one device-space line between them.
			Point3D p3D;

			p3D.x = x1;
			p3D.y = y1;
			p3D.z = z1;
			Point pFirst = Proyect( ref p3D );
				
			Point3D p3DSecond;
			p3DSecond.x = x2;
			p3DSecond.y = y2;
			p3DSecond.z = z2;
			Point pSecond = Proyect( ref p3DSecond );

			gx.DrawLine( pen, pFirst.X, pFirst.Y, pSecond.X, pSecond.Y );
		}

		//=======================================================================
		public void MoveTo3D( IGraphicsEx gx, int x1, int y1, int z1 )
        //=======================================================================
		{
			// Stores only the projected 2D position; LineTo3D draws from it.
			Point3D p3D;

			p3D.x = x1;
			p3D.y = y1;
			p3D.z = z1;
			// Later LineTo3D calls continue from here, so a MoveTo3D must come before the first
			// LineTo3D of each chain.
			LastPoint = Proyect( ref p3D );
		}

		//=======================================================================
		public void LineTo3D( IGraphicsEx gx, Pen pen, int x2, int y2, int z2 )
        //=======================================================================
		{
			// Projects the target, draws from the stored position, and makes the target the new
			// start, so consecutive calls draw a connected polyline.
			Point3D p3D;
			p3D.x = x2;
			p3D.y = y2;
			p3D.z = z2;
			Point pt = Proyect( ref p3D );
			// LastPoint is already in device coordinates, so it is not projected again.
			gx.DrawLine( pen, LastPoint.X, LastPoint.Y, pt.X, pt.Y );

			// Store new position.
			LastPoint = pt;
		}

		//=======================================================================
		private void Wall_Simple( IGraphicsEx gx, ref Point3D p3DLo, ref Point3D p3DHi, Brush brush, Pen pen, Face wFaceFlags, Flag3D f3DFlags, BorderEffect nBorder )
        //=======================================================================
		{
			// Flat rectangle drawing for Cube when neither depth nor slant is needed; coordinates
			// are used as device pixels directly.
			int xLeft, xRight, yLeft, yRight;
			
			// Orders the corners so that the width and height come out non-negative, whichever
			// corner the caller passed first.
			yLeft = p3DLo.y;
			yRight = p3DHi.y;
			if( yRight < yLeft )
				DrawingUtils.SwapInts( ref yLeft, ref yRight );
			
			xLeft = p3DLo.x;
			xRight = p3DHi.x;
			if( xRight < xLeft )
				DrawingUtils.SwapInts( ref xLeft, ref xRight );
			// A width or height of 0 marks a degenerate wall, drawn below as a single line.
			int cx = xRight - xLeft;
			int cy = yRight - yLeft;
			
			// FILL
			if( brush != null )
				gx.FillRectangle( brush, xLeft, yLeft, cx, cy );

			// The hatched drop shadow is drawn after the fill, so it sits on top of the background
			// next to the rectangle.
			if( nBorder == BorderEffect.Shadow )
				Render_Shadow_XType( gx, xLeft, yLeft, cx, cy, ( f3DFlags & Flag3D.Horizontal ) != 0 );

			// A transparent pen ends the method here, so the bevel and outline steps below are
			// skipped; a null pen does not end it.
			if( pen != null && pen.Color == Color.Transparent )
				return;

			// ThreeD border: light strokes on the upper-left edges and dark strokes on the
			// lower-right edges, one pixel inside.
			if( nBorder == BorderEffect.ThreeD )
			{
				// Light border on the upper-left sides
				if( cx != 0 && cy != 0 && LightEdgePen != null && p3DLo.x != p3DHi.x )
				{
					// The left highlight is drawn only when the caller asks for the left face; the
					// top highlight is always drawn.
					if( ( wFaceFlags & Face.Left ) != 0 )
						gx.DrawLine( LightEdgePen, xLeft + 1, yLeft + 1, xLeft + 1, yRight );
					gx.DrawLine( LightEdgePen, xLeft + 1, yLeft + 1, xRight, yLeft + 1 );
				}

				// Dark border on the lower-right sides
				if( cx != 0 && cy != 0 && DarkEdgePen != null )
				{
					// The dark right and bottom edges need both extents non-zero but do not depend
					// on the face flags.
					gx.DrawLine( DarkEdgePen, xRight, yLeft + 1, xRight, yRight );
					gx.DrawLine( DarkEdgePen, xLeft, yRight, xRight, yRight );
				}
			}
			else
			{
				// Mutually eclusive.
				if( ( f3DFlags & Flag3D.Horizontal ) != 0 )
				{
					// SkipSide trims one pixel from the height for horizontal bars, or from the
					// width otherwise, so that adjoining bars do not overdraw their shared edge.
					if( ( f3DFlags & Flag3D.SkipSide ) != 0 && cy != 0 )
						--cy;
				}
				else if( ( f3DFlags & Flag3D.SkipSide ) != 0 && cx != 0 )
					--cx;
				
				// Draw
				if( pen != null )
				{
					// A zero height or width is drawn as one line, because a rectangle with no
					// extent would not outline cleanly.
					if( cy == 0 )
						gx.DrawLine( pen, xLeft, yLeft, xLeft + cx, yLeft );
					else if( cx == 0 )
						gx.DrawLine( pen, xLeft, yLeft, xLeft, yLeft + cy );
					else
						gx.DrawRectangle( pen, xLeft, yLeft, cx, cy );
				}
            }
		}


		//=======================================================================
		// Design for visible surface rendering => uses shading
		public void Cube( IGraphicsEx gx, Point3D p3D1, Point3D p3D2, Brush brush, Pen pen, Brush brushClip, Face wFace, Flag3D flag3D, int cyLeftBottom, int cyRightTop )
		//=======================================================================
		{
			// control vars.
			bool bTopPainted, bBottomPainted;
			// Draws a box between two corners, face by face: front and back, then top and bottom,
			// then right and left, then outline strokes. cyLeftBottom and cyRightTop slant the top
			// and bottom edges so the box can form a sloped segment.
			Brush brPaint, brSides, brCaps;
			Pen penClipBack, penBorderInside, penBorderOutside, penPaint, penSides, penCaps, penClip;
			Point3D[] p3DFace = new Point3D[4];
			Point3D p3DNormal;
			int i, l, lTo;

			// converted contructors.
			BorderEffect nBorder = (BorderEffect)( (int)wFace & 0xFFFF );
			// Set when a flat ThreeD box forces the Back outline pass, so the left edge gets bevel
			// offsets.
			bool bFlat3D = false;

			// Normalize 3D coords (garantee positive area)
			if( p3D1.x > p3D2.x )
				DrawingUtils.SwapInts( ref p3D1.x, ref p3D2.x );
			// x and z are sorted so that point 1 is always the left and nearer corner.
			if( p3D1.z > p3D2.z )
				DrawingUtils.SwapInts( ref p3D1.z, ref p3D2.z );

			// Sorts y while keeping the slanted shape. If p3D1 would lie below the opposite edge,
			// the y values swap and the two offsets swap and change sign. For example, y1 = 100,
			// y2 = 40, cyLeftBottom = 5, cyRightTop = -3 become y1 = 45, y2 = 97, cyLeftBottom =
			// 3, cyRightTop = -5. The corner heights stay {100, 45} at the left and {97, 40} at
			// the right.
			if( p3D1.y > p3D2.y + cyLeftBottom || p3D1.y + cyRightTop > p3D2.y )
			{
				int n;

				// Old y1 is kept in n because the next line overwrites p3D1.y.
				n = p3D1.y;
				p3D1.y = p3D2.y + cyLeftBottom;
				p3D2.y = n + cyRightTop;

				// The offsets swap and change sign so that y2Top and y1Top, computed next, still
				// land on the same four corners.
				n = cyLeftBottom;
				cyLeftBottom = -cyRightTop;
				cyRightTop = -n;
			}

			// A flat, unslanted box with no back outline is just a rectangle.
			if( !m_bShow3D && cyLeftBottom == 0 && cyRightTop == 0 && ( wFace & Face.Back ) == 0 )
			{
				Wall_Simple( gx, ref p3D1, ref p3D2, brush, pen, wFace, flag3D, nBorder );
				return;
			}

			// y2Top is the left end of the edge opposite p3D1.y, and y1Top is the right end of
			// p3D1's edge; the face corners are built from these.
			int y2Top = p3D2.y + cyLeftBottom;
			int y1Top = p3D1.y + cyRightTop;

			// Merge
			penBorderInside = pen;
			// Both borders start as the caller's pen; a flat ThreeD border replaces them with the
			// bevel pens.
			penBorderOutside = pen;

			// Reset Pens
			if( !m_bShow3D )
			{
				// In flat mode only the near face and outline strokes are drawn, so the faces that
				// need depth are cleared from the flags.
				wFace &= ~( Face.Far | Face.Right | Face.Left | Face.Top | Face.Bottom );
				switch( nBorder )
				{
					case BorderEffect.ThreeD:
						penBorderInside = LightEdgePen;
						penBorderOutside = DarkEdgePen;
						break;

					default:
						break;
				}
			}

			// Defaults
			bTopPainted = bBottomPainted = false;
			// Default face shades: left and right faces use TopBrush, top and bottom faces use
			// SideBrush.
			brSides		= TopBrush;
			penSides	= TopPen;
			brCaps		= SideBrush;
			penCaps		= SidePen;
			// brushClip replaces the side shades for horizontal bars and the cap shades otherwise;
			// the pen created here is disposed at the end of the method.
			if( brushClip != null )
			{
				// Created only when brushClip is given, so the final Dispose call checks brushClip
				// rather than penClip.
				penClip = DrawingUtils.CreatePenFromBrush( brushClip );
				if( ( flag3D & Flag3D.Horizontal ) != 0 )
				{
					brSides = brushClip;
					penSides = penClip;
				}
				else
				{
					brCaps = brushClip;
					penCaps = penClip;
				}
			}
			else
				penClip = null;

			// Select Pens
			if( ( wFace & Face.Back ) != 0 )
				penClipBack = Pens.Transparent;
			else
				penClipBack = penBorderOutside;

			// l is the depth where the outline strokes are drawn, and lTo is the opposite depth.
			// They swap when the far face turns out to be visible.
			l = p3D1.z;
			lTo = p3D2.z;



			// PAINT NEAR / FAR
			if( p3D1.x != p3D2.x )
			{
				// Front and back faces use BackBrush when it was built, otherwise the caller's
				// brush and FillPen.
				if( BackBrush != null )
				{
					brPaint		= BackBrush;
					penPaint	= BackPen;
				}
				else
				{
					brPaint		= brush;
					penPaint	= FillPen;
				}

				// Corner order for front and back: left bottom, right top-edge, right bottom-edge,
				// left top; only z changes between the two faces.
				p3DFace[0].x = p3DFace[3].x = p3D1.x;
				p3DFace[1].x = p3DFace[2].x = p3D2.x;
				p3DFace[0].y = p3D1.y;
				p3DFace[1].y = y1Top;
				p3DFace[2].y = p3D2.y;
				p3DFace[3].y = y2Top;

				// The near face is drawn unless its normal points away from the viewer (z > 0).
				if( ( wFace & Face.Near ) != 0 )
				{
					for( i = 0; i < 4; ++i )
						p3DFace[i].z = p3D1.z;

					// The normal sign here follows the winding of p3DFace, which is why the near
					// face uses <= 0 and the far face uses > 0.
					IsPlaneVisible( ref p3DFace, out p3DNormal );
					if( p3DNormal.z <= 0 )
						FillFace( gx, p3DFace, 4, brPaint, penPaint, penClipBack, wFace );
				}

				// The far face uses the same corners at depth z2.
				if( ( wFace & Face.Far ) != 0 )
				{
					for( i = 0; i < 4; ++i )
						p3DFace[i].z = p3D2.z;

					// A positive normal on this winding means the far face is the one turned
					// toward the viewer.
					IsPlaneVisible( ref p3DFace, out p3DNormal );
					if( p3DNormal.z > 0 )
					{
						FillFace( gx, p3DFace, 4, brPaint, penPaint, penClipBack, wFace );
						// With the far face showing, outline strokes move to the far depth, and
						// lTo becomes the near depth.
						l = p3D2.z;
						lTo = p3D1.z;
					}
				}
			}
			

			// PAINT TOP / BOTTOM
			if( m_bShow3D && p3D1.z != p3D2.z )
			{
				// Skips the caps when the box has no width and no slant, because the cap would
				// have no area.
				if( p3D1.x != p3D2.x || p3D1.y != y1Top || p3D2.y != y2Top )
				{
					// brCaps may be brushClip, SideBrush or null; null falls back to the caller's
					// brush.
					if( brCaps != null )
					{
						brPaint		= brCaps;
						penPaint	= penCaps;
					}
					else
					{
						brPaint		= brush;
						penPaint	= FillPen;
					}

					// X
					p3DFace[0].x = p3DFace[1].x = p3D1.x;
					// Cap corners run left-near, left-far, right-far, right-near.
					p3DFace[2].x = p3DFace[3].x = p3D2.x;

					// Paint Top
					if( ( wFace & Face.Top ) != 0 )
					{
						// Z
						p3DFace[0].z = p3DFace[3].z = p3D1.z;
						// The top cap spans the full depth, from z1 to z2.
						p3DFace[1].z = p3DFace[2].z = p3D2.z;
						// Y
						p3DFace[0].y = p3DFace[1].y = p3D1.y;
						p3DFace[2].y = p3DFace[3].y = y1Top;

						// Records that the top was drawn, so the outline pass adds the strokes
						// that join the top to the visible face.
						if( IsPlaneVisible( ref p3DFace, out p3DNormal ) )
						{
							bTopPainted = true;
							FillFace( gx, p3DFace, 4, brPaint, penPaint, penClipBack, wFace );
						}
					}

					// Paint Bottom
					if( ( wFace & Face.Bottom ) != 0 )
					{
						// Z
						p3DFace[0].z = p3DFace[3].z = p3D2.z;
						// The bottom cap lists depth in the opposite order from the top, so its
						// visibility test uses the same sign rule as the top's.
						p3DFace[1].z = p3DFace[2].z = p3D1.z;
						// Y
						p3DFace[0].y = p3DFace[1].y = y2Top;
						p3DFace[2].y = p3DFace[3].y = p3D2.y;

						// Records that the bottom was drawn, for the outline pass below.
						if( IsPlaneVisible( ref p3DFace, out p3DNormal ) )
						{
							bBottomPainted = true;
							FillFace( gx, p3DFace, 4, brPaint, penPaint, penClipBack, wFace );
						}
					}
				}
			}

			// reset pen
			penClipBack = penBorderOutside;
			// PAINT RIGHT / LEFT
			if( m_bShow3D && p3D1.z != p3D2.z )
			{
				// Right and left faces use brSides (TopBrush or brushClip), falling back to the
				// caller's brush.
				if( brSides != null )
				{
					brPaint		= brSides;
					penPaint	= penSides;
				}
				else
				{
					brPaint		= brush;
					penPaint	= FillPen;
				}

				// Side faces span the full depth; only x and the y pair differ between right and
				// left.
				p3DFace[0].z = p3DFace[3].z = p3D1.z;
				p3DFace[1].z = p3DFace[2].z = p3D2.z;

				// The right face lies at x2 and runs from the slanted top y1Top down to p3D2.y.
				if( ( wFace & Face.Right ) != 0 )
				{
					for( i = 0; i < 4; ++i )
						p3DFace[i].x = p3D2.x;
					p3DFace[0].y = p3DFace[1].y = y1Top;
					p3DFace[2].y = p3DFace[3].y = p3D2.y;

					// When the right face is drawn, its edge stroke is dropped, because the face
					// outline already covers it.
					if( IsPlaneVisible( ref p3DFace, out p3DNormal ) )
					{
						FillFace( gx, p3DFace, 4, brPaint, penPaint, penClipBack, wFace );
						// Clears RightEdge so that the outline pass below does not redraw the
						// right edge.
						wFace &= ~( Face.RightEdge );
					}
				}

				// The left face lies at x1 and runs from p3D1.y to y2Top.
				if( ( wFace & Face.Left ) != 0 )
				{
					for( i = 0; i < 4; ++i )
						p3DFace[i].x = p3D1.x;
					p3DFace[0].y = p3DFace[1].y = p3D1.y;
					p3DFace[2].y = p3DFace[3].y = y2Top;

					// The left face's corners wind the opposite way from the right face's, so
					// visibility is tested as normal z > 0 instead of using IsPlaneVisible's
					// return value.
					IsPlaneVisible( ref p3DFace, out p3DNormal );
					if( p3DNormal.z > 0 )
					{
						FillFace( gx, p3DFace, 4, brPaint, penPaint, penClipBack, wFace );
						// Clears LeftEdge because the drawn face already outlines that edge.
						wFace &= ~( Face.LeftEdge );
					}
				}
			}

			// A flat box with a ThreeD border always gets the outline pass, with bevel offsets on
			// the left edge.
			if( !m_bShow3D && nBorder == BorderEffect.ThreeD )
			{
				// Forces the outline pass below to run even if the caller did not set Back.
				wFace |= Face.Back;
				bFlat3D = true;
			}
			
			// Now, if we are not supposed to skip the back face, and we have a border...
			if( ( wFace & Face.Back ) != 0 )
			{
				// Horizontal outline strokes: one along the upper edge and one along the lower
				// edge at depth l, plus matching strokes at lTo where a cap was drawn.
				if( penBorderOutside != null )
				{
					// Where the top cap shows, its far edge is outlined as well.
					if( bTopPainted )
					{
						// Merge top-side and back.
						MoveTo3D( gx, p3D2.x, y1Top, lTo );
						LineTo3D( gx, penBorderOutside, p3D1.x, p3D1.y, lTo );
					}

					// The upper edge is drawn at the outline depth l.
					MoveTo3D( gx, p3D2.x, y1Top, l );
					LineTo3D( gx, penBorderOutside, p3D1.x, p3D1.y, l );

					// Where the bottom cap shows, its far edge is outlined as well.
					if( bBottomPainted )
					{
						// Now the same with bottom side
						MoveTo3D( gx, p3D2.x, p3D2.y, lTo );
						LineTo3D( gx, penBorderOutside, p3D1.x, y2Top, lTo );
					}

					// The lower edge is drawn at the outline depth l.
					MoveTo3D( gx, p3D2.x, p3D2.y, l );
					LineTo3D( gx, penBorderOutside, p3D1.x, y2Top, l );
				}
				
				// Left edge stroke with the inside pen (the light pen in flat ThreeD mode).
				if( ( wFace & Face.LeftEdge ) != 0 && penBorderInside != null )
				{
					// The vertical stroke is shifted and its ends displaced only for flat ThreeD
					// boxes; otherwise all three values stay 0.
					int nShift, nDispTop, nDispBottom;
					// The width must be non-zero, because the slope below divides by it.
					if( bFlat3D && p3D2.x != p3D1.x )
					{
						// Margin is for 2 pixel-wide objects
						nShift = 1;
						// The slope of the upper edge in pixels per column sets how far the left
						// stroke's top end moves. For example, a rise of 10 over a width of 5
						// gives nDisp = 2 and nDispTop = 1; a slope of -2 gives nDispTop = -5.
						int nDisp = ( p3D1.y - y1Top ) / ( p3D2.x - p3D1.x );
						if( nDisp < 0 )
							nDispTop = -3 + nDisp;
						else
							nDispTop = nDisp - 1;

						// The lower edge's slope adjusts the bottom end: positive slopes give
						// slope - 1, negative slopes give half the slope, and a level edge gives
						// -1.
						nDisp = ( p3D2.y - y2Top ) / ( p3D2.x - p3D1.x );
						if( nDisp < 0 )
							nDispBottom = nDisp / 2;
						else if( nDisp > 0 )
							nDispBottom = nDisp - 1;
						else
							nDispBottom = -1;
					}
					else
						nShift = nDispTop = nDispBottom = 0;

					// When the bottom cap shows, the stroke starts at the far depth and runs to
					// depth l, then continues up.
					if( bBottomPainted )
					{
						MoveTo3D( gx, p3D1.x, y2Top, lTo );
						LineTo3D( gx, penBorderInside, p3D1.x, y2Top, l );
					}
					else
					{
						MoveTo3D( gx, p3D1.x + nShift, y2Top + nDispBottom, l );
					}

					// The vertical part of the left edge at depth l, moved by the bevel shift.
					LineTo3D( gx, penBorderInside, p3D1.x + nShift, p3D1.y - nDispTop, l );

					if( bTopPainted )
						LineTo3D( gx, penBorderInside, p3D1.x, p3D1.y - nDispTop, lTo );
                }

				// The right edge is outlined with the outside pen, joining the bottom and top
				// strokes when those caps are visible.
				if( ( wFace & Face.RightEdge ) != 0 && penBorderOutside != null )
				{
					// Highlite right side...
					if( bBottomPainted )
					{
						MoveTo3D( gx, p3D2.x, p3D2.y, lTo );
						LineTo3D( gx, penBorderOutside, p3D2.x, p3D2.y, l );
					}
					else
					{
						MoveTo3D( gx, p3D2.x, p3D2.y, l );
					}
				
					LineTo3D( gx, penBorderOutside, p3D2.x, y1Top, l );

					if( bTopPainted )
					{
						// ...and top side
						LineTo3D( gx, penBorderOutside, p3D2.x, y1Top, lTo );
					}
				}
			}
			
			// Releases the pen made from brushClip at the start of the method.
			if( brushClip != null )
				penClip.Dispose();
		}

		//=======================================================================
		public IUIObject HitTest(int x, int y)
		//=======================================================================
		{
			// Hit testing is not handled by this renderer; callers always get null.
			return null;
		}

		//=======================================================================
		public I3DX Clone()
		//=======================================================================
		{
			// A shallow copy: the clone shares the pens, brushes and ShadeBlend with the original,
			// so disposing them through one instance affects both.
			return (Chart3DRenderer)this.MemberwiseClone();
		}


		//=======================================================================
		// Helper Functions
		//=======================================================================

		//=======================================================================
		private void LocalSwap_Point( ref Point3D[] pt1, ref Point3D[] pt2 )
		//=======================================================================
		{
			// Swaps the two array references only; no elements are copied.
			Point3D[] ptTemp = pt1;
			pt1 = pt2;
			pt2 = ptTemp;
		}
			
		//=======================================================================
		private int PolygonPoints(int nPoints, int xCenter, int yBaseCenter, int yCenter, int dX, int dY, Point3D[] pt, out double dAngle, int banana)
		//=======================================================================
		{
			// Take Precaution
			nPoints = Math.Max( Math.Abs( nPoints ), 2 );
			// Point counts are clamped to 2..MaxFaces, so a negative or oversized request cannot
			// overrun the MaxFaces-sized arrays that Cylinder passes in.
			nPoints = Math.Min( nPoints, MaxFaces );

			// Variables
			int r, k;
			// dAngle serves as the running cosine (z weight) and dR as the running sine (x
			// weight); dAngle is replaced by the step angle once the loop ends.
			double dL, dR;
			// The ring is split into equal steps of 2*pi/nPoints; each step is one rotation
			// applied to the running (cos, sin) pair.
			double dAngle_2 = (2 * Math.PI) / nPoints;
			double dSin = Math.Sin( dAngle_2 );
			double dCos = Math.Cos( dAngle_2 );
			// Starts at cos = 1, sin = 0, so the first point lies at full z radius in front of the
			// centre.
			dAngle = 1;
			dR = 0;

			// Points lie on an ellipse in the x-z plane at height yBaseCenter. For 4 points with
			// radii 10 and 20, the loop gives (cx, cz+20), (cx-10, cz), (cx, cz-20), (cx+10, cz).
			for( k = 0; k < nPoints; ++k )
			{
				// yCenter here is the ellipse centre in z, and the height comes from yBaseCenter.
				pt[k].y = yBaseCenter;
				pt[k].x = xCenter + (int)Math.Floor( dX * dR + 0.5 );
				pt[k].z = yCenter + (int)Math.Floor( dY * dAngle + 0.5 );
			
				// Rotates (cos, sin) by one step without calling Sin/Cos again; rounding keeps the
				// points on integer pixels.
				dL = dAngle * dCos + dR * dSin;
				dR = dR * dCos - dAngle * dSin;
				dAngle = dL;
			}

			// Real Angle
			dAngle = dAngle_2;

			// Banana = -1 disables this
			if( banana != -1 )
			{
				// When banana is not -1, every point at the largest x is moved to x = banana, so
				// the ring touches the requested right edge exactly. For example, a box from x = 0
				// to 9 has centre 4 and radius 4, giving a rightmost x of 8, which is pushed to 9.
				r = int.MinValue;
				int M = -1;
				for( k = 0; k < nPoints; ++k )
				{
					if( pt[k].x > r )
					{
						M = k;
						r = pt[k].x;
					}
				}
				// M stays -1 only if there are no points, which the clamp above rules out.
				if( M != -1 )
				{
					for( k = 0; k < nPoints; ++k )
						if( pt[k].x == r )
							pt[k].x = banana;
				}
			}

			// Returns the clamped count, which callers use as the real number of ring points.
			return nPoints;
		}
		
		//=======================================================================
		private void Polygon_Sides( bool bSimple, Point3D[] pt, ref Point3D p3DLeft, ref Point3D p3DRight, Point3D[] ptBottom, Point3D[] ptTop, int nA, int nB )
		//=======================================================================
		{
			// Double sided binding points
			if( bSimple )
			{
				// Simple case (a cone): a triangle with its apex at the middle of the two corners
				// at p3DLeft.y and its base edge from ring points nB and nA at p3DRight.y.
				pt[0].y = p3DLeft.y;
				pt[0].x = ( p3DLeft.x + p3DRight.x ) / 2;
				pt[0].z = ( p3DLeft.z + p3DRight.z ) / 2;
				pt[1].y = pt[2].y = p3DRight.y;
				pt[1].x = ptBottom[nB].x;
				pt[1].z = ptBottom[nB].z;
				pt[2].x = ptBottom[nA].x;
				pt[2].z = ptBottom[nA].z;
			}
			else
			{
				// A quad between the two rings, running from ptTop[nB] down to ptBottom[nB],
				// across to ptBottom[nA] and back up to ptTop[nA].
				pt[0].y = p3DLeft.y;
				pt[1].y = p3DRight.y;
				pt[2].y = p3DRight.y;
				pt[3].y = p3DLeft.y;
				pt[0].x = ptTop[nB].x;
				pt[1].x = ptBottom[nB].x;
				pt[2].x = ptBottom[nA].x;
				pt[3].x = ptTop[nA].x;
				pt[0].z = ptTop[nB].z;
				pt[1].z = ptBottom[nB].z;
				pt[2].z = ptBottom[nA].z;
				pt[3].z = ptTop[nA].z;
			}
		}

		//=======================================================================
		private Color GradientColor( int nLevel, int alpha, int red, int green, int blue, int cbSpanTotal, int cbSpanBrush, int nGradient )
		//=======================================================================
		{
			// nDelta is the face's distance from the nearer end of the sequence: levels below
			// cbSpanBrush count up from 0, and levels at or above it count down from cbSpanTotal.
			int nDelta = nLevel >= cbSpanBrush ? (cbSpanTotal - nLevel) : nLevel;
			// Each channel drops by 4*nDelta/nGradient of itself. For example, with 16 faces,
			// nGradient 32 and red 200, level 3 gives 125, level 8 gives 0 and level 12 gives 100.
			return DrawingUtils.ColorFromArgb(
				alpha,
				( red - ( nDelta * red * 4 / nGradient ) ),
				( green - ( nDelta * green * 4 / nGradient ) ),
				( blue - ( nDelta * blue * 4 / nGradient ) ) );
		}

		/// <summary>
		/// Background erasing is not handled here; the method draws nothing.
		/// </summary>
		public void EraseBkgnd(IGraphicsEx gx, Color clr)
		{
		}
		
		//=======================================================================
		// Mechanism Operations for Proy.  Let: p0( l, m, n ) -> project to -> p'
		//  [ Note: p is 3D vector ]
		#region Private Methods and Operators

		//=======================================================================
		internal void RotateXYZ( ref Point3D p, int nX, int nY, int nZ )
		//=======================================================================
		{
			// l, m and n hold the coordinates still in use, so each stage rotates the output of
			// the previous stage.
			int l = p.x;
			int m = p.y;
			int n = p.z;

			// IMPORTANT: The order of the equations is such, so yaw, pitch, roll (or vice versa )
			if( nY != 0 )
			{
				// Yaw mixes x and z through the vertical axis. For example, (100, 0, 0) with 18
				// steps (90 degrees) becomes (0, 0, -100).
				p.z = (int)( n*dCos_Table[nY] - l*dSin_Table[nY] );
				p.x = (int)( l*dCos_Table[nY] + n*dSin_Table[nY] );
				l = p.x;
				n = p.z;
			}

			// Pitch mixes y and z, using the z value that the yaw already produced.
			if( nX != 0 )
			{
				p.y = (int)( m*dCos_Table[nX] + n*dSin_Table[nX] );
				p.z = (int)( n*dCos_Table[nX] - m*dSin_Table[nX] );
				m = p.y;
				n = p.z;
			}

			// Roll mixes x and y; Transform passes 0 here, so this stage runs only for other
			// callers.
			if( nZ != 0 )
			{
				// Uses the post-yaw x and the post-pitch y.
				p.x = (int)( l*dCos_Table[nZ] + m*dSin_Table[nZ] );
				p.y = (int)( m*dCos_Table[nZ] - l*dSin_Table[nZ] );
			}
		}

        //=======================================================================
        private void M_Rotate_90_CCW(ref Point3D ptPoint, int nXCenter, int nYCenter)
        //=======================================================================
        {
            // Rotates a point 90 degrees about a centre; z is untouched. For example, about (0,
            // 0), the point (10, 0) becomes (0, 10).
            int l = ptPoint.x;
            int m = ptPoint.y;
			// x' = cx + (cy - y) and y' = cy - (cx - x); applying this four times returns the
			// original point.
			ptPoint.x = nXCenter + ( nYCenter - m );
			ptPoint.y = nYCenter - ( nXCenter - l );
		}

		//=======================================================================
        private void M_Rotate_90_CCW(ref Point ptPoint, int nXCenter, int nYCenter)
        //=======================================================================
        {
            // Same 90-degree turn for device points; Cylinder uses it to turn its outline points
            // back for horizontal bars.
            int l = ptPoint.X;
            int m = ptPoint.Y;
            ptPoint.X = nXCenter + (nYCenter - m);
            ptPoint.Y = nYCenter - (nXCenter - l);
		}


		//=======================================================================
		internal void ApplyPerspective( ref Point3D p )
		//=======================================================================
		{
            // Does nothing without a perspective setting or when SelectView found no depth range,
            // which also avoids dividing by zero.
            if( PerspectiveDepth != 0 && MaxDepth - MinDepth != 0 )
            {
                // Perspective 100 gives 0.5, meaning the deepest point is drawn at half size.
                double dPerspective = ( (double)PerspectiveDepth ) / 200;

                // The scale falls linearly from 1 at MinDepth to 1 - Perspective/200 at MaxDepth.
                // For example, with Perspective 100, a point halfway through the range gets 0.75.
                double dScale = 1.0 - (double)( p.z - MinDepth ) * dPerspective / (double)( MaxDepth - MinDepth );
                p.x = (int)( p.x * dScale );
                p.y = (int)( p.y * dScale );
			}
		}


		//=======================================================================
		internal void ApplyScale( ref Point3D p )
		//=======================================================================
		{
			// Truncation to int can shift points by up to a pixel toward zero.
			p.x = (int)( p.x * ScaleX );
			p.y = (int)( p.y * ScaleY );
		}


		#endregion

        //=======================================================================
        internal void DisposePens()
        //=======================================================================
        {
            // Each object is disposed and its field set to null, so repeated calls skip it and the
            // null checks elsewhere see that the shade is gone.
            if (this.FillPen != null)
            {
                FillPen.Dispose(); FillPen = null;
            }
            if (this.TopPen != null)
            {
                TopPen.Dispose(); TopPen = null;
            }
            if (this.SidePen != null)
            {
                SidePen.Dispose();
                SidePen = null;
            }
            if (this.BackPen != null)
            {
                BackPen.Dispose();
                BackPen = null;
            }
            if (this.DarkEdgePen != null)
            {
                DarkEdgePen.Dispose();
                DarkEdgePen = null;
            }
            if (this.LightEdgePen != null)
            {
                LightEdgePen.Dispose();
                LightEdgePen = null;
            }
           
            // Nulling SideBrush also switches Plane, Cube, Cylinder and Sphere to unshaded drawing
            // until the next SelectColor.
            if( this.SideBrush != null )
            {
              SideBrush.Dispose();
              SideBrush = null;
            }
						
            if( this.BackBrush != null )
            {
                BackBrush.Dispose(); BackBrush = null;
            }
			
            if( this.TopBrush != null )
            {
                TopBrush.Dispose(); TopBrush = null;
            }
		}

        //=======================================================================
        internal static int ClipPolygonToBand(Point3D[] LPOLYGON_VERIFIED, Point3D[] LLPOINT3D, int nMaxClip, int nMinClip, int nPoints)
        //=======================================================================
        {
            // Clips a polygon to the y band from nMaxClip (low) to nMinClip (high) and writes the
            // result into LLPOINT3D. That array may need up to two points per input point.
            int index;
            int j;
            // bRemove stays true if no point reaches nMaxClip, and bRemove2 stays true if no point
            // reaches nMinClip; in either case the polygon lies wholly outside the band.
            bool bRemove = true;
            bool bRemove2 = true;

            // Are All below or above?
            for (j = index = 0; index < nPoints; ++index)
            {
                // Any point at or above nMaxClip means the polygon is not entirely below the band.
                if (LPOLYGON_VERIFIED[index].y >= nMaxClip)
                    bRemove = false;

                if (LPOLYGON_VERIFIED[index].y <= nMinClip)
                    bRemove2 = false;

                ++j;
            }
            // A polygon entirely on one side of the band yields zero output points.
            if (bRemove || bRemove2)
                return 0;

            // Erase what is not needed
            for (j = index = 0; index < nPoints; ++index)
            {
                // Points inside the band are copied unchanged.
                if (LPOLYGON_VERIFIED[index].y <= nMinClip && LPOLYGON_VERIFIED[index].y >= nMaxClip)
                {
                    LLPOINT3D[j].x = LPOLYGON_VERIFIED[index].x;
                    LLPOINT3D[j].y = LPOLYGON_VERIFIED[index].y;
                    LLPOINT3D[j].z = LPOLYGON_VERIFIED[index].z;
                    ++j;
                    continue;
                }

                // Points above nMinClip snap to nMinClip, and points below nMaxClip snap to
                // nMaxClip.
                int ValueToUse = LPOLYGON_VERIFIED[index].y > nMinClip ? nMinClip : nMaxClip; // Point Is greater than Point Of Clip?

                // Value of Last/Next Point
                int nLast = index - 1;
                // The neighbours wrap around, so point 0's previous point is the last one and the
                // last point's next point is point 0.
                if( nLast < 0 )
                    nLast = nPoints - 1;
                // Each outside point can add up to two intersections, one on the edge to its
                // previous point and one on the edge to its next point.
                int nNext = ( index + 1 ) % nPoints;

                // Ascending Polygon
                if( LPOLYGON_VERIFIED[index].y - LPOLYGON_VERIFIED[nLast].y != 0 )	// Check for Div by Zero
                {
                    // Linear interpolation of x and z along the edge at y = ValueToUse. For
                    // example, with the band 0..10, the edge from (0, 5) to (10, 20) crosses y =
                    // 10 at x = 5*10/15 = 3.
                    LLPOINT3D[j].x = ( ValueToUse - LPOLYGON_VERIFIED[nLast].y ) * ( LPOLYGON_VERIFIED[index].x - LPOLYGON_VERIFIED[nLast].x ) / ( LPOLYGON_VERIFIED[index].y - LPOLYGON_VERIFIED[nLast].y ) + LPOLYGON_VERIFIED[nLast].x;
                    LLPOINT3D[j].y = ValueToUse;
                    LLPOINT3D[j].z = ( ValueToUse - LPOLYGON_VERIFIED[nLast].y ) * ( LPOLYGON_VERIFIED[index].z - LPOLYGON_VERIFIED[nLast].z ) / ( LPOLYGON_VERIFIED[index].y - LPOLYGON_VERIFIED[nLast].y ) + LPOLYGON_VERIFIED[nLast].z;
  
                    // Discutibly, validate intersection
                    if( ( ( LLPOINT3D[j].x >= LPOLYGON_VERIFIED[nLast].x && LLPOINT3D[j].x <= LPOLYGON_VERIFIED[index].x ) ||
                        ( LLPOINT3D[j].x >= LPOLYGON_VERIFIED[index].x && LLPOINT3D[j].x <= LPOLYGON_VERIFIED[nLast].x ) ) )
                        if( ( LLPOINT3D[j].z >= LPOLYGON_VERIFIED[nLast].z && LLPOINT3D[j].z <= LPOLYGON_VERIFIED[index].z ) ||
                            ( LLPOINT3D[j].z >= LPOLYGON_VERIFIED[index].z && LLPOINT3D[j].z <= LPOLYGON_VERIFIED[nLast].z ) )
                            ++j;
                }
                // A horizontal edge is skipped because it never crosses the boundary. Otherwise,
                // for the edge from (20, 5) to (10, 20), the crossing is at x = 20 - 50/15 = 17
                // with integer division; the triangle (0, 5), (10, 20), (20, 5) clips to four
                // points.
                if( LPOLYGON_VERIFIED[index].y - LPOLYGON_VERIFIED[nNext].y != 0 )
                {
                    LLPOINT3D[j].x = ( ValueToUse - LPOLYGON_VERIFIED[nNext].y ) * ( LPOLYGON_VERIFIED[index].x - LPOLYGON_VERIFIED[nNext].x ) / ( LPOLYGON_VERIFIED[index].y - LPOLYGON_VERIFIED[nNext].y ) + LPOLYGON_VERIFIED[nNext].x;
                    LLPOINT3D[j].y = ValueToUse;
                    LLPOINT3D[j].z = ( ValueToUse - LPOLYGON_VERIFIED[nNext].y ) * ( LPOLYGON_VERIFIED[index].z - LPOLYGON_VERIFIED[nNext].z ) / ( LPOLYGON_VERIFIED[index].y - LPOLYGON_VERIFIED[nNext].y ) + LPOLYGON_VERIFIED[nNext].z;

                    // Discutibly, validate intersection
                    if( ( ( LLPOINT3D[j].x >= LPOLYGON_VERIFIED[nNext].x && LLPOINT3D[j].x <= LPOLYGON_VERIFIED[index].x ) ||
                        ( LLPOINT3D[j].x >= LPOLYGON_VERIFIED[index].x && LLPOINT3D[j].x <= LPOLYGON_VERIFIED[nNext].x ) ) ) 
                        if( ( LLPOINT3D[j].z >= LPOLYGON_VERIFIED[nNext].z && LLPOINT3D[j].z <= LPOLYGON_VERIFIED[index].z ) ||
                            ( LLPOINT3D[j].z >= LPOLYGON_VERIFIED[index].z && LLPOINT3D[j].z <= LPOLYGON_VERIFIED[nNext].z ) )
                            ++j;
                }
            }

            // j is the number of points written to LLPOINT3D.
            return j;
        }

        #region Sec 4 - Visual Section ( rectangle )
        public void SelectMarker(IGraphicsEx gx, object obj)
        {
        }

        public void SelectMarker(IGraphicsEx gx, int n1, int n2)
        {
        }

        /// <summary>
        /// Draws a 3-pixel half-tone strip below the rectangle when bUp is set, or to its right
        /// otherwise, inset 3 pixels so it looks offset from the bar.
        /// </summary>
        private void Render_Shadow_XType( IGraphicsEx gx, int xLeft, int yLeft, int cx, int cy, bool bUp )
        {
            // bUp comes from the Horizontal flag; the two brush colours are translucent blacks at
            // different alpha values.
            if( bUp )
            {
                // Half-tone hatch shadow
                HatchBrush hbDiagonals = new HatchBrush( HatchStyle.Percent50, Color.FromArgb( 64, 0, 0, 0 ), Color.FromArgb( 128, 0, 0, 0 ) );
   
                // Render Shadow
                gx.FillRectangle( hbDiagonals, xLeft, yLeft + cy, cx - 3, 3 );

                // Done
                hbDiagonals.Dispose();
            }
            else
            {
                // Half-tone hatch shadow
                HatchBrush hbDiagonals = new HatchBrush( HatchStyle.Percent50, Color.FromArgb( 64, 0, 0, 0 ), Color.FromArgb( 128, 0, 0, 0 ) );

                // Render Shadow
                gx.FillRectangle( hbDiagonals, xLeft + cx, yLeft + 3, 3, cy - 3 );

                // Done
                hbDiagonals.Dispose();
            }
        }

        #endregion

        #region Sec 4 - Visual Section ( piechart )

        /// <summary>
        /// Draws a faceted cylinder, or a cone or truncated cone, between two corners, as a ring of
        /// side faces plus a cap. In 2D with nFaces above MaxFaces it draws a gradient instead. A
        /// negative nFaces asks for the simple (apex) form.
        /// </summary>
        public void Cylinder( IGraphicsEx gx, Point3D p3D1, Point3D p3D2, Brush brush, Pen pen, Brush brushClip, int nFaces, Face wFace, Flag3D flag3D, int nVirtualHeight, int cyVirtualOffset )
        {
            // The ring arrays are sized MaxFaces, which is why nFaces is clamped and PolygonPoints
            // clamps again.
            Point3D[] ptCircleUp	= new Point3D[MaxFaces];
            Point3D[] ptCircleDown	= new Point3D[MaxFaces];
            Point3D[] pt			= new Point3D[4];
            Point3D p3DNormal;

            // Hook Constructors.
            BorderEffect nBorder = (BorderEffect)( (int)wFace & 0xFFFF );

            // Internal Operations
            if( m_bShow3D )
            {
                // In 3D the face count is limited to ±MaxFaces; in flat mode a larger count passes
                // through and selects the gradient rendering below.
                if( nFaces > MaxFaces )
                    nFaces = MaxFaces;
                else if( -nFaces > MaxFaces )
                    nFaces = -MaxFaces;
            }

            // Keeps the unrotated corners for the flat border drawn by Wall_Simple, because p3D1
            // and p3D2 may be rotated below.
            Point3D p3D1_2, p3D2_2;
            p3D1_2 = p3D1;
            p3D2_2 = p3D2;
            
            // The caller's pen outlines faces and caps only when StandardPath is set; otherwise
            // faces are drawn without a separate border pen.
            Pen penPath;
            if( ( flag3D & Flag3D.StandardPath ) != 0 )
                penPath = pen;
            else
                penPath = null;

            // The centre of the bounding box, used for the ring centre and as the pivot of the
            // 90-degree turn.
            int nCenterX = ( p3D1.x + p3D2.x ) / 2;
            int nCenterY = ( p3D1.y + p3D2.y ) / 2;
            int nCenterZ = ( p3D1.z + p3D2.z ) / 2;

            // Orientation
            bool bHorizontal = ( flag3D & Flag3D.Horizontal ) != 0;
            // An odd x1 + x2 means the centre was rounded down; after turning a horizontal bar,
            // the top is lowered one pixel to match.
            bool bOddWidth = ( ( p3D1.x + p3D2.x ) & 1 ) != 0;
            // A horizontal bar is turned 90 degrees so the rest of the method can build it as a
            // vertical shape; the faces are turned back before drawing.
            if( bHorizontal && nFaces <= MaxFaces )
            {
                M_Rotate_90_CCW( ref p3D1, nCenterX, nCenterY );
                M_Rotate_90_CCW( ref p3D2, nCenterX, nCenterY );
                if( p3D1.x > p3D2.x )
                    DrawingUtils.SwapInts( ref p3D1.x, ref p3D2.x );
                // Keeps the turned bar within its original pixel span when the width is odd.
                if( bOddWidth )
                    p3D2.y = p3D2.y - 1;
            }

            // Proc Variables
            bool bDirectSlice = p3D1.y > p3D2.y;

            // bDirectSlice (y1 > y2) marks a shape drawn upside down; the face order and ring
            // roles are swapped to match.
            int cyHeight = Math.Abs( p3D2.y - p3D1.y );
            int cx2_2 = p3D2.x - p3D1.x;
            int cz2_2 = p3D2.z - p3D1.z;

            // Create bounding region
            int rx_2 = cx2_2 / 2;
            // The ring radii are half the x and z extents; both being 0 makes the shape a simple
            // one regardless of nFaces.
            int rz_2 = cz2_2 / 2;

            // The sign of nFaces is read before it is made positive; a negative count selects the
            // three-point cone faces.
            bool bSimple = nFaces < 0 || ( rx_2 == 0 && rz_2 == 0 );
            nFaces = Math.Abs( nFaces );

            // Construct-polygon
            Point3D[] ptPointUp = ptCircleUp;
            // Named references to the ring arrays, so the arrays can be swapped without copying.
            Point3D[] ptPointDown = ptCircleDown;
            double dAngle;

            // Get Points
            int nActualPoints;
            // Over MaxFaces (flat mode only), a 4-point ring is enough to get the left and right
            // extremes used by the 2D outline.
            if( nFaces > MaxFaces )
                nActualPoints = 4;
            else
                nActualPoints = nFaces;

            int nPoints;
            int nFixUp, nFixDown;
            // A virtual height gives a tapered shape: each ring's radius shrinks in proportion to
            // its offset along nVirtualHeight, computed with DrawingUtils.MultiplyDivide.
            if( nVirtualHeight != 0 )
            {
                // Precheck
                nFixUp = DrawingUtils.MultiplyDivide( cyVirtualOffset, rx_2, nVirtualHeight );
                // The z radius is reduced the same way as the x radius.
                nFixDown = DrawingUtils.MultiplyDivide( cyVirtualOffset, rz_2, nVirtualHeight );
                // The top ring sits at p3D2.y with radii reduced by the offset at the top of this
                // segment.
                nPoints = PolygonPoints( nActualPoints, nCenterX, p3D2.y, nCenterZ, rx_2 - nFixUp, rz_2 - nFixDown, ptPointUp, out dAngle, -1 );

                // The lower ring's reduction uses the offset plus this segment's height.
                nFixUp = DrawingUtils.MultiplyDivide( cyVirtualOffset + cyHeight, rx_2, nVirtualHeight );
                nFixDown = DrawingUtils.MultiplyDivide( cyVirtualOffset + cyHeight, rz_2, nVirtualHeight );
                // When the reductions use up both radii, the lower ring collapses to a point and
                // the shape is drawn as a cone.
                bSimple = rx_2 <= nFixUp && rz_2 <= nFixDown;
                if( !bSimple )
                    PolygonPoints( nActualPoints, nCenterX, p3D1.y, nCenterZ, rx_2 - nFixUp, rz_2 - nFixDown, ptPointDown, out dAngle, -1 );
            }
            else
            {
                // Without a virtual height, both rings are identical, and banana = p3D2.x makes
                // the rightmost points reach the right edge exactly.
                nPoints = PolygonPoints( nActualPoints, nCenterX, p3D2.y, nCenterZ, rx_2, rz_2, ptPointUp, out dAngle, p3D2.x );
                int nCount;
                // The lower ring copies the upper ring's x and z and then moves to p3D1.y.
                for( nCount = 0; nCount < nActualPoints; ++nCount )
                    ptPointDown[nCount] = ptPointUp[nCount];
                // Only the height differs between the two rings.
                for( nCount = 0; nCount < nActualPoints; ++nCount )
                    ptPointDown[nCount].y = p3D1.y;
            }

            // An upside-down shape swaps which ring counts as upper; the swap is undone before the
            // caps are drawn.
            if( bDirectSlice && nVirtualHeight == 0 )
                LocalSwap_Point( ref ptPointUp, ref ptPointDown );

            // First face to paint, depending on the rotation
            int g2 = ( nPoints - 1 ) / 2;
            // In the rotating view the first face moves with the yaw. For example, with 16 faces
            // (22.5 degrees each) and 30 degrees of yaw, 1.33 rounds to 1, so g2 = 7 + 1 = 8.
            if( UseViewTransform )
            {
                // Converts the yaw to a whole number of face steps, rounded to the nearest face.
                g2 += (int)Math.Floor( DrawingUtils.DegreesToRadians( AngleYSteps * 5 ) / dAngle + 0.5 );
                g2 = g2 % nPoints;
            }
            int nCounter = g2;

            // Colors
            bool bContinue = SideBrush != null || !m_bShow3D && ShadowStyle != Shadow.None;
            // The base colour that per-face shades are computed from.
            Color clrCopy = CurrentColor;
            int red, green, blue, nAlpha;
            int nGradient;
            // bContinue is true when shaded brushes exist, or in flat mode with shading on; then
            // each face gets its own computed shade.
            if( bContinue )
            {
                red = clrCopy.R;
                green = clrCopy.G;
                blue = clrCopy.B;
                nAlpha = clrCopy.A;
                // A larger divisor darkens more gently: cones and tapered shapes use 3 times the
                // face count, and plain cylinders use 2 times.
                nGradient = nPoints * ( bSimple || nVirtualHeight != 0 ? 3 : 2 );
            }
            else
            {
                red = green = blue = 0;
                nAlpha = 255;
                nGradient = 1;
            }

            // GradientColor counts distance from this half-way index, so the faces drawn in the
            // middle of the sequence are the darkest.
            int nRadius = nPoints / 2;				// number indicating when darkest color ocurr
            // Simple faces are triangles (3 points), and others are quads (4 points).
            int nFaceCount = bSimple ? 3 : 4;

            // Render Shadow
            Point[] ptShadow = null;
            // In flat mode a cone or tapered shape needs an outline polygon, built from ring
            // extremes at the top and the apex or lower ring at the bottom.
            if( !m_bShow3D )
            {
                if( nVirtualHeight != 0 || bSimple )
                {
                    // nFaceCount sets the outline size: 3 points for a cone and 4 for a truncated
                    // cone.
                    ptShadow = new Point[nFaceCount];
					// On a 4-point ring from PolygonPoints, indexes 1 and 3 are the left and right
					// extremes; they become the top corners at p3D2.y.
					ptShadow[0].X = ptPointUp[1].x;
                    ptShadow[0].Y = p3D2.y;
                    ptShadow[1].X = ptPointUp[3].x;
                    ptShadow[1].Y = p3D2.y;
                    ptShadow[2].Y = p3D1.y;
                    if( bSimple )
                        ptShadow[2].X = ( p3D1.x + p3D2.x ) / 2;
                    else
                    {
                        ptShadow[2].X = ptPointDown[3].x;
                        ptShadow[3].X = ptPointDown[1].x;
                        ptShadow[3].Y = p3D1.y;
                    }

                    // correct shadow
                    if( bHorizontal )
                    {
                        // Turns the outline back to horizontal. nCounter is reused as the loop
                        // variable here and reset before the face loop.
                        for( nCounter = 0; nCounter < nFaceCount; ++nCounter )
                            M_Rotate_90_CCW( ref ptShadow[nCounter], nCenterX, nCenterY );
                    }
                }
            }


            // Render Multiple Faces
            if( nFaces > MaxFaces )
            {
                // Gradient instead of faces
                Color clrShadow, clrDim, clrLight, clrHighlight;
                // Only the dim shade is used, as the gradient's start colour.
                DrawingUtils.GetBevelColors( CurrentColor, out clrShadow, out clrDim, out clrLight, out clrHighlight );

                // Circle or Rect?
                Point pt3D1, pt3D2;
                // The gradient runs across the width for vertical bars and along the height for
                // horizontal ones, because it must cross the bar's round direction.
                if( bHorizontal )
                {
                    pt3D1 = new Point( p3D1.x, p3D1.y );
                    pt3D2 = new Point( p3D1.x, p3D2.y );
                }
                else
                {
                    pt3D1 = new Point( p3D1.x, p3D1.y );
                    pt3D2 = new Point( p3D2.x, p3D1.y );
                }

                // Realize Brush
                LinearGradientBrush lgb = new LinearGradientBrush( pt3D1, pt3D2, clrDim, CurrentColor );

                // Create Blend
                if( ShadeBlend == null )
                {
                    // The blend is created once and cached on the renderer. Factors 0, 1, 0 at
                    // positions 0, 0.5, 1 give the dim colour at both edges and the base colour in
                    // the middle, which reads as a rounded surface.
                    ShadeBlend = new Blend( 3 );
                    ShadeBlend.Factors[0] = 0f;
                    ShadeBlend.Factors[1] = 1f;
                    ShadeBlend.Factors[2] = 0f;
                    ShadeBlend.Positions[0] = 0f;
                    ShadeBlend.Positions[1] = 0.5f;
                    ShadeBlend.Positions[2] = 1f;
                }

                // The linear brush itself is created and disposed on each call; only the blend is
                // reused.
                lgb.Blend = ShadeBlend;

                // Render Surface
                if( ptShadow != null )
                    gx.FillPolygon( lgb, ptShadow );
				else
                    gx.FillRectangle( lgb, Math.Min( p3D1.x, p3D2.x ), Math.Min( p3D1.y, p3D2.y ), Math.Abs( p3D2.x - p3D1.x ), Math.Abs( p3D2.y - p3D1.y ) );

                // Done
                lgb.Dispose();
            }
            else if( p3D2.y != p3D1.y )
            {
                // Start Rendering Faces
                nCounter = g2;
                // Side faces are drawn in order starting at g2 and wrap around the ring; the loop
                // is skipped when the shape has no height.
                for( int nFace = 0; nFace < nPoints; ++nFace )
                {
                    // Overlap
                    int nNext = ( nCounter + 1 ) % nPoints;

                    // For upside-down shapes the two indexes swap, which reverses the face
                    // winding. After the swap nCounter already holds the next index, so it
                    // advances without the assignment at the end of the loop.
                    if( bDirectSlice )
                        DrawingUtils.SwapInts( ref nCounter, ref nNext );

                    // Calculate Points ( with vars. as: upper and lower point )
                    Polygon_Sides( bSimple, pt, ref p3D1, ref p3D2, ptPointUp, ptPointDown, nCounter, nNext );

                    // correct orientation
                    if( bHorizontal )
                    {
                        // Each face is turned back to horizontal before projection and visibility
                        // testing.
                        for( int k = 0; k < nFaceCount; ++k )
                            M_Rotate_90_CCW( ref pt[k], nCenterX, nCenterY );
                    }

                    // Check visibility?
                    if( IsPlaneVisible( ref pt, out p3DNormal ) )
                    {
                        // Shaded faces get a colour from their position in the drawing order, not
                        // from their actual normal.
                        if( bContinue )
                        {
                            // Uses the face's index in the drawing sequence, with the half-way
                            // point nRadius as the darkest level.
                            clrCopy = GradientColor( nFace, nAlpha, red, green, blue, nPoints, nRadius, nGradient );
                            Brush br = new SolidBrush( clrCopy );
                            Pen pn = new Pen( clrCopy );
                            FillFace( gx, pt, nFaceCount, br, pn, penPath, 0 );
                            pn.Dispose();
                            br.Dispose();
                        }
                        else
                        {
                            // Unshaded faces use the caller's brush, outlined with the path pen or
                            // with a temporary pen made from the brush.
                            Pen penShare = penPath == null ? new Pen( brush ) : penPath;
                            Polygon3D( gx, pt, nFaceCount, brush, penShare );
                            // dispose share pen
                            if( penPath == null )
                                penShare.Dispose();
                        }
                    }
                    
                    // Next Case
                    if( !bDirectSlice )
                        nCounter = nNext;
                }
            }

            // Now Border-Fill.
            if( !m_bShow3D && ( flag3D & Flag3D.StandardPath ) == 0 )
            {
                // The 2D outline is drawn when there is a border effect or a visible pen; the pen
                // must not be null here because its Color is read.
                if( ( nBorder != 0 ) || pen.Color != Color.Transparent )
                {
                    // Cones and tapered shapes are outlined from ptShadow; plain cylinders fall
                    // back to a rectangle outline through Wall_Simple, using the unrotated
                    // corners.
                    if( ptShadow != null )
                    {
                        Pen penShare;
                        if( nBorder == BorderEffect.ThreeD )
                        {
                            // The ThreeD border pen takes the shade of the face a quarter of the
                            // way round the ring.
                            clrCopy = GradientColor( nPoints / 4, nAlpha, red, green, blue, nPoints, nRadius, nGradient );
                            penShare = DrawingUtils.CreateEffectPen( pen, clrCopy, nBorder );
						}
						else
                            penShare = pen;

                        // The left side runs from the first outline point to the last: down to the
                        // apex for a cone, or to the lower-left corner otherwise.
                        gx.DrawLine( pen, ptShadow[0].X, ptShadow[0].Y, ptShadow[nFaceCount - 1].X, ptShadow[nFaceCount - 1].Y );
						// For a truncated cone, the Top flag adds the edge along the lower ring.
						if( ( wFace & Face.Top ) != 0 && !bSimple )
							gx.DrawLine( pen, ptShadow[2].X, ptShadow[2].Y, ptShadow[3].X, ptShadow[3].Y );
                        // The right side uses the effect pen, so a ThreeD border shades that edge
                        // differently from the left.
                        gx.DrawLine( penShare, ptShadow[1].X, ptShadow[1].Y, ptShadow[2].X, ptShadow[2].Y );
                        // The Bottom flag adds the edge along p3D2.y between the two upper
                        // corners.
                        if( ( wFace & Face.Bottom ) != 0 )
                            gx.DrawLine( penShare, ptShadow[0].X, ptShadow[0].Y, ptShadow[1].X, ptShadow[1].Y );

                        if( nBorder == BorderEffect.ThreeD )
                            penShare.Dispose();
                    }
                    else
                        Wall_Simple( gx, ref p3D1_2, ref p3D2_2, null, pen, wFace, flag3D, nBorder );
                }
			}


            // Caps only in 3D
            if( !m_bShow3D )
                return;


            // The cap brush is the clip brush or the side shade when shading is active, otherwise
            // the caller's brush.
            Brush brPaint;
            if( bContinue )
                brPaint = brushClip != null ? brushClip : SideBrush;
            else
                brPaint = brush;

            // Undoes the earlier ring swap, so ptPointUp and ptPointDown again match the heights
            // they were built at.
            if( bDirectSlice && nVirtualHeight == 0 )
                LocalSwap_Point( ref ptPointUp, ref ptPointDown );

            // For upside-down shapes the face flags that control each cap trade places.
            Face wVisibleDown = bDirectSlice ? Face.Bottom : Face.Top;
            Face wVisibleUp = bDirectSlice ? Face.Top : Face.Bottom;

            bool bVisible;
            // Tests which cap faces the viewer by projecting the shape's axis. For horizontal bars
            // the axis is x, and only the ring about to be drawn is turned back.
            if( bHorizontal )
            {
                // Direction (±100, 0, 0) along the turned axis; the sign follows bDirectSlice.
                bVisible = IsVisible( bDirectSlice ? -100 : 100, 0, 0, out p3DNormal );
                Point3D[] ptCap = bVisible ? ptPointDown : ptPointUp;
                for( nCounter = 0; nCounter < nPoints; ++nCounter )
                    M_Rotate_90_CCW( ref ptCap[nCounter], nCenterX, nCenterY );
            }
            else
                bVisible = IsVisible( 0, bDirectSlice ? -100 : 100, 0, out p3DNormal );

            // The lower ring is the visible cap, except that a cone has no lower cap to draw.
            if( bVisible )
            {
                // The cap is drawn as a projected polygon through Polygon3D, with the path pen as
                // its outline when one was chosen.
                if( ( wFace & wVisibleDown ) != 0 && !bSimple )
                    Polygon3D( gx, ptPointDown, nPoints, brPaint, penPath );
            }
            else if( ( wFace & wVisibleUp ) != 0 )
                Polygon3D( gx, ptPointUp, nPoints, brPaint, penPath );
        }

        /// <summary>
        /// Draws a circle of nRadius pixels around the projected centre, with a radial highlight
        /// when shaded brushes exist.
        /// </summary>
        public void Sphere( IGraphicsEx gx, Point3D p3DCenter, int nRadius, Brush brush, Pen pen )
        {
            // A zero radius draws nothing.
            if( nRadius == 0 )
                return;

            Point ptCenter = Proyect( ref p3DCenter );
            // Shading follows SideBrush, as for the other shapes; without it the sphere is a flat
            // filled circle.
            bool bShaded = SideBrush != null;
            if( !bShaded )
            {
                gx.FillEllipse( brush, ptCenter.X - nRadius, ptCenter.Y - nRadius, nRadius * 2, nRadius * 2 );
                gx.DrawEllipse( pen, ptCenter.X - nRadius, ptCenter.Y - nRadius, nRadius * 2, nRadius * 2 );
                return;
            }

            // The path only seeds the gradient brush and is disposed right after.
            GraphicsPath path = new GraphicsPath();
            path.AddEllipse( ptCenter.X - nRadius, ptCenter.Y - nRadius, nRadius * 2, nRadius * 2 );
            PathGradientBrush pgb = new PathGradientBrush( path );
            path.Dispose();

            Color clrShadow, clrDim, clrLight, clrHighlight;
            DrawingUtils.GetBevelColors( CurrentColor, out clrShadow, out clrDim, out clrLight, out clrHighlight );

            // Light comes from the upper-left
            pgb.CenterColor = clrHighlight;
            // The bright centre sits a third of the radius up and to the left, and the edge fades
            // to the dim shade.
            pgb.CenterPoint = new Point( ptCenter.X - nRadius / 3, ptCenter.Y - nRadius / 3 );
            pgb.SurroundColors = new Color[] { clrDim };

            gx.FillEllipse( pgb, ptCenter.X - nRadius, ptCenter.Y - nRadius, nRadius * 2, nRadius * 2 );
            gx.DrawEllipse( pen, ptCenter.X - nRadius, ptCenter.Y - nRadius, nRadius * 2, nRadius * 2 );
            pgb.Dispose();
        }
        
        #endregion

        #region Radial Arc
        
        #region Internal Functions
        /// <summary>
        /// Fills one slice and draws its border, then returns the path; the caller owns the path
        /// and must dispose it.
        /// </summary>
        private System.Drawing.Drawing2D.GraphicsPath FastAntialiasSlice(IGraphicsEx g, ref Rectangle rControl, double dStartAngle, double dSweepAngle, Pen pn, Brush br, Flag3D nFlags, ref Rectangle rHole)
        {
            // The path is returned even when the border drawing fails, so the caller can still
            // read its points.
            System.Drawing.Drawing2D.GraphicsPath pth = new System.Drawing.Drawing2D.GraphicsPath();

            // ClosePath means a ring slice: the outer arc forward, then the hole's arc backward,
            // joined into one closed figure.
            if ((nFlags & Flag3D.ClosePath) != 0)
            {
                // special case because it has a center
                pth.AddArc(rControl, (float)dStartAngle, (float)dSweepAngle);
                // Tracing the hole arc in reverse connects its start to the outer arc's end with a
                // straight segment, forming the radial edge.
                pth.AddArc(rHole, (float)(dStartAngle + dSweepAngle), (float)(-dSweepAngle));
                pth.CloseFigure();
                g.FillPath(br, pth);

                // An OutOfMemoryException from drawing the border is caught and ignored, so the
                // fill stays on screen and the path is still returned.
                try
                {
                    if ((nFlags & Flag3D.StandardPath) != 0)
                        g.DrawPath(pn, pth);
                    else
                    {
                        g.DrawArc(pn, rControl.Left, rControl.Top, rControl.Width, rControl.Height, dStartAngle, dSweepAngle);
                        g.DrawArc(pn, rHole.Left, rHole.Top, rHole.Width, rHole.Height, dStartAngle + dSweepAngle, -dSweepAngle);
                    }
                }
                catch (System.OutOfMemoryException)
                {
                }
            }
            else
            {
                // A plain pie from the rectangle's centre; unless StandardPath is set, only the
                // arc is outlined.
                pth.AddPie(rControl, (float)dStartAngle, (float)dSweepAngle);
                g.FillPath(br, pth);

                try
                {
                    if ((nFlags & Flag3D.StandardPath) != 0)
                        g.DrawPath(pn, pth);
                    else
                        g.DrawArc(pn, rControl.Left, rControl.Top, rControl.Width, rControl.Height, dStartAngle, dSweepAngle);
                }
                catch (System.OutOfMemoryException)
                {
                }
            }
            // For a ring slice the path has four corner points, which PieSlice reads to build the
            // side walls.
            return pth;
        }

        #endregion

        #region Public Method
        /// <summary>
        /// Draws a pie or ring slice; in 3D mode it also draws the visible outer and inner walls of
        /// thickness nThick below the top face, and optionally the radial side walls.
        /// </summary>
        public void PieSlice( IGraphicsEx gx, ref Rectangle r, double dStartAngle, double dSweepAngle, Brush brush, Pen pen, Flag3D flag3D, int nThick, ref Rectangle rHole, bool bSides, bool b2DShadows )
        {
            double dStartAngle_2;
            double since_Angle;

            // Blend mode creation values
            Blend blend;
            float fRemember;

            GraphicsPath rgnSlice;
            Rectangle rNew;
            int nCounter;

            // Find values
            Color clrShadow, clrDim, clrLight, clrHighlight;
            // Only the dim shade is used below, for gradient starts and centres.
            DrawingUtils.GetBevelColors( CurrentColor, out clrShadow, out clrDim, out clrLight, out clrHighlight );

            // turn smooth on
            pen.Alignment = PenAlignment.Inset;

            // Flat mode draws only the top face, optionally with a path-gradient rim shading that
            // makes it look raised.
            if( !m_bShow3D )
            {
                // 3D attained using Highlighting/DarkShadowing
                if( b2DShadows )
                {
                    // In-Pen border
                    rgnSlice = new GraphicsPath();
                    // The gradient covers the whole ellipse, so every slice of one pie shares the
                    // same shading pattern.
                    rgnSlice.AddEllipse( r );

                    PathGradientBrush pthShadow = new PathGradientBrush( rgnSlice );
                    rgnSlice.Dispose();

                    // Shadow
                    if( ( flag3D & Flag3D.ClosePath ) != 0 )
                    {
                        blend = new Blend( 5 );
                        // The ring's thickness as a fraction of the radius, measured from the rim.
                        // For example, a 200-wide ellipse with a 100-wide hole gives 0.5, so the
                        // blend positions are 0, 0.2, 0.3, 0.5 and 1.
                        fRemember = (float)( r.Width - rHole.Width ) / r.Width;
                        blend.Factors[0] = 1f;
                        blend.Factors[1] = 0f;
                        blend.Factors[2] = 0f;
                        blend.Factors[3] = 1f;
                        blend.Factors[4] = 1f;
                        blend.Positions[0] = 0f;
                        blend.Positions[1] = fRemember / 2.5f;
                        blend.Positions[2] = fRemember / 1.66f;
                        blend.Positions[3] = fRemember;
                        blend.Positions[4] = 1f;
                    }
                    else
                    {
                        // In a path gradient, position 0 is the rim and 1 the centre, and the
                        // factor is the share of the centre colour. So this blend gives a dim rim
                        // that turns into the base colour from 20 percent inward.
                        blend = new Blend( 3 );
                        blend.Factors[0] = 1f;
                        blend.Factors[1] = 0f;
                        blend.Factors[2] = 0f;
                        blend.Positions[0] = 0f;
                        blend.Positions[1] = 0.2f;
                        blend.Positions[2] = 1f;
                    }
                    pthShadow.Blend = blend;

                    // Use Shadow Colours
                    pthShadow.CenterColor = clrDim;
                    // The rim takes the base colour and the centre the dim shade, weighted by the
                    // blend factors above.
                    pthShadow.SurroundColors = new Color[] { CurrentColor };

                    // Paint, then Flush
                    rgnSlice = FastAntialiasSlice( gx, ref r, dStartAngle, dSweepAngle, pen, pthShadow, flag3D, ref rHole );
                    pthShadow.Dispose();
                    rgnSlice.Dispose();
                    return;
                }

                // Normal Smooth-Antialised Slice = simple pintings
                rgnSlice = FastAntialiasSlice( gx, ref r, dStartAngle, dSweepAngle, pen, brush, flag3D, ref rHole );
                rgnSlice.Dispose();
                return;
            }

            // Drawing angles 2/2
            dStartAngle_2 = dStartAngle;
            // Works with normalized start and end angles, so the tests below can compare them with
            // 180 degrees. In the drawing library's y-down angles, 0..180 is the lower, front half
            // of the ellipse.
            since_Angle = dStartAngle + dSweepAngle;
            DrawingUtils.NormalizeAngle( ref dStartAngle_2 );
            DrawingUtils.NormalizeAngle( ref since_Angle );

            LinearGradientBrush lgb = null;
            Brush br;
            // With shading on, the walls use a horizontal gradient from the dim shade to the base
            // colour; without shading they use TopBrush.
            if( ShadowStyle != Shadow.None )
            {
                lgb = new LinearGradientBrush( r, clrDim, CurrentColor, LinearGradientMode.Horizontal );
                br = lgb;
            }
            else
                br = TopBrush;

            // The hole's inner wall can only be seen where the slice reaches into the back half
            // (angles above 180).
            if( ( flag3D & Flag3D.ClosePath ) != 0 )
            {
                // A sweep over 180 degrees always includes some of the back half.
                if( dStartAngle_2 > 180 || since_Angle > 180 || Math.Abs( dSweepAngle ) > 180 )
                {
                    if( lgb != null )
                    {
                        // Blend factors 1, 0, 1 make the inner wall bright at the sides and dim in
                        // the middle, the reverse of the outer wall, as suits a hollow surface.
                        blend = new Blend( 3 );
                        blend.Factors[0] = 1f;
                        blend.Factors[1] = 0f;
                        blend.Factors[2] = 1f;
                        blend.Positions[0] = 0f;
                        blend.Positions[1] = 0.5f;
                        blend.Positions[2] = 1f;
                        lgb.Blend = blend;
                    }

                    // Create Inner Rectangles
                    rNew = new Rectangle( new Point( rHole.Left, rHole.Top + nThick ), rHole.Size );

                    // Create Dua-Tone standard shading
                    GraphicsPath path = new GraphicsPath();
                    // The wall runs between the hole's arc and the same arc moved down by nThick,
                    // each widened by a pixel to cover the seam.
                    path.AddArc( rHole.Left - 1, rHole.Top - 1, rHole.Width + 2, rHole.Height + 2, (float)dStartAngle,
                        (float)dSweepAngle );
                    path.AddArc( rNew.Left - 1, rNew.Top - 1, rNew.Width + 2, rNew.Height + 2, (float)( dStartAngle + dSweepAngle ), (float)( -dSweepAngle ) );
                    path.CloseFigure();
                    // The wall border is either the whole path or just the outer and hole arcs,
                    // matching FastAntialiasSlice.
                    if( ( flag3D & Flag3D.StandardPath ) != 0 )
                        gx.DrawPath( pen, path );
                    else
                    {
                        gx.DrawArc( pen, r.Left, r.Top, r.Width, r.Height, dStartAngle, dSweepAngle );
                        gx.DrawArc( pen, rHole.Left, rHole.Top, rHole.Width, rHole.Height, ( dStartAngle + dSweepAngle ), -dSweepAngle );
                    }

                    gx.FillPath( br, path );
                    path.Dispose();
                }
            }

            // The outer wall shows wherever the slice covers part of the front half (angles below
            // 180).
            if( dStartAngle_2 < 180 || since_Angle < 180 || Math.Abs( dSweepAngle ) > 180 )
            {
                if( lgb != null )
                {
                    // Factors 0, 1, 0 put the dim shade at the left and right ends and the base
                    // colour in the middle, so the outer wall looks convex.
                    blend = new Blend( 3 );
                    blend.Factors[0] = 0f;
                    blend.Factors[1] = 1f;
                    blend.Factors[2] = 0f;
                    blend.Positions[0] = 0f;
                    blend.Positions[1] = 0.5f;
                    blend.Positions[2] = 1f;
                    lgb.Blend = blend;
                }

                // Iterate and Paint Standard Fill
                rNew = new Rectangle( new Point( r.Left, r.Top + nThick ), r.Size );
                // Normally the front wall is one piece; a sweep over 180 whose ends both lie in
                // front wraps through the back, leaving two front pieces to draw.
                nCounter = 1;
                bool bSkip = false;
                // The two-piece case is possible only when the sweep is larger than 180 degrees.
                if( Math.Abs( dSweepAngle ) > 180 )
                {
                    if( dStartAngle_2 < 180 && since_Angle < 180 )
                    {
                        nCounter = 2;
                        bSkip = true;
                    }
                }
                // Runs once or twice; with two passes nCounter is 1 on the first pass and 0 on the
                // second.
                while( nCounter-- != 0 )
                {
                    float dStart = (float)dStartAngle_2;
                    float dSweep = (float)since_Angle;
                    if( bSkip )
                    {
                        // In the split case, one pass ends its span at 0 degrees and the other
                        // starts at 180, depending on the direction of the sweep.
                        if( ( nCounter == 1 && dSweepAngle > 0 ) || ( nCounter == 0 && dSweepAngle < 0 ) )
                            dSweep = 0;
                        else
                            dStart = (float)180;
                    }

                    // Normalize
                    if( dStart > 180 )
                        dStart = dSweepAngle < 0 ? 180 : 0;
                    // dSweep holds an end angle here, not a sweep; angles in the back half are
                    // clamped to 0 or 180 so the wall stops at the ellipse's left or right
                    // extreme.
                    if( dSweep > 180 )
                        dSweep = dSweepAngle < 0 ? 0 : 180;

                    // Standard 3D
                    GraphicsPath path = new GraphicsPath();
                    // The outer arc from start to end, then the same arc nThick lower traced back,
                    // forming the wall band.
                    path.AddArc( r.Left, r.Top, r.Width, r.Height, dStart, (float)( dSweep - dStart ) );
                    path.AddArc( rNew.Left, rNew.Top, rNew.Width, rNew.Height, (float)dSweep, (float)( dStart - dSweep ) );
                    path.CloseFigure();
                    // Winding fill keeps the whole band filled even where the arcs loop back over
                    // it.
                    path.FillMode = System.Drawing.Drawing2D.FillMode.Winding;
                    gx.FillPath( br, path );

                    // Border line?
					if( ( flag3D & Flag3D.StandardPath ) != 0 )
						gx.DrawPath( pen, path );
					else
					{
						gx.DrawArc( pen, r.Left, r.Top, r.Width, r.Height, dStart, (double)( dSweep - dStart ) );
						gx.DrawArc( pen, rNew.Left, rNew.Top, r.Width, r.Height, (double)dSweep, (double)( dStart - dSweep ) );

						// Extra-BorderLine
						int yMedium = ( r.Y + r.Bottom ) / 2;
						// A wall that ends at 0 degrees gets a vertical line at the ellipse's
						// right extreme, nThick + 1 tall, closing the silhouette there.
						if( dSweep == 0 || dStart == 0 )
							// extension to the right
							gx.DrawLine( pen, r.Right, yMedium, r.Right, yMedium + nThick + 1 );
						// Likewise at 180 degrees, on the left extreme.
						if( dSweep == 180 || dStart == 180 )
							// extension to the left
							gx.DrawLine( pen, r.X, yMedium, r.X, yMedium + nThick + 1 );
					}
					path.Dispose();
                }
            }


            // Dispose brush
            if( lgb != null )
                lgb.Dispose();

            // Do Regular Figure
            System.Drawing.Drawing2D.GraphicsPath pthShared = FastAntialiasSlice( gx, ref r, dStartAngle, dSweepAngle, pen, brush, flag3D, ref rHole );

            // Render sides?
            if( bSides )
            {
                // Counters for walking the top face's path points.
                nCounter = 0;	// reset
                int i = 0;

                // Collect the 4 corner points of the slice.
                Point[] pt = new Point[4];
                // Collects the corners: each figure start, both ends of each straight segment, and
                // the point that closes the figure. For a ring slice, pt[0] and pt[3] are the
                // outer and inner ends of the start edge, and pt[1] and pt[2] those of the end
                // edge.
                foreach( PointF pn in pthShared.PathPoints )
                {
                    // Path point type 0 starts a figure, 1 is a line end, and the 128 bit closes a
                    // subpath; Bezier points without that bit are skipped.
                    if( pthShared.PathTypes[nCounter] == 0 )
                    {
                        pt[i].X = (int)pn.X;
                        pt[i++].Y = (int)pn.Y;
                    }
                    else if( pthShared.PathTypes[nCounter] == 1 )
                    {
                        pt[i].X = (int)pthShared.PathPoints[nCounter - 1].X;
                        pt[i++].Y = (int)pthShared.PathPoints[nCounter - 1].Y;
						pt[i].X = (int)pn.X;
						pt[i++].Y = (int)pn.Y;
                    }
                    else if( ( pthShared.PathTypes[nCounter] & 128 ) != 0 )
                    {
						pt[i].X = (int)pn.X;
						pt[i++].Y = (int)pn.Y;
                    }
                    ++nCounter;
                }

                // Now an array of 4 elements.
                Point[] pti = new Point[4];

                // Not if needless ( full circles -> tends to error )
				if( ( dSweepAngle > 0 && ( pt[0].X + 1 ) < pt[3].X ) ||
					( dSweepAngle < 0 && pt[0].X > ( pt[3].X + 1 ) ) )
                {
					// This radial wall is drawn only when its points run in the same x direction
					// as the sweep, with more than a pixel between them; then it faces the viewer.
					// It is extruded nThick downward.
					pti[0] = pt[0];
					pti[1] = pt[3];
					pti[2] = pt[3];
                    pti[2].Y += nThick;
					pti[3] = pt[0];
                    pti[3].Y += nThick;

                    // Paint Smooth
					gx.FillPolygon( TopBrush, pti );
					gx.DrawPolygon( pen, pti );
                }

				// The other radial wall uses the same test with its pair of points; walls less
				// than two pixels wide are skipped.
				if( ( dSweepAngle > 0 && ( pt[2].X + 1 ) < pt[1].X ) ||
					( dSweepAngle < 0 && pt[2].X > ( pt[1].X + 1 ) ) )
                {
					pti[0] = pt[1];
					pti[1] = pt[2];
					pti[2] = pt[2];
                    pti[2].Y += nThick;
					pti[3] = pt[1];
                    pti[3].Y += nThick;
                    gx.FillPolygon( TopBrush, pti );
                    gx.DrawPolygon( pen, pti );
                }
            }

            // Done
            pthShared.Dispose();
        } 
        #endregion
        #endregion
	}
}
