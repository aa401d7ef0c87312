// Declarations of the DXF reader ActiveX control's type library (DXFREADER2lib) that the interop
// fragments in this part, the wrapper in 009 and the managed stand-in in stubs/DXFReader2 use.
// There is no COM here: written from the calls in 009 (every ocx member it forwards), plus the seven
// members 003 sets that 009 did not wrap (BaseX, MinX, MaxX, ScaleX, ScaleY, ZoomInOutPercent, FileName).
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Collections;

namespace DXFREADER2lib {
	/// <summary>Dispatch interface of the DXF reader control.</summary>
	public interface _DXFReader {
		/// <summary>
		/// Every property except hDC declares both get and set, so a class implementing _DXFReader
		/// has to supply a setter for each one, including values such as ACADVersion or Version.
		/// </summary>
		short ACADMAINTVER { get; set; }
		string ACADVersion { get; set; }
		float ANGBASE { get; set; }
		short ANGDIR { get; set; }
		short ATTDIA { get; set; }
		short ATTMODE { get; set; }
		short ATTREQ { get; set; }
		short AUNITS { get; set; }
		short AUPREC { get; set; }
		/// <summary>
		/// Each typed object property pairs with a plural VBA.Collection property: AppID with
		/// AppIDs, Block with Blocks, DIMSTYLEc with DimStyles, Obj with Objects, ViewPort with
		/// ViewPorts, and so on.
		/// </summary>
		DXFReaderAppID AppID { get; set; }
		VBA.Collection AppIDs { get; set; }
		bool AutoRedraw { get; set; }
		uint AxesColor { get; set; }
		short BLIPMODE { get; set; }
		/// <summary>
		/// The 009 wrapper declares BaseX as double and MinX, MaxX, ScaleX and ScaleY as float, and
		/// it assigns straight through; narrowing BaseX to float here would therefore break its
		/// setter, since C# has no implicit double-to-float conversion.
		/// </summary>
		double BaseX { get; set; }
		double BaseY { get; set; }
		DXFReaderBlock Block { get; set; }
		DXFReaderBlockRecord BlockRecord { get; set; }
		VBA.Collection BlockRecords { get; set; }
		VBA.Collection Blocks { get; set; }
		float CELTSCALE { get; set; }
		short CELWEIGHT { get; set; }
		short CEPSNID { get; set; }
		short CEPSNTYPE { get; set; }
		float CHAMFERA { get; set; }
		float CHAMFERB { get; set; }
		float CHAMFERC { get; set; }
		float CHAMFERD { get; set; }
		short CMLJUST { get; set; }
		short CMLSCALE { get; set; }
		string CMLSTYLE { get; set; }
		short COORDS { get; set; }
		short CSHADOW { get; set; }
		DXFReaderClass Class { get; set; }
		VBA.Collection Classes { get; set; }
		short CurrentColor { get; set; }
		float CurrentElevation { get; set; }
		string CurrentLayer { get; set; }
		string CurrentLineType { get; set; }
		string CurrentTextStyle { get; set; }
		float CurrentThickness { get; set; }
		short DELOBJ { get; set; }
		short DIMADEC { get; set; }
		short DIMALT { get; set; }
		short DIMALTD { get; set; }
		float DIMALTF { get; set; }
		float DIMALTRND { get; set; }
		short DIMALTTD { get; set; }
		short DIMALTTZ { get; set; }
		short DIMALTU { get; set; }
		short DIMALTZ { get; set; }
		string DIMAPOST { get; set; }
		short DIMASO { get; set; }
		short DIMASSOC { get; set; }
		float DIMASZ { get; set; }
		short DIMATFIT { get; set; }
		short DIMAUNIT { get; set; }
		short DIMAZIN { get; set; }
		string DIMBLK { get; set; }
		string DIMBLK1 { get; set; }
		string DIMBLK2 { get; set; }
		float DIMCEN { get; set; }
		short DIMCLRD { get; set; }
		short DIMCLRE { get; set; }
		short DIMCLRT { get; set; }
		short DIMDEC { get; set; }
		short DIMDSEP { get; set; }
		short DIMFAC { get; set; }
		string DIMLDRBLK { get; set; }
		short DIMLUNIT { get; set; }
		short DIMLWD { get; set; }
		short DIMLWE { get; set; }
		DXFReaderDimstyle DIMSTYLEc { get; set; }
		short DIMTMOVE { get; set; }
		short DIMTZIN { get; set; }
		short DIMZIN { get; set; }
		short DISPSILH { get; set; }
		short DRAGMODE { get; set; }
		string DWGCODEPAGE { get; set; }
		/// <summary>
		/// Times appear in two shapes. DateCreated, DateLastEdited, TotalEditTime and UserTimer are
		/// DateTime, with TotalEditTimeDays and UserTimerDays as separate ints, while TDCREATE,
		/// TDINDWG, TDUPDATE and TDUSRTIMER are double further down.
		/// </summary>
		DateTime DateCreated { get; set; }
		DateTime DateLastEdited { get; set; }
		VBA.Collection DimStyles { get; set; }
		float DisplayAspectRatio { get; set; }
		short DrawMode { get; set; }
		string DrawingComment { get; set; }
		/// <summary>
		/// EXTMIN*, EXTMAX* and INSBASE* are double while LIMMIN*, LIMMAX* and the UCS* values are
		/// float, so copying an extent into a limit needs an explicit cast.
		/// </summary>
		double EXTMAXx { get; set; }
		double EXTMAXy { get; set; }
		double EXTMAXz { get; set; }
		double EXTMINx { get; set; }
		double EXTMINy { get; set; }
		double EXTMINz { get; set; }
		VBA.Collection Entities { get; set; }
		DXFReaderEntity Entity { get; set; }
		float FILLETRAD { get; set; }
		short FILLMODE { get; set; }
		string FileName { get; set; }
		stdole.StdFont Font { get; set; }
		short HANDLING { get; set; }
		string HANDSEED { get; set; }
		double INSBASEx { get; set; }
		double INSBASEy { get; set; }
		double INSBASEz { get; set; }
		string LASTSAVEDBY { get; set; }
		short LIMCHECK { get; set; }
		float LIMMAXx { get; set; }
		float LIMMAXy { get; set; }
		float LIMMINx { get; set; }
		float LIMMINy { get; set; }
		float LTSCALE { get; set; }
		short LUNITS { get; set; }
		short LUPREC { get; set; }
		DXFReaderLayer Layer { get; set; }
		VBA.Collection Layers { get; set; }
		DXFReaderLineType LineType { get; set; }
		VBA.Collection LineTypes { get; set; }
		short MAXACTVP { get; set; }
		string MENU { get; set; }
		short MIRRTEXT { get; set; }
		float MaxX { get; set; }
		float MaxY { get; set; }
		float MinX { get; set; }
		float MinY { get; set; }
		stdole.StdPicture MouseIcon { get; set; }
		short ORTHOMODE { get; set; }
		short OSMODE { get; set; }
		DXFReaderObject Obj { get; set; }
		VBA.Collection Objects { get; set; }
		short PDMODE { get; set; }
		float PDSIZE { get; set; }
		float PELEVATION { get; set; }
		double PEXTMAXx { get; set; }
		double PEXTMAXy { get; set; }
		int PaletteWindowLeft { get; set; }
		int PaletteWindowTop { get; set; }
		float PictureBaseY { get; set; }
		float PictureScaleX { get; set; }
		float PictureScaleY { get; set; }
		float PlotAspectRatio { get; set; }
		float PlotMarginBottom { get; set; }
		float PlotMarginLeft { get; set; }
		float PlotMarginRight { get; set; }
		float PlotMarginTop { get; set; }
		float PlotOriginX { get; set; }
		float PlotOriginY { get; set; }
		short PlotPenWidth { get; set; }
		float PlotScale { get; set; }
		float RotationAngle { get; set; }
		short SURFTAB2 { get; set; }
		short SURFTYPE { get; set; }
		short SURFU { get; set; }
		short SURFV { get; set; }
		float ScaleX { get; set; }
		float ScaleY { get; set; }
		bool ShowAxes { get; set; }
		bool ShowBasePoint { get; set; }
		bool ShowGrid { get; set; }
		bool ShowLimits { get; set; }
		bool ShowPlotMargins { get; set; }
		DXFReaderStyle Style { get; set; }
		VBA.Collection Styles { get; set; }
		double TDCREATE { get; set; }
		double TDINDWG { get; set; }
		double TDUPDATE { get; set; }
		double TDUSRTIMER { get; set; }
		float TEXTSIZE { get; set; }
		short TILEMODE { get; set; }
		float TRACEWID { get; set; }
		short TREEDEPTH { get; set; }
		string ToolTipText { get; set; }
		DateTime TotalEditTime { get; set; }
		int TotalEditTimeDays { get; set; }
		float TranslationY { get; set; }
		DXFReaderUCS UCS { get; set; }
		string UCSName { get; set; }
		float UCSORGx { get; set; }
		float UCSORGy { get; set; }
		float UCSORGz { get; set; }
		float UCSXDIRx { get; set; }
		float UCSXDIRy { get; set; }
		float UCSXDIRz { get; set; }
		float UCSYDIRx { get; set; }
		float UCSYDIRy { get; set; }
		float UCSYDIRz { get; set; }
		VBA.Collection UCSs { get; set; }
		short UNITMODE { get; set; }
		short USERI1 { get; set; }
		short USERI2 { get; set; }
		short USERI3 { get; set; }
		short USERI4 { get; set; }
		short USERI5 { get; set; }
		float USERR1 { get; set; }
		float USERR2 { get; set; }
		float USERR3 { get; set; }
		float USERR4 { get; set; }
		DateTime UserTimer { get; set; }
		int UserTimerDays { get; set; }
		string Version { get; set; }
		DXFReaderView View { get; set; }
		DXFReaderViewport ViewPort { get; set; }
		float ViewPortMaxX { get; set; }
		float ViewPortMaxY { get; set; }
		float ViewPortMinX { get; set; }
		float ViewPortMinY { get; set; }
		VBA.Collection ViewPorts { get; set; }
		VBA.Collection Views { get; set; }
		short ZoomInOutPercent { get; set; }
		/// <summary>
		/// hDC is the only get-only member, so a forwarding wrapper can offer just a getter; a
		/// setter forwarding to it would not compile.
		/// </summary>
		int hDC { get; }
		void About();
		/// <summary>
		/// dimensionValue is ref, so callers must pass an assignable float variable rather than a
		/// literal or property, and any value the implementation writes lands in that variable.
		/// </summary>
		void AddAlignedDimension(float x1, float y1, float x2, float y2, float dimensionLineLocation, ref float dimensionValue, string layerName, short color);
		void AddBlock(string blockName);
		void AddBlockEntity(string blockName, string layerName, short color);
		void AddClass(string recordName);
		void AddDimStyle(string dimStyleName);
		void AddEntity(string layerName, short color);
		void AddLayer(string layerName, short layerColor, string lineType);
		void AddLineType(string lineTypeName, short elementsNumber);
		void AddObject();
		void AddStyle(string styleName, string fontName);
		void AddUCS(string uCSName);
		/// <summary>
		/// Entity numbers are int throughout: GetEntity returns one for a point, and AddVertex,
		/// DrawEntity, ExplodeBlock, InvertEntity and ModifyEntity take one.
		/// </summary>
		void AddVertex(int entityNumber, string blockName);
		void AddView(string viewName, float x1, float y1, float x2, float y2);
		void AddViewPort(string viewPortName, float x1, float y1, float x2, float y2);
		void Clear();
		/// <summary>
		/// Pixels are int and drawing coordinates are float, so a trip from coordinate to pixel and
		/// back cannot keep fractions of a pixel: two coordinates that map to the same pixel come
		/// back equal.
		/// </summary>
		int CoordXtoPixel(float x);
		int CoordYtoPixel(float y);
		void Copy();
		void DisplayView(string viewName);
		void DrawArc(float x1, float y1, float radius, float startAngle, float endAngle, int color);
		void DrawCircle(float x1, float y1, float radius, int color);
		void DrawEntity(int entityNumber);
		void DrawLine(float x1, float y1, float x2, float y2, int color);
		void DrawPoint(float x1, float y1, int color);
		void DrawText(string text, float x1, float y1, int color);
		void ExplodeBlock(int entityNumber, string blockName);
		/// <summary>
		/// Colours are short on AddEntity, AddLayer, AddBlockEntity and ShowPalette but int on the
		/// Draw* calls and InvertEntity; GetACIColor (int to short) and GetRGBColor (short to int)
		/// are the only methods whose signatures go from one to the other.
		/// </summary>
		short GetACIColor(int rGBColor);
		int GetEntity(float x, float y);
		int GetRGBColor(short aCIColor);
		void InvertEntity(int entityNumber, short drawMode, int color);
		void LoadBlock(string dXFFileName, string blockName);
		/// <summary>
		/// ModifyEntity takes the same five transform floats as ReadDXFEntities, after an entity
		/// number and a base point; all are positional floats of one type, so swapping, for
		/// example, scaleX and translationX still compiles.
		/// </summary>
		void ModifyEntity(int entityNumber, float basePointX, float basePointY, float rotationAngle, float scaleX, float scaleY, float translationX, float translationY);
		void NewDrawing();
		void Pan(float x1, float y1, float x2, float y2);
		float PixelXtoCoord(int x);
		float PixelYtoCoord(int y);
		void Plot(short paperSize, short copies);
		/// <summary>
		/// With a ref object parameter the caller must pass an object-typed variable, so a Graphics
		/// or other value has to be stored in an object local first, and the variable may hold
		/// something else after the call.
		/// </summary>
		void PlotPreview(ref object graphicalObject);
		/// <summary>
		/// All five PopupMenu arguments are ref object, so even numeric x and y must be boxed into
		/// object variables, for example object x = 10f, before the call.
		/// </summary>
		void PopupMenu(ref object mENU, ref object flags, ref object x, ref object y, ref object defaultMenu);
		void ReadDXF(string dXFFileName);
		void ReadDXFBlocks(string dXFFileName, string blockName);
		void ReadDXFEntities(string dXFFileName, float rotationAngle, float scaleX, float scaleY, float translationX, float translationY);
		void Refresh();
		void Regen();
		void SaveBMP(string bMPFileName);
		void SaveWMF(string wMFFileName);
		/// <summary>
		/// SetLimits, Pan, ShowRubberBox, ZoomWindow, AddView and AddViewPort take four floats in
		/// the order x1, y1, x2, y2; an argument order of x1, x2, y1, y2 also compiles.
		/// </summary>
		void SetLimits(float x1, float y1, float x2, float y2);
		void ShowBlock(string blockName);
		short ShowPalette(short aCIColor);
		void ShowRubberAlignedDimension(float x1, float y1, float x2, float y2, float dimensionLineLocation);
		void ShowRubberBox(float x1, float y1, float x2, float y2);
		void ShowRubberCircle(float xc, float yc, float x2, float y2, float startAngle, float endAngle);
		void ShowRubberLine(float x1, float y1, float x2, float y2);
		/// <summary>
		/// WriteDXFBlock takes two strings in a row, blockName then dXFFileName, while WriteDXF
		/// starts with the file name; swapping the two strings compiles, and precision and
		/// dXFVersion are short in both.
		/// </summary>
		void WriteDXF(string dXFFileName, bool onlyEntities, short precision, short dXFVersion);
		void WriteDXFBlock(string blockName, string dXFFileName, short precision, short dXFVersion);
		void ZoomExtents();
		void ZoomIn();
		void ZoomLimits();
		void ZoomOut();
		void ZoomPicture();
		void ZoomPrevious();
		void ZoomSpotIn(float x, float y);
		void ZoomSpotOut(float x, float y);
		void ZoomUser();
		void ZoomWindow(float x1, float y1, float x2, float y2);
	}

