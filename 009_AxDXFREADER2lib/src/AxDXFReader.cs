/*
 * Wraps a COM drawing control in a Windows Forms AxHost so .NET code can read and set its
 * settings, draw lines, circles, arcs, points and text, regenerate the view, show a block or
 * palette, and write a DXF file. Every property accessor and method first checks the wrapped ocx
 * object and throws InvalidActiveXStateException while it is null, so none of them works before
 * the control has been created and attached. After that check, each one forwards its arguments
 * unchanged to the ocx member of the same name. Overloads without a color argument send 0 in its
 * place. The event accessors only maintain multicast delegate lists in private fields, and nothing
 * in these members invokes them.
 */
namespace AxDXFREADER2lib {
    using System;
    using System.ComponentModel;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    
    
    public partial class AxDXFReader : System.Windows.Forms.AxHost {

        #region Properties
        /// <summary>
        /// Browsable(false) hides the property from the property grid, and
        /// DesignerSerializationVisibility.Hidden keeps the Forms designer from writing its value
        /// into form code. As a result, the value is never fixed at design time and always comes
        /// from the live control. DispId is the dispatch id the COM call is bound to, so it must
        /// stay paired with this property.
        /// </summary>
        [System.ComponentModel.BrowsableAttribute(false)]
        [System.Runtime.InteropServices.DispIdAttribute(1073938876)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short CEPSNTYPE {
            // Nothing is cached in the wrapper: each read is a fresh call into the control, so two
            // reads return different values if the control changed the setting in between.
            get {
                // A null ocx means there is no live control to talk to. The exception carries the
                // property name and the PropertyGet kind, so the message identifies which access
                // failed.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CEPSNTYPE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CEPSNTYPE;
            }
            set {
                // The setter uses the same guard but reports the PropertySet kind, so a failed
                // write is distinguishable from a failed read of the same property.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CEPSNTYPE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // No range check happens here, so any short value, negative ones included, reaches
                // the control exactly as assigned.
                this.ocx.CEPSNTYPE = value;
            }
        }
        
        /// <summary>
        /// Same guard-then-forward shape as CEPSNTYPE. Callers holding an int must cast to short
        /// first, and an unchecked cast wraps: (short)40000 arrives as -25536, because 40000 -
        /// 65536 = -25536.
        /// </summary>
        [System.ComponentModel.BrowsableAttribute(false)]
        [System.Runtime.InteropServices.DispIdAttribute(1073938877)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMADEC {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMADEC", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMADEC;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMADEC", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMADEC = value;
            }
        }
        
        /// <summary>
        /// This is the only float-typed property. A double from calling code must be cast, which
        /// rounds it to single precision, so 0.1 is stored and read back as about
        /// 0.100000001490116.
        /// </summary>
        [System.ComponentModel.BrowsableAttribute(false)]
        [System.Runtime.InteropServices.DispIdAttribute(1073938878)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual float DIMALTRND {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALTRND", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMALTRND;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALTRND", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The float is forwarded as is, so NaN or infinity reaches the control unfiltered.
                this.ocx.DIMALTRND = value;
            }
        }
        
        /// <summary>
        /// Like every short property here, a read made just after a write returns whatever the
        /// control holds. Nothing in the wrapper guarantees that the control kept the assigned
        /// value.
        /// </summary>
        [System.ComponentModel.BrowsableAttribute(false)]
        [System.Runtime.InteropServices.DispIdAttribute(1073938879)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMASSOC {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMASSOC", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMASSOC;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMASSOC", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMASSOC = value;
            }
        }
        
        [System.ComponentModel.BrowsableAttribute(false)]
        [System.Runtime.InteropServices.DispIdAttribute(1073938880)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMATFIT {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMATFIT", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMATFIT;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMATFIT", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMATFIT = value;
            }
        }
        
        [System.ComponentModel.BrowsableAttribute(false)]
        [System.Runtime.InteropServices.DispIdAttribute(1073938881)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMAZIN {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMAZIN", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMAZIN;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMAZIN", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMAZIN = value;
            }
        }
        
        [System.ComponentModel.BrowsableAttribute(false)]
        [System.Runtime.InteropServices.DispIdAttribute(1073938882)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMDSEP {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMDSEP", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMDSEP;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMDSEP", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMDSEP = value;
            }
        }
        
        /// <summary>
        /// DIMFAC is a short, not a float, so fractional values cannot be assigned through this
        /// wrapper; a value such as 1.5 must be cast to short first, which truncates it to 1.
        /// </summary>
        [System.ComponentModel.BrowsableAttribute(false)]
        [System.Runtime.InteropServices.DispIdAttribute(1073938883)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMFAC {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMFAC", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMFAC;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMFAC", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMFAC = value;
            }
        }
        
        /// <summary>
        /// This is the only string-typed property. The string is handed straight to the COM call
        /// with no null or empty check, so whatever the control does with those values applies.
        /// </summary>
        [System.ComponentModel.BrowsableAttribute(false)]
        [System.Runtime.InteropServices.DispIdAttribute(1073938884)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual string DIMLDRBLK {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMLDRBLK", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Compare the returned text with string equality rather than reference identity,
                // since each get is a separate call into the control.
                return this.ocx.DIMLDRBLK;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMLDRBLK", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMLDRBLK = value;
            }
        }
        
        [System.ComponentModel.BrowsableAttribute(false)]
        [System.Runtime.InteropServices.DispIdAttribute(1073938885)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMLUNIT {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMLUNIT", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMLUNIT;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMLUNIT", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMLUNIT = value;
            }
        }
        
        [System.ComponentModel.BrowsableAttribute(false)]
        [System.Runtime.InteropServices.DispIdAttribute(1073938886)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMLWD {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMLWD", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMLWD;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMLWD", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMLWD = value;
            }
        }
        
        [System.ComponentModel.BrowsableAttribute(false)]
        [System.Runtime.InteropServices.DispIdAttribute(1073938887)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMLWE {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMLWE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMLWE;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMLWE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMLWE = value;
            }
        }
        
        [System.ComponentModel.BrowsableAttribute(false)]
        [System.Runtime.InteropServices.DispIdAttribute(1073938888)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMTMOVE {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMTMOVE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMTMOVE;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMTMOVE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMTMOVE = value;
            }
        }
        
        /// <summary>
        /// DIMTZIN is the last of the twelve short properties. Every one uses the same two guards,
        /// so a new property added here should copy the same check-then-forward shape with its own
        /// name in both exception messages.
        /// </summary>
        [System.ComponentModel.BrowsableAttribute(false)]
        [System.Runtime.InteropServices.DispIdAttribute(1073938889)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMTZIN {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMTZIN", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMTZIN;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMTZIN", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMTZIN = value;
            }
        }
        #endregion
        #region Events
        /// <summary>
        /// Delegate.Combine with a null field returns the added handler itself, so the first
        /// subscription just stores it. Later subscriptions build a multicast list that runs in the
        /// order the handlers were added.
        /// </summary>
        public event __DXFReader_MouseDownEventHandler MouseDownEvent {
            add {
                this.mouseDownEvent = ((__DXFReader_MouseDownEventHandler)(System.Delegate.Combine(this.mouseDownEvent, value)));
            }
            remove {
                // Delegate.Remove takes out the last matching occurrence. Removing a handler that
                // was never added leaves the list unchanged, and removing the only remaining
                // handler sets the field back to null. Any code raising the event therefore has to
                // test for null first.
                this.mouseDownEvent = ((__DXFReader_MouseDownEventHandler)(System.Delegate.Remove(this.mouseDownEvent, value)));
            }
        }
        
        /// <summary>
        /// Adding the same handler twice stores it twice, so one mouse-move would call it twice. It
        /// then takes two removes before it stops firing.
        /// </summary>
        public event __DXFReader_MouseMoveEventHandler MouseMoveEvent {
            add {
                this.mouseMoveEvent = ((__DXFReader_MouseMoveEventHandler)(System.Delegate.Combine(this.mouseMoveEvent, value)));
            }
            remove {
                this.mouseMoveEvent = ((__DXFReader_MouseMoveEventHandler)(System.Delegate.Remove(this.mouseMoveEvent, value)));
            }
        }
        
        /// <summary>
        /// Each event has its own backing field. Subscribing to MouseUpEvent never changes the
        /// handlers that MouseDownEvent or MouseMoveEvent will call.
        /// </summary>
        public event __DXFReader_MouseUpEventHandler MouseUpEvent {
            add {
                this.mouseUpEvent = ((__DXFReader_MouseUpEventHandler)(System.Delegate.Combine(this.mouseUpEvent, value)));
            }
            remove {
                this.mouseUpEvent = ((__DXFReader_MouseUpEventHandler)(System.Delegate.Remove(this.mouseUpEvent, value)));
            }
        }
        
        /// <summary>
        /// Uses the plain System.EventHandler signature rather than a custom delegate type, so any
        /// (object, EventArgs) method can subscribe.
        /// </summary>
        public event System.EventHandler ClickEvent {
            add {
                this.clickEvent = ((System.EventHandler)(System.Delegate.Combine(this.clickEvent, value)));
            }
            remove {
                this.clickEvent = ((System.EventHandler)(System.Delegate.Remove(this.clickEvent, value)));
            }
        }
        
        /// <summary>
        /// Shares the System.EventHandler signature with ClickEvent but keeps a separate field, so
        /// a handler added here is not called on a single click.
        /// </summary>
        public event System.EventHandler DblClick {
            add {
                this.dblClickEvent = ((System.EventHandler)(System.Delegate.Combine(this.dblClickEvent, value)));
            }
            remove {
                this.dblClickEvent = ((System.EventHandler)(System.Delegate.Remove(this.dblClickEvent, value)));
            }
        }
        
        /// <summary>
        /// The three keyboard events each keep a distinct delegate type and field, so a handler
        /// written for KeyDownEvent cannot be attached to KeyPressEvent without matching that
        /// event's signature.
        /// </summary>
        public event __DXFReader_KeyDownEventHandler KeyDownEvent {
            add {
                this.keyDownEvent = ((__DXFReader_KeyDownEventHandler)(System.Delegate.Combine(this.keyDownEvent, value)));
            }
            remove {
                this.keyDownEvent = ((__DXFReader_KeyDownEventHandler)(System.Delegate.Remove(this.keyDownEvent, value)));
            }
        }
        
        public event __DXFReader_KeyPressEventHandler KeyPressEvent {
            add {
                this.keyPressEvent = ((__DXFReader_KeyPressEventHandler)(System.Delegate.Combine(this.keyPressEvent, value)));
            }
            remove {
                this.keyPressEvent = ((__DXFReader_KeyPressEventHandler)(System.Delegate.Remove(this.keyPressEvent, value)));
            }
        }
        
        public event __DXFReader_KeyUpEventHandler KeyUpEvent {
            add {
                this.keyUpEvent = ((__DXFReader_KeyUpEventHandler)(System.Delegate.Combine(this.keyUpEvent, value)));
            }
            remove {
                this.keyUpEvent = ((__DXFReader_KeyUpEventHandler)(System.Delegate.Remove(this.keyUpEvent, value)));
            }
        }
        
        /// <summary>
        /// Error subscribers are held apart from every other event, so removing all Error handlers
        /// leaves the status and input events untouched.
        /// </summary>
        public event __DXFReader_ErrorEventHandler Error {
            add {
                this.errorEvent = ((__DXFReader_ErrorEventHandler)(System.Delegate.Combine(this.errorEvent, value)));
            }
            remove {
                this.errorEvent = ((__DXFReader_ErrorEventHandler)(System.Delegate.Remove(this.errorEvent, value)));
            }
        }
        
        /// <summary>
        /// RegenStatus, PlotStatus, WriteStatus and ReadStatus each keep their own list. A handler
        /// added to one of them is never called for the other three.
        /// </summary>
        public event __DXFReader_RegenStatusEventHandler RegenStatus {
            add {
                this.regenStatusEvent = ((__DXFReader_RegenStatusEventHandler)(System.Delegate.Combine(this.regenStatusEvent, value)));
            }
            remove {
                this.regenStatusEvent = ((__DXFReader_RegenStatusEventHandler)(System.Delegate.Remove(this.regenStatusEvent, value)));
            }
        }
        
        public event __DXFReader_PlotStatusEventHandler PlotStatus {
            add {
                this.plotStatusEvent = ((__DXFReader_PlotStatusEventHandler)(System.Delegate.Combine(this.plotStatusEvent, value)));
            }
            remove {
                this.plotStatusEvent = ((__DXFReader_PlotStatusEventHandler)(System.Delegate.Remove(this.plotStatusEvent, value)));
            }
        }
        
        public event __DXFReader_WriteStatusEventHandler WriteStatus {
            add {
                this.writeStatusEvent = ((__DXFReader_WriteStatusEventHandler)(System.Delegate.Combine(this.writeStatusEvent, value)));
            }
            remove {
                this.writeStatusEvent = ((__DXFReader_WriteStatusEventHandler)(System.Delegate.Remove(this.writeStatusEvent, value)));
            }
        }
        
        public event __DXFReader_ReadStatusEventHandler ReadStatus {
            add {
                this.readStatusEvent = ((__DXFReader_ReadStatusEventHandler)(System.Delegate.Combine(this.readStatusEvent, value)));
            }
            remove {
                this.readStatusEvent = ((__DXFReader_ReadStatusEventHandler)(System.Delegate.Remove(this.readStatusEvent, value)));
            }
        }
        #endregion
        #region Methods
        /// <summary>
        /// The two corner points are forwarded in the order given, with no check that x1 is below
        /// x2 or y1 below y2, so swapped corners reach the control unchanged.
        /// </summary>
        public virtual void SetLimits(float x1, float y1, float x2, float y2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetLimits", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetLimits(x1, y1, x2, y2);
        }
        
        /// <summary>
        /// This overload calls the five-argument COM method directly with color 0: DrawLine(0, 0,
        /// 10, 5) sends (0, 0, 10, 5, 0). It does not route through the overload below, so a change
        /// to how lines are drawn must be made in both.
        /// </summary>
        public virtual void DrawLine(float x1, float y1, float x2, float y2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawLine", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DrawLine(x1, y1, x2, y2, 0);
        }
        
        /// <summary>
        /// The color integer passes through unchanged. Its meaning is decided entirely by the
        /// control, not by this wrapper.
        /// </summary>
        public virtual void DrawLine(float x1, float y1, float x2, float y2, int color) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawLine", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DrawLine(x1, y1, x2, y2, color);
        }
        
