/*
 * Declares the contracts the chart's parts talk through: persistence, UI objects and hit testing,
 * highlighting, drawing through IGraphicsEx and the I3DX projector, data storage and providers,
 * axes and galleries, docked bars with frames and adornments, commands, and licence state. Several
 * contracts point at each other. IData exposes its value arrays as IDataArrayEx, whose DataObj
 * leads back to an IData. IBarClient.Bar returns an IBarImpl, which is itself an IBar and
 * therefore an IBarClient. Only the shapes of members are fixed here; no behaviour is.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;
using HatchBrush = System.Drawing.Drawing2D.HatchBrush;
using LinearGradientBrush = System.Drawing.Drawing2D.LinearGradientBrush;
using PathGradientBrush = System.Drawing.Drawing2D.PathGradientBrush;
using GraphicsPath = System.Drawing.Drawing2D.GraphicsPath;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// The persister an IPersistable drives. Each Serialize overload takes a property name. The ref
	/// forms can update the caller's field in place. The Enum and object forms return the value,
	/// and the caller must store it back, as LineInfo does with its dash style and caps. Passing
	/// the default with every call lets a single Serialize body serve both directions.
	/// </summary>
	public interface IPersistBase
	{
		int FileMask { get; set; }
		bool Serialize(string sName, ref bool b, bool bDefault);
		bool Serialize(string sName, ref int n, int nDefault);
		bool Serialize(string sName, ref short n, short nDefault);
		bool Serialize(string sName, ref double d, double dDefault);
		bool Serialize(string sName, ref float f, float fDefault);
		bool Serialize(string sName, ref string s, string sDefault);
		bool Serialize(string sName, ref Color clr, Color clrDefault);
		/// <summary>
		/// Images and plain objects take ObjFlags instead of a default value.
		/// </summary>
		bool Serialize(string sName, ref Image img, ObjFlags flags);
		bool Serialize(string sName, ref Color clr);
		bool Serialize(string sName, ref string s);
		bool Serialize(string sName, ref Image img);
		Enum Serialize(string sName, Enum obj, Enum objDefault);
		object Serialize(string sName, object obj, string sType, ObjFlags flags);
		int FileVersion { get; set; }
		object SerializeAsFont(string sName, object objFont, ObjFlags flags);
		PersFlags Flags { get; set; }
		bool CanSerialize(string sName);
		CultureInfo Culture { get; set; }
	}

	/// <summary>
	/// Implemented by values that persist themselves against an IPersistBase. LineInfo shows that
	/// the same body can run whether b marks saving or loading.
	/// </summary>
	public interface IPersistable
	{
		void Serialize(bool b, IPersistBase d);
	}

	/// <summary>
	/// Rebuilds a list during persistence. GetIndexes returns an int and fills an array of index
	/// names. AddNewItem either places a given item at a multi-part index or returns one it creates
	/// there. EnumaratedItemToIndex splits an enumerated item back into its index and value.
	/// </summary>
	public interface IListPersist
	{
		int GetIndexes(out string[] b);
		void AddNewItem(int[] index, object item);
		object AddNewItem(int[] index);
		void EnumaratedItemToIndex(object b, out int[] index, out object value);
		void Clear();
	}

	public interface ICollectionEditable
	{
		void EndEdit();
	}

	/// <summary>
	/// Display context that objects receive through IRequiresDisplayInfo.SetDisplayInfo or
	/// IFrameClient.DisplayInfo. PaintMarkBase declares an XScrToPrn of the same shape.
	/// </summary>
	public interface IDisplayInfo
	{
		int XScrToPrn(int nScrPix);
		Color GetElementColor(ElementColor element, Color color);
		void Repaint();
		Font Font { get; }
		void UpdateMargin(SetPropFlag uPropFlags);
		void GetMargins(ref Size szHV, ref Size szHH);
	}

	public interface IRequiresDisplayInfo
	{
		void SetDisplayInfo(IDisplayInfo b);
	}

	/// <summary>
	/// A chart element the user can point at. HitType classifies it. GetValue and GetString answer
	/// queries keyed by UIValue and UIString. GetCommandMenu and OnCommandEvent tie it to command
	/// menus. I3DX.HitTest and IGalleryTypeHitTest.HitTest hand these objects back.
	/// </summary>
	public interface IUIObject
	{
		object GetValue(UIValue nType);
		HitType HitType { get; }
		string GetString(UIString nType);
		void OnCommandEvent(object objSender, CommandsEventArgs command);
		int GetCommandMenu(object uio, int x, int y);
		bool MouseTrack(int x, int y);
	}

	/// <summary>
	/// Adds a drag sequence to IUIObject. BeginMouseTrack starts the drag and returns a
	/// UITrackDirection, MouseTracking receives each move, and EndMouseTrack ends it.
	/// </summary>
	public interface IUIObjectTrack : IUIObject
	{
		UITrackDirection BeginMouseTrack(int x, int y);
		void EndMouseTrack(int x, int y);
		void MouseTracking(int x, int y);
	}

	public interface IUIObjPaint
	{
		void GetPaintLocation(out object control, out Rectangle rect);
	}

	public interface IHitTest
	{
		/// <summary>
		/// Returns the object under (x, y). Because extra and type are ref, the caller passes in
		/// its current values and the callee may replace them.
		/// </summary>
		object HitTest(int x, int y, ref object extra, ref HitType type);
	}

	public interface ILink
	{
		string FinalUrl { get; }
		string Target { get; set; }
		bool Reload { get; }
	}

	/// <summary>
	/// Coordinates highlighting across IHighlightSource objects. Sources pass their mouse enter,
	/// move, hover and leave to it. Listeners subscribe to Highlighted. The current Series, Point,
	/// Attributes and Mode can be read back. Lock takes a count and returns an int.
	/// </summary>
	public interface IHighlightManager
	{
		event HighlightEventHandler Highlighted;
		int Lock(int count);
		void ClearHighlight(object sender);
		void IgnoreNext(IHighlightSource source);
		void OnMouseMove(int x, int y, IHighlightSource source);
		void OnMouseEnter(IHighlightSource source);
		void OnMouseLeave(IHighlightSource source);
		void OnMouseHover(object sender, IHighlightSource source);
		int Series { get; }
		int Point { get; }
		object Attributes { get; }
		HighlightModes Mode { get; }
		void SolveHighlight(AttributesBase attributesBase);
		IUIObject GetUIObject(HighlightEventArgs args);
		void GenerateEvent(HighlightEvent eventType, IUIObject obj);
		void HighlightItem(object sender, HighlightEventArgs args);
	}

	/// <summary>
	/// A source the manager queries with a client-area point and the event arguments, plus a call
	/// that resets its mouse state.
	/// </summary>
	public interface IHighlightSource
	{
		bool IsHighlight(Point client, HighlightEventArgs e);
		void ResetMouse();
	}

	public interface IContainerX
	{
		string[] PaletteNames { get; set; }
		void NavigateToUrl(string str, string target, bool combine);
	}

	public interface IChartData
	{
		bool DualData { get; set; }
	}

	/// <summary>
	/// Wraps a Graphics, which the Graphics property exposes, behind the drawing calls the chart
	/// uses. Overloads for SolidBrush, HatchBrush, LinearGradientBrush and PathGradientBrush sit
	/// beside the general Brush forms. C# chooses between them at compile time from the argument's
	/// static type. Dispose is declared on this interface rather than inherited from IDisposable,
	/// so a holder of an IGraphicsEx calls it directly.
	/// </summary>
	public interface IGraphicsEx
	{
		SmoothFlags Smooth { get; set; }
		void FillRectangle(Brush p0, Rectangle p1);
		void FillRectangle(SolidBrush p0, Rectangle p1);
		void FillRectangle(Brush p0, int p1, int p2, int p3, int p4);
		void FillRectangle(HatchBrush p0, int p1, int p2, int p3, int p4);
		void FillRectangle(LinearGradientBrush p0, int p1, int p2, int p3, int p4);
		void DrawImage(Image p0, Rectangle p1);
		void DrawImage(Image p0, int p1, int p2);
		void DrawImage(Image p0, Rectangle p1, int p2, int p3, int p4, int p5, GraphicsUnit p6, System.Drawing.Imaging.ImageAttributes p7);
		void DrawImage(Image p0, RectangleF p1);
		Graphics Graphics { get; set; }
		SizeF MeasureString(string p0, Font p1);
		object CurrentObject { get; set; }
		int GetFontHeight(Font p0);
		void Dispose();
		void FillEllipse(PathGradientBrush p0, int p1, int p2, int p3, int p4);
		void FillEllipse(Brush p0, int p1, int p2, int p3, int p4);
		void DrawString(string p0, Font p1, Brush p2, Rectangle p3, StringFormat p4);
		void DrawString(string p0, Font p1, Brush p2, int p3, int p4, StringFormat p5);
		GraphicsExCaps Caps { get; set; }
		void FillPolygon(Brush p0, Point[] p1);
		void FillPolygon(LinearGradientBrush p0, Point[] p1);
		void DrawLine(Pen p0, int p1, int p2, int p3, int p4);
		void DrawPolygon(Pen p0, Point[] p1);
		void DrawRectangle(Pen p0, int p1, int p2, int p3, int p4);
		void DrawEllipse(Pen p0, int p1, int p2, int p3, int p4);
		void FillPath(Brush p0, GraphicsPath p1);
		void DrawPath(Pen p0, GraphicsPath p1);
		/// <summary>
		/// The three DrawArc overloads differ only in their angle types. A call with a float start
		/// and a double sweep binds to this one.
		/// </summary>
		void DrawArc(Pen p0, int p1, int p2, int p3, int p4, double p5, double p6);
		void DrawArc(Pen p0, int p1, int p2, int p3, int p4, float p5, double p6);
		void DrawArc(Pen p0, int p1, int p2, int p3, int p4, int p5, int p6);
		Region Clip { get; set; }
	}

	/// <summary>
	/// The 3D projector. Proyect maps a Point3D, taken by ref, to a screen Point. IsVisible and
	/// IsPlaneVisible return a bool with an out normal. The shape methods draw planes, cubes,
	/// cylinders, polygons, spheres and pie slices through an IGraphicsEx. PaintMarkBase keeps an
	/// instance of this interface in m_px3D.
	/// </summary>
	public interface I3DX
	{
		void EndPaint(IGraphicsEx gx);
		Point Proyect(ref Point3D p3D);
		IUIObject HitTest(int x, int y);
		bool IsVisible(int x, int y, int z, out Point3D p3DNormal);
		void DrawLine(IGraphicsEx gx, Pen pen, int x1, int y1, int z1, int x2, int y2, int z2);
		void SelectColor(IGraphicsEx gx, Brush brush, Color clr, BorderEffect borderEffect);
		bool Show3DView { get; set; }
		I3DX Clone();
		bool Show3D { get; set; }
		int AngleX { get; set; }
		int AngleY { get; set; }
		int Perspective { get; set; }
		Shadow Shadow { get; set; }
		void Resize(ref RECT r, int z, int zf, int nViews);
		void SelectView(ref RECT rWorld, ref RECT rScene, int z, int zf);
		void SelectMarker(IGraphicsEx gx, object obj);
		void SelectMarker(IGraphicsEx gx, int n1, int n2);
		void Plane(IGraphicsEx gx, Point3D[] p3D, int nPoints, Brush brush, Pen pen);
		void EraseBkgnd(IGraphicsEx gx, Color clr);
		void Cube(IGraphicsEx gx, Point3D p3D1, Point3D p3D2, Brush brush, Pen pen, Brush brushClip, Face wFace, Flag3D flag3D, int cyLeftBottom, int cyRightTop);
		void Cylinder(IGraphicsEx gx, Point3D p3D1, Point3D p3D2, Brush brush, Pen pen, Brush brushClip, int nFaces, Face wFace, Flag3D flag3D, int nVirtualHeight, int cyVirtualOffset);
		bool IsPlaneVisible(ref Point3D[] pPlane, out Point3D p3DNormal);
		void Polygon3D(IGraphicsEx gx, Point3D[] p3D, int nPoints, Brush brush, Pen pen);
		/// <summary>
		/// MoveTo3D takes no pen and LineTo3D takes only an end point, so a 3D line is drawn as
		/// MoveTo3D followed by LineTo3D.
		/// </summary>
		void MoveTo3D(IGraphicsEx gx, int x1, int y1, int z1);
		void LineTo3D(IGraphicsEx gx, Pen pen, int x2, int y2, int z2);
		void Sphere(IGraphicsEx gx, Point3D p3DCenter, int nRadius, Brush brush, Pen pen);
		void PieSlice(IGraphicsEx gx, ref Rectangle r, double dStartAngle, double dSweepAngle, Brush brush, Pen pen, Flag3D flag3D, int nThick, ref Rectangle rHole, bool bSides, bool b2DShadows);
	}

	public interface IGraphicsWizard
	{
		Graphics GetBitmap(object p0, int p1, int p2);
		Bitmap GetCanvas(bool p0);
		void Dispose();
	}

	/// <summary>
	/// Series and point counts together with three IDataArrayEx arrays. OpenData and CloseData both
	/// take a DataAccessMode channel, one to open it and one to close it.
	/// </summary>
	public interface IData
	{
		int GetDataIndex(int nSeries, int nValue);
		int GetPointFromIndex(int nPointNow);
		void AdjustSize(int nSeries, int nPoints);
		int GetDataIndexFromOffset(int nSeries, int nValue);
		void FitNewValue(int nSeries, int nPoint, DataAccessMode nChannel, double dValue);
		int Series { get; set; }
		int Points { get; set; }
		int GetValueIndexFromOffset(int nValue);
		IDataArrayEx Values { get; set; }
		IDataArrayEx XValues { get; set; }
		IDataArrayEx IniValues { get; set; }
		void OpenData(DataAccessMode wChannel, int n1, int n2);
		void CloseData(DataAccessMode wChannel);
		int GetValueIndex(int nValue);
		double NoHiddenValue(int nIndex);
	}

	/// <summary>
	/// Two-index access, whose first argument sits beside the series argument used elsewhere in
	/// IData.
	/// </summary>
	public interface IDataArray
	{
		double this[int p0, int p1] { get; set; }
	}

	/// <summary>
	/// Adds a single-index indexer, a Channel, and DataObj linking back to the owning IData.
	/// </summary>
	public interface IDataArrayEx : IDataArray
	{
		IData DataObj { get; set; }
		DataAccessMode Channel { get; set; }
		void ClearData();
		bool HasData { get; }
		void ReOrder(int series, int points, bool allocHidden);
		double this[int p0] { get; set; }
	}

	/// <summary>
	/// A cursor over rows. Position, Count and MoveNext move through them, Current is the current
	/// row, and GetItemProperties describes its properties as PropertyDescriptors. IDataProviderEx
	/// adds GetObjectEx, which returns a DataType array for an object.
	/// </summary>
	public interface IDataProvider
	{
		System.ComponentModel.PropertyDescriptorCollection GetItemProperties();
		object Current { get; }
		int Position { get; set; }
		int Count { get; }
		bool MoveNext();
		DataProviderFlags Flags { get; }
	}

	public interface IDataProviderEx : IDataProvider
	{
		DataType[] GetObjectEx(object p0);
	}

	public interface ILabelList
	{
		Size GetTextExtent(IGraphicsEx gx, Font font, bool setFont, out bool fresh);
		string this[int p0] { get; set; }
	}

	/// <summary>
	/// Turns numbers into text through FormatNumber, using CustomFormat and Culture.
	/// </summary>
	public interface IValueFormat
	{
		string FormatNumber(double d);
		string CustomFormat { get; set; }
		CultureInfo Culture { get; set; }
	}

	/// <summary>
	/// An axis: range, steps, decimals and formatting. It returns its IValueFormat and ILabelList.
	/// CalculateStep and ShowPointLabel take the PaintMarkBase of the running paint pass.
	/// ValueToPixel maps a value to a pixel position.
	/// </summary>
	public interface IAxisBase
	{
		double Min { get; set; }
		AxisStyle Style { get; }
		AxisFormat Format { get; set; }
		int Decimals { get; set; }
		double StepBase { get; set; }
		double MinorStep { get; set; }
		double Max { get; set; }
		IValueFormat GetValueFormat(bool all);
		double[] CustomStepsArray { get; }
		LineInfo GridInfo { get; }
		LineInfo LineInfo { get; }
		LineInfo MinorGridInfo { get; }
		int AxisPos { get; }
		int FirstLabel { get; }
		double Factor { get; }
		int Pane { get; }
		double ScaleUnit { get; set; }
		double LabelValue { get; }
		ILabelList GetILabelList(out int lines);
		string GetAxisLabel(string str);
		string GetPointLabel(string str, int series, int point);
		void CalculateStep(PaintMarkBase pm, int dwSpace);
		void FitNewValue(double d);
		void GetMinMax(out double dMin, out double dMax, bool fMM);
		Font MyFont { get; }
		void ShowPointLabel(PaintMarkBase pm, double dValue, ref Point point, DrawText dt);
		int ValueToPixel(double dValue);
	}

	/// <summary>
	/// A chart type. Every member except Reset takes the series count. Paint draws with a
	/// PaintMarkBase and hands back maxSer and creaMarker as out values. IGalleryTypeEx adds
	/// activation against a ChartCore and a data conversion per channel.
	/// </summary>
	public interface IGalleryType
	{
		GalleryProp GetProperties(int seriesCount);
		int GetNumSeries(int seriesCount);
		object GetAttr(int seriesCount, GalleryAttribute ganAttrib, int serAttrib, PaintMarkBase paintObject);
		void Paint(int seriesCount, PaintMarkBase pmb, out int maxSer, out int creaMarker);
		void Reset();
	}

	public interface IGalleryTypeEx : IGalleryType
	{
		bool ConvertData(int p0, DataAccessMode p1);
		void Activate(int p0, bool p1, int p2, ChartCore p3);
		bool CanActivate(int p0, int p1);
	}

	public interface IGalleryTypeHitTest
	{
		bool HitTest(int nGallery, PaintMarkBase paint, int xCoord, int yCoord, ref IUIObject ui);
	}

	/// <summary>
	/// Lets a gallery supply sample data: desired series and point counts, SetRange, and
	/// GetRandomData, which fills an array the caller owns from a Random the caller supplies.
	/// </summary>
	public interface IGalleryDesign
	{
		int DesiredSeries { get; }
		int DesiredPoints { get; }
		double SetRange(double dMin, double dMax);
		void GetRandomData(double[] dat, Random random);
	}

	/// <summary>
	/// A docked bar. IBar extends IBarClient and IBarImpl extends IBar, so an IBarImpl carries all
	/// three sets of members. Paint and PaintTest run once per PaintBar pass, and Paint receives
	/// the shared PaintInfo by ref.
	/// </summary>
	public interface IBar : IBarClient
	{
		BarFlags Flags { get; set; }
		int ID { get; set; }
		bool Paint(PaintBar pass, ref PaintInfo pi);
		void AddToFrame(IFrame parentFrame, bool bExplicitlAdded);
		bool PaintTest(PaintBar pass);
		void RecalcLayout(BarLayoutEventArgs e);
		IFrame Frame { get; }
	}

	/// <summary>
	/// The content a bar hosts. Bar returns the hosting IBarImpl. HitTest and GetCompactDisplay
	/// take their results through ref parameters.
	/// </summary>
	public interface IBarClient
	{
		Docked Docked { get; set; }
		bool AutoSize { get; set; }
		int BarEvent(BarEvent be, object arg);
		bool PaintClient(PaintBar fl, ref PaintInfo pi);
		bool ShowToolTips();
		bool GetToolTipText(Point pt, ref string stText);
		object HitTest(bool bMoving, int xTest, int yTest, ref object oConfig, ref HitType htReturn);
		void GetCompactDisplay(IGraphicsEx gx, Docked wDockPos, ref Rectangle rect, ref Size sizeBorder, ref Size sizeTitle);
		int Width { get; set; }
		int Height { get; set; }
		bool Visible { get; set; }
		void Invalidate();
		IBarImpl Bar { get; }
		Color BackColor { get; set; }
	}

	/// <summary>
	/// Each mouse handler returns a bool. Enter, leave, hover and cancel return nothing.
	/// </summary>
	public interface IBarClientMouse
	{
		bool OnMouseDown(MouseEventArgs mea);
		bool OnMouseMove(MouseEventArgs mea);
		bool OnMouseUp(MouseEventArgs mea);
		void OnMouseLeave();
		void OnMouseEnter();
		void OnMouseHover();
		void OnCancel();
	}

	public interface IBarImpl : IBar
	{
		object Control { get; }
		bool DrawingArea { get; set; }
		bool Compact { get; set; }
		ToolBorder ToolBorder { get; set; }
		int ExternalGap { get; set; }
		Rectangle PaintRectangle { get; }
		void ResetMouseEventArgs();
		Graphics CreateGraphics();
		Rectangle DisplayRectangle { get; }
		IAdornment BorderObject { get; set; }
		object TitleCollection { get; }
		void RecalcFrameLayout(bool bForced);
		bool Capture { get; set; }
		Font MyFont { get; }
		void InvalidateRect(Rectangle rect);
		Size InternalGap { get; set; }
	}

	/// <summary>
	/// A bar's frame. Ambient is typed as the empty IFrameAmbient, so a caller must test for
	/// IFrameClient before any of its members become reachable.
	/// </summary>
	public interface IFrame
	{
		bool FullBorder { get; }
		IAdornment Adornment { get; set; }
		int IgnoreLayout { get; set; }
		void RecalcLayout(IGraphicsEx gx, LayoutFlag flags);
		IAdornment GetAdornmentInfo(ref AdornmentInfo info);
		IFrameAmbient Ambient { get; }
	}

	/// <summary>
	/// Has no members; its only use is as a type that IFrameClient extends and IFrame.Ambient
	/// returns.
	/// </summary>
	public interface IFrameAmbient
	{
	}

	public interface IFrameClient : IFrameAmbient
	{
		void GetAdornmentInfo(ref AdornmentInfo p0);
		void LayoutClient(BarLayoutEventArgs p0, LayoutClientState p1);
		void Invalidate();
		IBar CreateKnownBar(int p0);
		void PaintClient(PaintBar p0, IGraphicsEx p1, ref Rectangle p2);
		IDisplayInfo DisplayInfo { get; set; }
	}

	/// <summary>
	/// A border or decoration. Draw has a plain form on a Graphics and a layout-aware form that
	/// takes AdornmentInfo and PaintInfo by ref and returns AdornmentFlags. Through Host it reaches
	/// back to its IAdornmentHost. It inherits IDisposable, so it can be used in a using statement.
	/// </summary>
	public interface IAdornment : IDisposable
	{
		void Draw(Graphics g, Rectangle rect, Color color);
		AdornmentFlags Draw(AdornmentItem item, IGraphicsEx gfxs, ref Rectangle bound, ref AdornmentInfo adornInfo, ref PaintInfo paintInfo);
		void RecalcLayout(AdornmentItem item, ref Rectangle bound, ref Rectangle clip, int space);
		IAdornmentHost Host { get; set; }
		AdornmentFlags Flags { get; }
		void GetInternalOffset(IAdornment adorn, InternalBorder border, out int xOffset, out int yOffset);
		Color Color { get; set; }
	}

	public interface IAdornmentHost
	{
		void RecalcLayout(bool p0);
		void PaintBackground(ref PaintInfo p0, ref Rectangle p1, ToolBorder p2);
	}

	public interface IToolBar
	{
		void Init(int[] p0);
	}

	/// <summary>
	/// A command with state, style, ID and enabled flag. List points to an ICommandList, which has
	/// a settable Count and an int indexer.
	/// </summary>
	public interface ICommand
	{
		CommandState State { get; set; }
		CommandStyle Style { get; set; }
		int ID { get; set; }
		bool Enabled { get; set; }
		ICommandList List { get; set; }
	}

	/// <summary>
	/// Internal command storage with command and position lookups. Its PushCommand overloads each
	/// take a different control type.
	/// </summary>
	internal interface ICommandBar
	{
		void ShowCommandMenu(object sender, int nMenu, object control, Point pt, CommandEventHandler handler, CommandMenuFlags flags, IUIObject extra);
		Command GetCommandFromPos(int p0);
		void Init(System.Resources.ResourceSet p0, int p1, int p2, int p3, int p4);
		bool IgnoreDirty { get; set; }
		int ReserveCommands(int p0);
		int GetCommandPosFromID(int p0);
		void OnCommandChange(object p0, int p1, int p2, int p3, int p4);
		CommandPainter Painter { get; set; }
		int ProcessPush(CommandMenuItem p0, int p1, ICommand p2, out int p3);
		void PushCommand(object p0, int p1, ICommand p2, bool p3, object p4);
		void PushCommand(CommandComboBox p0, int p1, Command p2, bool p3, object p4);
		void PushCommand(CommandDropDown p0, int p1, ICommand p2, Point p3, CommandEventHandler p4, int p5);
		Command this[int p0] { get; set; }
	}

	public interface ICommandList
	{
		int Count { get; set; }
		int this[int p0] { get; set; }
	}

	/// <summary>
	/// Internal menu display. ShowMenu receives the ICommandBar to take commands from, a parent
	/// ICommand, and two event handlers.
	/// </summary>
	internal interface ICommandUI
	{
		void ShowMenu(object control, Point pt, ICommandBar cmds, ICommand cmdParent, CommandEventHandler handler, CommandMenuFlags flags, CommandEventHandler handlerSetup, object extraCmdInfo);
		Font MenuFont { get; }
		Size MenuCheckSize { get; }
		bool IsClient { get; }
	}

	/// <summary>
	/// Licence state as read-only Extra, Trial and Expired values.
	/// </summary>
	public interface ILicense
	{
		string Extra { get; }
		bool Trial { get; }
		bool Expired { get; }
	}
}