	/// <summary>Outgoing (event) interface of the DXF reader control.</summary>
	public interface __DXFReader {
		/// <summary>
		/// Every event method takes its arguments by ref, so a sink can assign new values, for
		/// example a different KeyAscii, and a raiser that reads its variables back after the call
		/// sees them.
		/// </summary>
		void MouseDown(ref short Button, ref short Shift, ref float x, ref float y);
		void MouseMove(ref short Button, ref short Shift, ref float x, ref float y);
		void MouseUp(ref short Button, ref short Shift, ref float x, ref float y);
		void Click();
		void DblClick();
		void KeyDown(ref short KeyCode, ref short Shift);
		void KeyPress(ref short KeyAscii);
		void KeyUp(ref short KeyCode, ref short Shift);
		void Error(ref short ErrorNumber, ref string ErrorMsg);
		void RegenStatus(ref int RegenStatus, ref int Percent);
		void PlotStatus(ref int PlotStatus, ref int Percent);
		void WriteStatus(ref int WriteStatus, ref int Percent);
		void ReadStatus(ref int ReadStatus, ref int Percent);
	}

	/// <summary>
	/// These delegates copy the event methods' parameter lists one for one, ref modifiers included,
	/// so a MouseDown handler must declare ref short, ref short, ref float, ref float;
	/// AxDXFREADER2lib declares same-named delegates with a sender-and-argument shape, so a file
	/// importing both namespaces must qualify them.
	/// </summary>
	public delegate void __DXFReader_MouseDownEventHandler(ref short Button, ref short Shift, ref float x, ref float y);
	public delegate void __DXFReader_MouseMoveEventHandler(ref short Button, ref short Shift, ref float x, ref float y);
	public delegate void __DXFReader_MouseUpEventHandler(ref short Button, ref short Shift, ref float x, ref float y);
	/// <summary>
	/// Click and DblClick are the only events with no parameters.
	/// </summary>
	public delegate void __DXFReader_ClickEventHandler();
	public delegate void __DXFReader_DblClickEventHandler();
	public delegate void __DXFReader_KeyDownEventHandler(ref short KeyCode, ref short Shift);
	public delegate void __DXFReader_KeyPressEventHandler(ref short KeyAscii);
	public delegate void __DXFReader_KeyUpEventHandler(ref short KeyCode, ref short Shift);
	public delegate void __DXFReader_ErrorEventHandler(ref short ErrorNumber, ref string ErrorMsg);
	/// <summary>
	/// The four status events pass a status int and an int Percent, both by ref.
	/// </summary>
	public delegate void __DXFReader_RegenStatusEventHandler(ref int RegenStatus, ref int Percent);
	public delegate void __DXFReader_PlotStatusEventHandler(ref int PlotStatus, ref int Percent);
	public delegate void __DXFReader_WriteStatusEventHandler(ref int WriteStatus, ref int Percent);
	public delegate void __DXFReader_ReadStatusEventHandler(ref int ReadStatus, ref int Percent);

