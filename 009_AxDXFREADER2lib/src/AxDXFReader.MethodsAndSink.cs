#pragma warning disable 1591
namespace AxDXFREADER2lib {
    
    
    public partial class AxDXFReader : System.Windows.Forms.AxHost {
        
        /// <summary>
        /// Every public method first checks this.ocx and throws InvalidActiveXStateException when
        /// the control is not yet created or has been torn down. No call reaches the component in
        /// that state.
        /// </summary>
        public virtual void WriteDXFBlock(string blockName, string dXFFileName) {
            // The string passed is the method's own name and MethodInvoke marks the kind of
            // access, so the exception message says which call reached the missing component; each
            // method below repeats this check with its own name.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("WriteDXFBlock", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The defaults are precision 6 and version 14, which are passed as-is to the
            // component.
            this.ocx.WriteDXFBlock(blockName, dXFFileName, 6, 14);
        }
        
        /// <summary>
        /// The full overload hands precision and dXFVersion over unchanged with no range check, so
        /// a value the component does not accept is the component's to reject.
        /// </summary>
        public virtual void WriteDXFBlock(string blockName, string dXFFileName, short precision, short dXFVersion) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("WriteDXFBlock", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.WriteDXFBlock(blockName, dXFFileName, precision, dXFVersion);
        }
        
        /// <summary>
        /// No zoom factor or centre is passed, so how far to zoom is left entirely to the
        /// component; the wrapper only guards and forwards.
        /// </summary>
        public virtual void ZoomIn() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ZoomIn", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ZoomIn();
        }
        
