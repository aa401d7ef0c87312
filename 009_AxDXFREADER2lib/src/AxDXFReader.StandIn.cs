/*
 * Completes the AxDXFReader wrapper so that it has a working ocx even when initialisation attaches
 * none. When ISupportInitialize.EndInit finishes with ocx still null, it creates a managed
 * DXFREADER2lib.DXFReader, makes it the ocx and passes it an AxDXFReaderEventMulticaster built on
 * the wrapper. Seven properties forward straight to that ocx. Each of their accessors throws
 * InvalidActiveXStateException while ocx is null, so reading or setting them before an ocx exists,
 * such as before EndInit, fails. The delegates declared here give the wrapper's events a
 * sender-plus-argument shape, unlike the ref-parameter delegates of DXFREADER2lib.
 */
namespace AxDXFREADER2lib {
    using System.ComponentModel;
    using System.Runtime.InteropServices;

    // Delegates of the wrapper's events (the event argument classes are in AxInterop.DXFREADER2lib.Events.cs).
    public delegate void __DXFReader_MouseDownEventHandler(object sender, __DXFReader_MouseDownEvent e);
    /// <summary>
    /// Each handler receives the wrapper as sender and one argument object, unlike the same-named
    /// DXFREADER2lib delegates with ref parameters; a file that imports both namespaces must
    /// qualify these names or the compiler reports them as ambiguous.
    /// </summary>
    public delegate void __DXFReader_MouseMoveEventHandler(object sender, __DXFReader_MouseMoveEvent e);
    public delegate void __DXFReader_MouseUpEventHandler(object sender, __DXFReader_MouseUpEvent e);
    public delegate void __DXFReader_KeyDownEventHandler(object sender, __DXFReader_KeyDownEvent e);
    public delegate void __DXFReader_KeyPressEventHandler(object sender, __DXFReader_KeyPressEvent e);
    public delegate void __DXFReader_KeyUpEventHandler(object sender, __DXFReader_KeyUpEvent e);
    public delegate void __DXFReader_ErrorEventHandler(object sender, __DXFReader_ErrorEvent e);
    public delegate void __DXFReader_RegenStatusEventHandler(object sender, __DXFReader_RegenStatusEvent e);
    public delegate void __DXFReader_PlotStatusEventHandler(object sender, __DXFReader_PlotStatusEvent e);
    public delegate void __DXFReader_WriteStatusEventHandler(object sender, __DXFReader_WriteStatusEvent e);
    public delegate void __DXFReader_ReadStatusEventHandler(object sender, __DXFReader_ReadStatusEvent e);

    public partial class AxDXFReader : ISupportInitialize {
        /// <summary>
        /// Re-declaring ISupportInitialize on this partial class sends calls made through the
        /// interface, such as designer-generated BeginInit calls, here instead of to AxHost's
        /// public method, so this must call base.BeginInit to keep AxHost's own handling.
        /// </summary>
        void ISupportInitialize.BeginInit() {
            base.BeginInit();
        }

        /// <summary>
        /// The host attaches the ActiveX object when initialisation ends (AttachInterfaces and
        /// CreateSink). There is no COM here: the managed DXF reader stand-in (stubs/DXFReader2)
        /// takes its place.
        /// </summary>
        void ISupportInitialize.EndInit() {
            // base.EndInit must come before the null test: any object it attaches is then already
            // in ocx and is kept instead of being replaced.
            base.EndInit();
            // A second EndInit finds ocx already set and does nothing more, so at most one reader
            // is created here while ocx stays set.
            if (this.ocx == null) {
                AttachStandIn();
            }
        }

        private void AttachStandIn() {
            // The reader is stored in ocx before the multicaster is built and passed to Advise, so
            // the forwarding properties and the Advise registration both refer to this one
            // instance.
            DXFREADER2lib.DXFReader reader = new DXFREADER2lib.DXFReader();
            this.ocx = reader;
            this.eventMulticaster = new AxDXFReaderEventMulticaster(this);
            reader.Advise(this.eventMulticaster);
        }

        // The members below are set by 003 (DxfGraficPainter) and were missing from this wrapper.
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual double BaseX {
            get {
                // Every accessor below repeats this guard: with no ocx it throws
                // InvalidActiveXStateException naming the property and whether a get or a set was
                // attempted, rather than a NullReferenceException.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("BaseX", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // BaseX is double both here and on the _DXFReader interface, so the value passes
                // through without conversion.
                return this.ocx.BaseX;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("BaseX", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.BaseX = value;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float MinX {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MinX", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // MinX, MaxX, ScaleX and ScaleY are float; a double such as a BaseX value must be
                // cast before assigning, and the cast drops precision beyond float's roughly seven
                // significant digits.
                return this.ocx.MinX;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MinX", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.MinX = value;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float MaxX {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MaxX", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MaxX;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MaxX", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.MaxX = value;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float ScaleX {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ScaleX", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ScaleX;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ScaleX", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ScaleX = value;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float ScaleY {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ScaleY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ScaleY;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ScaleY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ScaleY = value;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual short ZoomInOutPercent {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ZoomInOutPercent", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // ZoomInOutPercent is short (-32768 to 32767), so setting it from an int variable
                // needs a (short) cast, while an in-range int constant such as 150 converts
                // implicitly.
                return this.ocx.ZoomInOutPercent;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ZoomInOutPercent", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ZoomInOutPercent = value;
            }
        }

        /// <summary>Setting the file name makes the control read that DXF file.</summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual string FileName {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("FileName", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.FileName;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("FileName", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The setter forwards every value to the ocx, even one equal to the current value,
                // so assigning the same path again goes to the ocx again.
                this.ocx.FileName = value;
            }
        }
    }
}