	// Object interfaces of the drawing model; the control hands them out, the callers only pass them on.
	public interface DXFReaderAppID {
	}

	/// <summary>
	/// With no members, a value of these interfaces can be held, compared, cast or passed on, but
	/// nothing can be called on it.
	/// </summary>
	public interface DXFReaderBlock {
	}

	public interface DXFReaderBlockRecord {
	}

	public interface DXFReaderClass {
	}

	public interface DXFReaderDimstyle {
	}

	public interface DXFReaderEntity {
	}

	public interface DXFReaderLayer {
	}

	public interface DXFReaderLineType {
	}

	public interface DXFReaderObject {
	}

	public interface DXFReaderStyle {
	}

	public interface DXFReaderUCS {
	}

	public interface DXFReaderView {
	}

	public interface DXFReaderViewport {
	}

	internal sealed partial class __DXFReader_EventProvider {
		// The connection point state that Interop.DXFREADER2lib.cs uses.
		private IConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// IConnectionPoint is the ComTypes connection point interface; its Advise returns an int
		/// cookie that Unadvise takes back to end the connection.
		/// </summary>
		private IConnectionPoint m_ConnectionPoint;
		/// <summary>
		/// ArrayList keeps elements as object, so each element read from it needs a cast, and a
		/// wrong element type only fails at run time.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;
	}
}