        /// <summary>
        /// The point is handed to the component as two floats with no conversion; a caller holding
        /// a pixel position from a mouse event can get the float form from PixelXtoCoord and
        /// PixelYtoCoord.
        /// </summary>
        public virtual void ZoomSpotIn(float x, float y) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ZoomSpotIn", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ZoomSpotIn(x, y);
        }
        
        /// <summary>
        /// Takes the same two unconverted floats as ZoomSpotIn and forwards them the same way.
        /// </summary>
        public virtual void ZoomSpotOut(float x, float y) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ZoomSpotOut", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ZoomSpotOut(x, y);
        }
        
        /// <summary>
        /// ZoomLimits, ZoomOut, ZoomPicture and ZoomUser take no arguments, so the wrapper has
        /// nothing to check beyond this.ocx.
        /// </summary>
        public virtual void ZoomLimits() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ZoomLimits", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ZoomLimits();
        }
        
        /// <summary>
        /// Forwards with no arguments; the step size is decided by the component.
        /// </summary>
        public virtual void ZoomOut() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ZoomOut", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ZoomOut();
        }
        
        /// <summary>
        /// Nothing is passed, so which picture area is used comes from the component's own state.
        /// </summary>
        public virtual void ZoomPicture() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ZoomPicture", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ZoomPicture();
        }
        
        /// <summary>
        /// Forwards with no arguments, like the other argument-free zoom calls.
        /// </summary>
        public virtual void ZoomUser() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ZoomUser", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ZoomUser();
        }
        
        /// <summary>
        /// The two corners go over in the order given; the wrapper does not sort them, so a window
        /// passed as (10,10) to (0,0) reaches the component exactly like that.
        /// </summary>
        public virtual void ZoomWindow(float x1, float y1, float x2, float y2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ZoomWindow", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ZoomWindow(x1, y1, x2, y2);
        }
        
        /// <summary>
        /// The view name is passed as given; a name that was never created through AddView is the
        /// component's to handle.
        /// </summary>
        public virtual void DisplayView(string viewName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DisplayView", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DisplayView(viewName);
        }
        
        /// <summary>
        /// Forwards with no arguments; the extents are worked out by the component.
        /// </summary>
        public virtual void ZoomExtents() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ZoomExtents", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ZoomExtents();
        }
        
        /// <summary>
        /// ZoomPrevious relies on a history held by the component, which this wrapper neither keeps
        /// nor checks.
        /// </summary>
        public virtual void ZoomPrevious() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ZoomPrevious", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ZoomPrevious();
        }
        
        /// <summary>
        /// The four floats follow the same corner layout as ZoomWindow; the wrapper keeps no state
        /// between successive rubber-box calls.
        /// </summary>
        public virtual void ShowRubberBox(float x1, float y1, float x2, float y2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowRubberBox", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ShowRubberBox(x1, y1, x2, y2);
        }
        
        /// <summary>
        /// Same four-float layout as ShowRubberBox, forwarded unchanged.
        /// </summary>
        public virtual void ShowRubberLine(float x1, float y1, float x2, float y2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowRubberLine", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ShowRubberLine(x1, y1, x2, y2);
        }
        
        /// <summary>
        /// The fifth float goes in the same position it takes in AddAlignedDimension, after the two
        /// endpoints.
        /// </summary>
        public virtual void ShowRubberAlignedDimension(float x1, float y1, float x2, float y2, float dimensionLineLocation) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowRubberAlignedDimension", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ShowRubberAlignedDimension(x1, y1, x2, y2, dimensionLineLocation);
        }
        
        public virtual void ShowRubberCircle(float xc, float yc, float x2, float y2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowRubberCircle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Start and end angles of 0 and 0 are passed, the same as calling the six-argument
            // overload with both angles zero.
            this.ocx.ShowRubberCircle(xc, yc, x2, y2, 0, 0);
        }
        
        /// <summary>
        /// Both angles go through with no unit conversion or range check, so the caller must supply
        /// them in whatever unit the component expects.
        /// </summary>
        public virtual void ShowRubberCircle(float xc, float yc, float x2, float y2, float startAngle, float endAngle) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowRubberCircle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ShowRubberCircle(xc, yc, x2, y2, startAngle, endAngle);
        }
        
        public virtual void AddLineType(string lineTypeName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddLineType", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Passes 0 as the element count.
            this.ocx.AddLineType(lineTypeName, 0);
        }
        
        /// <summary>
        /// elementsNumber is a short, so counts above 32767 cannot be passed without overflowing
        /// the cast.
        /// </summary>
        public virtual void AddLineType(string lineTypeName, short elementsNumber) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddLineType", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddLineType(lineTypeName, elementsNumber);
        }
        
        /// <summary>
        /// Takes no arguments; how the new object is identified afterwards is decided by the
        /// component.
        /// </summary>
        public virtual void AddObject() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddObject", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddObject();
        }
        
        /// <summary>
        /// entityNumber is an int, the same type GetEntity returns, so a number found by a point
        /// lookup can be passed straight in.
        /// </summary>
        public virtual void DrawEntity(int entityNumber) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawEntity", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DrawEntity(entityNumber);
        }
        
        /// <summary>
        /// The record name is forwarded unchanged; the wrapper does not look for an existing entry
        /// with the same name.
        /// </summary>
        public virtual void AddClass(string recordName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddClass", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddClass(recordName);
        }
        
        /// <summary>
        /// Only the style name is passed; duplicates are not checked here.
        /// </summary>
        public virtual void AddDimStyle(string dimStyleName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddDimStyle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddDimStyle(dimStyleName);
        }
        
        /// <summary>
        /// Forwards the name unchanged, like AddClass and AddDimStyle.
        /// </summary>
        public virtual void AddUCS(string uCSName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddUCS", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddUCS(uCSName);
        }
        
        public virtual void AddStyle(string styleName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddStyle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This overload calls through reflection rather than through this.ocx directly,
            // passing an empty font name. Any exception the component throws reaches the caller
            // wrapped in a TargetInvocationException, not raised bare as in the two-argument
            // overload.
            object[] paramsArray = new object[] {
                    styleName,
                    ""};
            // The type is the interface held in this.ocx, so GetMethod finds that interface's
            // AddStyle; because only a name is given, GetMethod throws AmbiguousMatchException if
            // the interface declares more than one method of that name.
            System.Type targetType = typeof(DXFREADER2lib._DXFReader);
            string methodName = "AddStyle";
            // The lookup runs on every call, since the MethodInfo is not kept in a field.
            System.Reflection.MethodInfo methodInfo = targetType.GetMethod(methodName);
            ((System.Reflection.MethodInfo)(methodInfo)).Invoke(((object)(this.ocx)), paramsArray);
        }
        
        public virtual void AddStyle(string styleName, string fontName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddStyle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddStyle(styleName, fontName);
        }
        
        public virtual void ModifyEntity(int entityNumber) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ModifyEntity", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // These values form an identity transform: base point (0,0), rotation 0, scale 1 on
            // both axes and no translation. A point (3,4) therefore maps to (3,4).
            this.ocx.ModifyEntity(entityNumber, 0, 0, 0, 1, 1, 0, 0);
        }
        
        /// <summary>
        /// No argument is validated: zero or negative scales and any rotation value reach the
        /// component as given.
        /// </summary>
        public virtual void ModifyEntity(int entityNumber, float basePointX, float basePointY, float rotationAngle, float scaleX, float scaleY, float translationX, float translationY) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ModifyEntity", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ModifyEntity(entityNumber, basePointX, basePointY, rotationAngle, scaleX, scaleY, translationX, translationY);
        }
        
        public virtual void ReadDXFBlocks(string dXFFileName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ReadDXFBlocks", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // An empty block name is passed as the second argument. The call goes through
            // reflection, so a failure inside the component surfaces as a
            // TargetInvocationException.
            object[] paramsArray = new object[] {
                    dXFFileName,
                    ""};
            System.Type targetType = typeof(DXFREADER2lib._DXFReader);
            string methodName = "ReadDXFBlocks";
            System.Reflection.MethodInfo methodInfo = targetType.GetMethod(methodName);
            ((System.Reflection.MethodInfo)(methodInfo)).Invoke(((object)(this.ocx)), paramsArray);
        }
        
        /// <summary>
        /// Both strings are forwarded as given; an empty blockName here is the same call the
        /// one-argument overload makes, but a component error arrives unwrapped.
        /// </summary>
        public virtual void ReadDXFBlocks(string dXFFileName, string blockName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ReadDXFBlocks", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ReadDXFBlocks(dXFFileName, blockName);
        }
        
        public virtual void LoadBlock(string dXFFileName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LoadBlock", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This works like ReadDXFBlocks: an empty block name is passed, and the call goes
            // through reflection, so component errors come back wrapped in a
            // TargetInvocationException.
            object[] paramsArray = new object[] {
                    dXFFileName,
                    ""};
            System.Type targetType = typeof(DXFREADER2lib._DXFReader);
            string methodName = "LoadBlock";
            System.Reflection.MethodInfo methodInfo = targetType.GetMethod(methodName);
            ((System.Reflection.MethodInfo)(methodInfo)).Invoke(((object)(this.ocx)), paramsArray);
        }
        
        /// <summary>
        /// Calling this with an empty blockName makes the same call as the one-argument overload,
        /// minus the reflection wrapping of exceptions.
        /// </summary>
        public virtual void LoadBlock(string dXFFileName, string blockName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LoadBlock", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.LoadBlock(dXFFileName, blockName);
        }
        
        public virtual void ExplodeBlock() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ExplodeBlock", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Entity number 0 and an empty block name are passed. The boxed 0 is an int, which
            // matches the int entityNumber in the two-argument overload.
            object[] paramsArray = new object[] {
                    0,
                    ""};
            System.Type targetType = typeof(DXFREADER2lib._DXFReader);
            string methodName = "ExplodeBlock";
            System.Reflection.MethodInfo methodInfo = targetType.GetMethod(methodName);
            ((System.Reflection.MethodInfo)(methodInfo)).Invoke(((object)(this.ocx)), paramsArray);
        }
        
        /// <summary>
        /// Passing 0 and an empty name here makes the same call as the one-argument overload, but
        /// through the direct interface call.
        /// </summary>
        public virtual void ExplodeBlock(int entityNumber, string blockName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ExplodeBlock", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ExplodeBlock(entityNumber, blockName);
        }
        
        public virtual void InvertEntity(int entityNumber) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("InvertEntity", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The defaults are draw mode 14 and color 0.
            this.ocx.InvertEntity(entityNumber, 14, 0);
        }
        
        /// <summary>
        /// color here is an int, the type GetRGBColor returns, whereas AddEntity, AddBlockEntity
        /// and AddLayer take a short, the type GetACIColor returns; those two methods convert
        /// between the forms.
        /// </summary>
        public virtual void InvertEntity(int entityNumber, short drawMode, int color) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("InvertEntity", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.InvertEntity(entityNumber, drawMode, color);
        }
        
        /// <summary>
        /// Only the block name is forwarded; the wrapper does not track which blocks exist.
        /// </summary>
        public virtual void AddBlock(string blockName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddBlock", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddBlock(blockName);
        }
        
        public virtual void AddBlockEntity(string blockName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddBlockEntity", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The color is boxed explicitly as short because reflection does not widen or narrow
            // boxed values. A plain int 0 would fail argument conversion on a short parameter.
            object[] paramsArray = new object[] {
                    blockName,
                    "",
                    ((short)(0))};
            System.Type targetType = typeof(DXFREADER2lib._DXFReader);
            string methodName = "AddBlockEntity";
            System.Reflection.MethodInfo methodInfo = targetType.GetMethod(methodName);
            ((System.Reflection.MethodInfo)(methodInfo)).Invoke(((object)(this.ocx)), paramsArray);
        }
        
        /// <summary>
        /// Direct call: layerName and color reach the component already typed, so the boxing rule
        /// of the one-argument overload does not apply here.
        /// </summary>
        public virtual void AddBlockEntity(string blockName, string layerName, short color) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddBlockEntity", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddBlockEntity(blockName, layerName, color);
        }
        
        public virtual void AddView(string viewName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddView", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // A zero rectangle, from (0,0) to (0,0), is passed as the view's corners.
            this.ocx.AddView(viewName, 0, 0, 0, 0);
        }
        
        /// <summary>
        /// The corners are forwarded unsorted; the one-argument overload makes this call with all
        /// four set to zero.
        /// </summary>
        public virtual void AddView(string viewName, float x1, float y1, float x2, float y2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddView", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddView(viewName, x1, y1, x2, y2);
        }
        
        public virtual void AddViewPort(string viewPortName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddViewPort", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // A zero rectangle, from (0,0) to (0,0), is passed as the viewport's corners.
            this.ocx.AddViewPort(viewPortName, 0, 0, 0, 0);
        }
        
        /// <summary>
        /// Same pattern as AddView: the name and four unsorted floats go through unchanged.
        /// </summary>
        public virtual void AddViewPort(string viewPortName, float x1, float y1, float x2, float y2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddViewPort", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddViewPort(viewPortName, x1, y1, x2, y2);
        }
        
        /// <summary>
        /// Forwards with no arguments; what is copied and where it goes is decided by the
        /// component.
        /// </summary>
        public virtual void Copy() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Copy", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Copy();
        }
        
        /// <summary>
        /// Takes a short color number and returns an int, the reverse of GetACIColor's types; the
        /// result is returned as the component gave it.
        /// </summary>
        public virtual int GetRGBColor(short aCIColor) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetRGBColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetRGBColor(aCIColor);
            return retVal;
        }
        
        /// <summary>
        /// Takes the int form and returns the short form; the wrapper keeps no color table of its
        /// own, so every lookup goes to the component.
        /// </summary>
        public virtual short GetACIColor(int rGBColor) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetACIColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            short retVal = this.ocx.GetACIColor(rGBColor);
            return retVal;
        }
        
        /// <summary>
        /// Returns the int entity number the component finds at the float point; that number fits
        /// DrawEntity, ModifyEntity, InvertEntity and AddVertex, which take the same int type.
        /// </summary>
        public virtual int GetEntity(float x, float y) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetEntity", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetEntity(x, y);
            return retVal;
        }
        
        /// <summary>
        /// NewDrawing and Clear are separate component calls; this wrapper does not run one as part
        /// of the other.
        /// </summary>
        public virtual void NewDrawing() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("NewDrawing", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.NewDrawing();
        }
        
        /// <summary>
        /// Two points go over as four floats in the given order, with the same layout as
        /// ZoomWindow.
        /// </summary>
        public virtual void Pan(float x1, float y1, float x2, float y2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Pan", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Pan(x1, y1, x2, y2);
        }
        
        /// <summary>
        /// graphicalObject goes by ref in a direct call, so a value the component writes back
        /// reaches the caller, unlike the short PopupMenu overload, where only the first array slot
        /// is copied back.
        /// </summary>
        public virtual void PlotPreview(ref object graphicalObject) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotPreview", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.PlotPreview(ref graphicalObject);
        }
        
        public virtual void ReadDXFEntities(string dXFFileName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ReadDXFEntities", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This is the same identity transform as ModifyEntity: rotation 0, scale 1 on both
            // axes and zero translation.
            this.ocx.ReadDXFEntities(dXFFileName, 0, 1, 1, 0, 0);
        }
        
        /// <summary>
        /// The five transform values go through unchanged; unlike ModifyEntity there is no base
        /// point argument, so rotation and scale apply about whatever origin the component uses.
        /// </summary>
        public virtual void ReadDXFEntities(string dXFFileName, float rotationAngle, float scaleX, float scaleY, float translationX, float translationY) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ReadDXFEntities", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ReadDXFEntities(dXFFileName, rotationAngle, scaleX, scaleY, translationX, translationY);
        }
        
        public virtual void AddEntity() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddEntity", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // An empty layer name and color 0 are passed. The explicit short cast is required for
            // the same reason as in AddBlockEntity.
            object[] paramsArray = new object[] {
                    "",
                    ((short)(0))};
            System.Type targetType = typeof(DXFREADER2lib._DXFReader);
            string methodName = "AddEntity";
            System.Reflection.MethodInfo methodInfo = targetType.GetMethod(methodName);
            ((System.Reflection.MethodInfo)(methodInfo)).Invoke(((object)(this.ocx)), paramsArray);
        }
        
        /// <summary>
        /// layerName and color go through a direct call, so component errors arrive unwrapped,
        /// unlike in the argument-free overload.
        /// </summary>
        public virtual void AddEntity(string layerName, short color) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddEntity", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddEntity(layerName, color);
        }
        
        public virtual void AddAlignedDimension(float x1, float y1, float x2, float y2, float dimensionLineLocation) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddAlignedDimension", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The 0F fills the dimensionValue ref slot. It is a float, matching the float ref
            // parameter. Any value the component writes back into this slot is discarded because
            // nothing reads paramsArray afterwards. The empty layer name and short color 0 follow
            // the other defaulted overloads.
            object[] paramsArray = new object[] {
                    x1,
                    y1,
                    x2,
                    y2,
                    dimensionLineLocation,
                    0F,
                    "",
                    ((short)(0))};
            // The method found here must take eight parameters in this order, since Invoke throws
            // TargetParameterCountException on a count mismatch and ArgumentException when a boxed
            // value does not match its parameter type.
            System.Type targetType = typeof(DXFREADER2lib._DXFReader);
            string methodName = "AddAlignedDimension";
            System.Reflection.MethodInfo methodInfo = targetType.GetMethod(methodName);
            ((System.Reflection.MethodInfo)(methodInfo)).Invoke(((object)(this.ocx)), paramsArray);
        }
        
        /// <summary>
        /// dimensionValue is passed by ref so the component can return a value through it to the
        /// caller.
        /// </summary>
        public virtual void AddAlignedDimension(float x1, float y1, float x2, float y2, float dimensionLineLocation, ref float dimensionValue, string layerName, short color) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddAlignedDimension", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddAlignedDimension(x1, y1, x2, y2, dimensionLineLocation, ref dimensionValue, layerName, color);
        }
        
        public virtual void AddVertex(int entityNumber) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddVertex", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // An empty block name is passed with the entity number. The int boxing matches the int
            // parameter type.
            object[] paramsArray = new object[] {
                    entityNumber,
                    ""};
            System.Type targetType = typeof(DXFREADER2lib._DXFReader);
            string methodName = "AddVertex";
            System.Reflection.MethodInfo methodInfo = targetType.GetMethod(methodName);
            ((System.Reflection.MethodInfo)(methodInfo)).Invoke(((object)(this.ocx)), paramsArray);
        }
        
        /// <summary>
        /// Direct call; an empty blockName reproduces the one-argument overload's call without
        /// reflection.
        /// </summary>
        public virtual void AddVertex(int entityNumber, string blockName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddVertex", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddVertex(entityNumber, blockName);
        }
        
        public virtual void AddLayer(string layerName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddLayer", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Layer color defaults to 7, boxed as short to match the layerColor parameter, and the
            // line type defaults to empty.
            object[] paramsArray = new object[] {
                    layerName,
                    ((short)(7)),
                    ""};
            System.Type targetType = typeof(DXFREADER2lib._DXFReader);
            string methodName = "AddLayer";
            System.Reflection.MethodInfo methodInfo = targetType.GetMethod(methodName);
            ((System.Reflection.MethodInfo)(methodInfo)).Invoke(((object)(this.ocx)), paramsArray);
        }
        
        /// <summary>
        /// layerColor is a short, matching the boxed (short)7 that the one-argument overload
        /// passes.
        /// </summary>
        public virtual void AddLayer(string layerName, short layerColor, string lineType) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddLayer", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddLayer(layerName, layerColor, lineType);
        }
        
        /// <summary>
        /// Converts one axis only; CoordYtoPixel handles y, so a full point needs both calls, and
        /// the int pixel comes back as the component gave it.
        /// </summary>
        public virtual int CoordXtoPixel(float x) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CoordXtoPixel", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.CoordXtoPixel(x);
            return retVal;
        }
        
        public virtual float PixelXtoCoord(int x) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PixelXtoCoord", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The component's return value is cast to float, so precision beyond float is lost. A
            // value like 123456.789 comes back as about 123456.8.
            float retVal = ((float)(this.ocx.PixelXtoCoord(x)));
            return retVal;
        }
        
        /// <summary>
        /// Y counterpart of CoordXtoPixel, with the same float-in, int-out types.
        /// </summary>
        public virtual int CoordYtoPixel(float y) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CoordYtoPixel", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.CoordYtoPixel(y);
            return retVal;
        }
        
        public virtual float PixelYtoCoord(int y) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PixelYtoCoord", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The same float narrowing applies here as in PixelXtoCoord.
            float retVal = ((float)(this.ocx.PixelYtoCoord(y)));
            return retVal;
        }
        
        public virtual void Plot() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Plot", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The defaults are paper size 0 and one copy.
            this.ocx.Plot(0, 1);
        }
        
        /// <summary>
        /// Both arguments are shorts forwarded unchanged; a copies value of 0 or below is not
        /// rejected here.
        /// </summary>
        public virtual void Plot(short paperSize, short copies) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Plot", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Plot(paperSize, copies);
        }
        
        public virtual void ReadDXF() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ReadDXF", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // An empty file name is passed. What the component does with it is up to the
            // component; this wrapper adds no check.
            object[] paramsArray = new object[] {
                    ""};
            // As with the other reflection overloads, Invoke wraps any component error in a
            // TargetInvocationException, so a caller that catches component errors must look at
            // InnerException.
            System.Type targetType = typeof(DXFREADER2lib._DXFReader);
            string methodName = "ReadDXF";
            System.Reflection.MethodInfo methodInfo = targetType.GetMethod(methodName);
            ((System.Reflection.MethodInfo)(methodInfo)).Invoke(((object)(this.ocx)), paramsArray);
        }
        
        /// <summary>
        /// The file name goes straight to the component; the wrapper neither checks that the file
        /// exists nor trims the path.
        /// </summary>
        public virtual void ReadDXF(string dXFFileName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ReadDXF", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ReadDXF(dXFFileName);
        }
        
        /// <summary>
        /// Declared virtual without override, so this method hides Control.Refresh: a call through
        /// a Control or AxHost reference runs the base Refresh, and only a call through this type
        /// reaches the component.
        /// </summary>
        public virtual void Refresh() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Refresh", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Refresh();
        }
        
        /// <summary>
        /// Takes no arguments; the wrapper holds no drawing state of its own to reset along with
        /// the component.
        /// </summary>
        public virtual void Clear() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Clear", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Clear();
        }
        
        public virtual void PopupMenu(ref object mENU) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PopupMenu", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Missing.Value fills the four trailing ref parameters so the component treats them as
            // not supplied. Passing the array through reflection lets these be left out, which a
            // direct call with ref arguments would not allow.
            object[] paramsArray = new object[] {
                    mENU,
                    System.Reflection.Missing.Value,
                    System.Reflection.Missing.Value,
                    System.Reflection.Missing.Value,
                    System.Reflection.Missing.Value};
            System.Type targetType = typeof(DXFREADER2lib._DXFReader);
            string methodName = "PopupMenu";
            System.Reflection.MethodInfo methodInfo = targetType.GetMethod(methodName);
            ((System.Reflection.MethodInfo)(methodInfo)).Invoke(((object)(this.ocx)), paramsArray);
            // The callee may have written a new value into the first slot of the array, so it is
            // copied back to honour the ref contract of mENU. The four Missing.Value entries are
            // not copied back, which means the caller never sees output through them.
            mENU = ((object)(paramsArray[0]));
        }
        
        /// <summary>
        /// All five arguments are passed by ref directly, so any values the component writes back
        /// reach the caller.
        /// </summary>
        public virtual void PopupMenu(ref object mENU, ref object flags, ref object x, ref object y, ref object defaultMenu) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PopupMenu", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.PopupMenu(ref mENU, ref flags, ref x, ref y, ref defaultMenu);
        }
        
        /// <summary>
        /// The path goes through unchecked; what happens with an existing file at that path is the
        /// component's to decide.
        /// </summary>
        public virtual void SaveBMP(string bMPFileName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SaveBMP", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SaveBMP(bMPFileName);
        }
        
        /// <summary>
        /// Same pattern as SaveBMP, with the path forwarded unchecked.
        /// </summary>
        public virtual void SaveWMF(string wMFFileName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SaveWMF", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SaveWMF(wMFFileName);
        }
        
        /// <summary>
        /// CreateSink and AttachInterfaces both run inside AxHost's own setup sequence. CreateSink
        /// needs this.ocx to hold the interface that AttachInterfaces assigned.
        /// </summary>
        protected override void CreateSink() {
			// Create the Event Binder for this control and hook up the connection point.
            try {
                // The multicaster is built around this control and must exist before the cookie,
                // because the cookie registers it with the component's connection point for the
                // __DXFReader event interface.
                this.eventMulticaster = new AxDXFReaderEventMulticaster(this);
                // If this line throws, eventMulticaster is already set but cookie stays null; the
                // empty catch swallows the error, so the control still works but no component
                // events reach the handlers.
                this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(DXFREADER2lib.__DXFReader));
            }
            catch (System.Exception ) {
            }
        }
        
        /// <summary>
        /// If CreateSink failed, this.cookie is null and the resulting NullReferenceException is
        /// swallowed by the catch. Teardown therefore never throws from here.
        /// </summary>
        protected override void DetachSink() {
            try {
                // Disconnect unregisters the sink from the component's connection point; the
                // cookie field is not cleared here.
                this.cookie.Disconnect();
            }
            catch (System.Exception ) {
            }
        }
        
        /// <summary>
        /// If the cast fails, the exception is swallowed and this.ocx stays null. Every public
        /// method then throws InvalidActiveXStateException instead of a cast error.
        /// </summary>
        protected override void AttachInterfaces() {
            try {
                // GetOcx returns the hosted component object, and this cast to the _DXFReader
                // interface is what every public method above relies on through this.ocx.
                this.ocx = ((DXFREADER2lib._DXFReader)(this.GetOcx()));
            }
            catch (System.Exception ) {
            }
        }
        
        /// <summary>
        /// The handler field is copied to nothing before the check. If it were unsubscribed on
        /// another thread between the check and the call, the call would throw. The remaining Raise
        /// methods follow the same pattern.
        /// </summary>
        internal void RaiseOnMouseDownEvent(object sender, __DXFReader_MouseDownEvent e) {
            if ((this.mouseDownEvent != null)) {
                this.mouseDownEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Same check-then-invoke pattern; when nobody has subscribed, the event is dropped without
        /// error.
        /// </summary>
        internal void RaiseOnMouseMoveEvent(object sender, __DXFReader_MouseMoveEvent e) {
            if ((this.mouseMoveEvent != null)) {
                this.mouseMoveEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Forwards the component's mouse-up arguments unchanged.
        /// </summary>
        internal void RaiseOnMouseUpEvent(object sender, __DXFReader_MouseUpEvent e) {
            if ((this.mouseUpEvent != null)) {
                this.mouseUpEvent(sender, e);
            }
        }
        
        /// <summary>
        /// This uses plain EventArgs because the component passes no data with this event.
        /// </summary>
        internal void RaiseOnClickEvent(object sender, System.EventArgs e) {
            if ((this.clickEvent != null)) {
                this.clickEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Unlike most Raise methods, this name has no Event suffix; it still forwards plain
        /// EventArgs to dblClickEvent.
        /// </summary>
        internal void RaiseOnDblClick(object sender, System.EventArgs e) {
            if ((this.dblClickEvent != null)) {
                this.dblClickEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Key events pass the component's own argument types straight through, with no mapping to
        /// the Windows Forms key event types.
        /// </summary>
        internal void RaiseOnKeyDownEvent(object sender, __DXFReader_KeyDownEvent e) {
            if ((this.keyDownEvent != null)) {
                this.keyDownEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Same pass-through of the component's argument type as the key-down event.
        /// </summary>
        internal void RaiseOnKeyPressEvent(object sender, __DXFReader_KeyPressEvent e) {
            if ((this.keyPressEvent != null)) {
                this.keyPressEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Forwards the key-up arguments unchanged, with the same null check.
        /// </summary>
        internal void RaiseOnKeyUpEvent(object sender, __DXFReader_KeyUpEvent e) {
            if ((this.keyUpEvent != null)) {
                this.keyUpEvent(sender, e);
            }
        }
        
        /// <summary>
        /// The event arguments come from the component and are forwarded unchanged to the
        /// subscriber.
        /// </summary>
        internal void RaiseOnError(object sender, __DXFReader_ErrorEvent e) {
            if ((this.errorEvent != null)) {
                this.errorEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Forwards the component's regen-status arguments unchanged to regenStatusEvent, with the
        /// same null check as the other Raise methods.
        /// </summary>
        internal void RaiseOnRegenStatus(object sender, __DXFReader_RegenStatusEvent e) {
            if ((this.regenStatusEvent != null)) {
                this.regenStatusEvent(sender, e);
            }
        }
    }
}
#pragma warning restore 1591