        /// <summary>
        /// The radius is not checked, so zero or negative values are sent on as given.
        /// DrawCircle(2, 3, 4) becomes the COM call (2, 3, 4, 0).
        /// </summary>
        public virtual void DrawCircle(float x1, float y1, float radius) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawCircle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DrawCircle(x1, y1, radius, 0);
        }
        
        public virtual void DrawCircle(float x1, float y1, float radius, int color) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawCircle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DrawCircle(x1, y1, radius, color);
        }
        
        /// <summary>
        /// Start and end angles are forwarded raw, with no normalization: 370 stays 370 rather than
        /// becoming 10. The color sent is 0.
        /// </summary>
        public virtual void DrawArc(float x1, float y1, float radius, float startAngle, float endAngle) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawArc", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DrawArc(x1, y1, radius, startAngle, endAngle, 0);
        }
        
        /// <summary>
        /// This overload differs from the one above only by forwarding the caller's color instead
        /// of 0.
        /// </summary>
        public virtual void DrawArc(float x1, float y1, float radius, float startAngle, float endAngle, int color) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawArc", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DrawArc(x1, y1, radius, startAngle, endAngle, color);
        }
        
        /// <summary>
        /// The point is sent with color 0, like the other short overloads, so DrawPoint(1, 1) and
        /// DrawPoint(1, 1, 0) produce the same COM call.
        /// </summary>
        public virtual void DrawPoint(float x1, float y1) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawPoint", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DrawPoint(x1, y1, 0);
        }
        
        public virtual void DrawPoint(float x1, float y1, int color) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawPoint", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DrawPoint(x1, y1, color);
        }
        
        /// <summary>
        /// The text is forwarded without a null or empty check, and the color sent is 0.
        /// </summary>
        public virtual void DrawText(string text, float x1, float y1) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawText", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DrawText(text, x1, y1, 0);
        }
        
        public virtual void DrawText(string text, float x1, float y1, int color) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawText", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DrawText(text, x1, y1, color);
        }
        
        /// <summary>
        /// Regen takes no arguments and returns when the COM call returns. An exception raised by
        /// the control surfaces here directly.
        /// </summary>
        public virtual void Regen() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Regen", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Regen();
        }
        
        public virtual void About() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("About", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.About();
        }
        
        /// <summary>
        /// The block name is passed through unvalidated, so an unknown or null name is left for the
        /// control to handle.
        /// </summary>
        public virtual void ShowBlock(string blockName) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowBlock", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ShowBlock(blockName);
        }
        
        /// <summary>
        /// Sends 0 as the starting color and returns the control's short result unchanged, so
        /// ShowPalette() equals ShowPalette(0).
        /// </summary>
        public virtual short ShowPalette() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowPalette", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ShowPalette(0);
        }
        
        public virtual short ShowPalette(short aCIColor) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowPalette", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The short the control returns is handed back with no interpretation or range check.
            return this.ocx.ShowPalette(aCIColor);
        }
        
        /// <summary>
        /// This overload fills all four parameters itself and reaches the COM method through
        /// reflection instead of a direct call like the overload below.
        /// </summary>
        public virtual void WriteDXF() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("WriteDXF", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The array positions match the parameter order of WriteDXF: file name, entities-only
            // flag, precision, then version.
            object[] paramsArray = new object[4];
            paramsArray[0] = "";
            paramsArray[1] = false;
            // The casts to short matter because MethodInfo.Invoke does not narrow a boxed int to a
            // short parameter. Leaving them out would make Invoke reject the arguments with an
            // ArgumentException.
            paramsArray[2] = ((short)(6));
            paramsArray[3] = ((short)(14));
            object[] tempRefParam;
            System.Type targetType;
            System.Reflection.MethodInfo methodInfo;
            // Invoke writes by-ref results back into the array it is given. Nothing reads
            // tempRefParam afterwards, so any such values are dropped.
            tempRefParam = paramsArray;
            targetType = typeof(DXFREADER2lib._DXFReader);
            // The method is looked up by name alone on the interface type, so the lookup depends
            // on that interface exposing exactly one member called WriteDXF.
            methodInfo = targetType.GetMethod("WriteDXF");
            // Exceptions thrown inside the COM method reach the caller wrapped in a
            // TargetInvocationException. This differs from the direct-call overload below, so
            // callers catching errors must handle both shapes.
            methodInfo.Invoke(this.ocx, tempRefParam);
        }
        
        public virtual void WriteDXF(string dXFFileName, bool onlyEntities, short precision, short dXFVersion) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("WriteDXF", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This is a direct call, so failures from the control surface unwrapped. All four
            // values, including an empty file name, are forwarded exactly as supplied.
            this.ocx.WriteDXF(dXFFileName, onlyEntities, precision, dXFVersion);
        }
        #endregion
    }
}
