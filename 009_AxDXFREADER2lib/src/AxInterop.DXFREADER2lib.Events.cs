/*
 * Bridges the DXF reader ActiveX control's COM event callbacks to .NET events on the AxDXFReader
 * wrapper. AxDXFReaderEventMulticaster implements the component's event interface. Each callback
 * copies its by-reference arguments into a small mutable arguments object and hands that object to
 * a raise method on the parent control, with the parent as sender. It then copies the fields back
 * into the ref parameters, so edits made by a handler reach the component. The partial AxDXFReader
 * part adds raise methods for plot, write and read progress, each of which invokes its handler
 * field only when that field is set.
 */
namespace AxDXFREADER2lib
{
    public partial class AxDXFReader
        : System.Windows.Forms.AxHost
    {
        /// <summary>
        /// Hands plot progress to the hosting program's handlers; with none attached (plotStatusEvent is null)
        /// the event is dropped and the arguments are left unchanged.
        /// </summary>
        internal void RaiseOnPlotStatus(object sender, __DXFReader_PlotStatusEvent e)
        {
            // The null test lets a callback arrive before anyone subscribes without throwing a
            // NullReferenceException.
            if (plotStatusEvent != null)
                plotStatusEvent(sender, e);
        }

        /// <summary>
        /// Same pattern as plot status: writeStatusEvent is the attached write-status handler list, and a missing
        /// handler leaves the values as the component sent them.
        /// </summary>
        internal void RaiseOnWriteStatus(object sender, __DXFReader_WriteStatusEvent e)
        {
            if (writeStatusEvent != null)
                writeStatusEvent(sender, e);
        }

        /// <summary>
        /// readStatusEvent is the attached read-status handler list; progress here is counted in bytes, not
        /// entities.
        /// </summary>
        internal void RaiseOnReadStatus(object sender, __DXFReader_ReadStatusEvent e)
        {
            if (readStatusEvent != null)
                readStatusEvent(sender, e);
        }
    }

    /// <summary>
    /// Holds the mouse-down arguments. The fields are public and writable because the multicaster
    /// reads them back after the handlers run and returns them to the component.
    /// </summary>
    public class __DXFReader_MouseDownEvent
    {
        public short button;
        public short shift;
        public float x;
        public float y;

        public __DXFReader_MouseDownEvent(short button, short shift, float x, float y)
        {
            this.button = button;
            this.shift = shift;
            this.x = x;
            this.y = y;
        }
    }

    /// <summary>
    /// Same write-back contract as the mouse-down holder, applied to pointer movement.
    /// </summary>
    public class __DXFReader_MouseMoveEvent
    {
        public short button;
        public short shift;
        public float x;
        public float y;

        public __DXFReader_MouseMoveEvent(short button, short shift, float x, float y)
        {
            this.button = button;
            this.shift = shift;
            this.x = x;
            this.y = y;
        }
    }

    /// <summary>
    /// Same write-back contract, applied to button release.
    /// </summary>
    public class __DXFReader_MouseUpEvent
    {
        public short button;
        public short shift;
        public float x;
        public float y;

        public __DXFReader_MouseUpEvent(short button, short shift, float x, float y)
        {
            this.button = button;
            this.shift = shift;
            this.x = x;
            this.y = y;
        }
    }

    /// <summary>
    /// Holds the key and shift values; whatever a handler leaves in these fields is what the
    /// component gets back.
    /// </summary>
    public class __DXFReader_KeyDownEvent
    {
        public short keyCode;
        public short shift;

        public __DXFReader_KeyDownEvent(short keyCode, short shift)
        {
            this.keyCode = keyCode;
            this.shift = shift;
        }
    }

    /// <summary>
    /// Carries a single character value; replacing keyAscii changes the value the component
    /// receives on return.
    /// </summary>
    public class __DXFReader_KeyPressEvent
    {
        public short keyAscii;

        public __DXFReader_KeyPressEvent(short keyAscii)
        {
            this.keyAscii = keyAscii;
        }
    }

    public class __DXFReader_KeyUpEvent
    {
        public short keyCode;
        public short shift;

        public __DXFReader_KeyUpEvent(short keyCode, short shift)
        {
            this.keyCode = keyCode;
            this.shift = shift;
        }
    }

    /// <summary>
    /// Holds the error code and message; a handler may overwrite either one, and the string is
    /// returned to the component exactly as the handler left it, null included.
    /// </summary>
    public class __DXFReader_ErrorEvent
    {
        public short errorCode;
        public string errorString;

        public __DXFReader_ErrorEvent(short errorCode, string errorString)
        {
            this.errorCode = errorCode;
            this.errorString = errorString;
        }
    }

    /// <summary>
    /// Progress as entity counts. For example, totalEntities 400 and processedEntities 100 give 100
    /// * 100 / 400 = 25 percent.
    /// </summary>
    public class __DXFReader_RegenStatusEvent
    {
        public int totalEntities;
        public int processedEntities;

        public __DXFReader_RegenStatusEvent(int totalEntities, int processedEntities)
        {
            this.totalEntities = totalEntities;
            this.processedEntities = processedEntities;
        }
    }

    public class __DXFReader_PlotStatusEvent
    {
        public int totalEntities;
        public int processedEntities;

        public __DXFReader_PlotStatusEvent(int totalEntities, int processedEntities)
        {
            this.totalEntities = totalEntities;
            this.processedEntities = processedEntities;
        }
    }

    public class __DXFReader_WriteStatusEvent
    {
        public int totalEntities;
        public int processedEntities;

        public __DXFReader_WriteStatusEvent(int totalEntities, int processedEntities)
        {
            this.totalEntities = totalEntities;
            this.processedEntities = processedEntities;
        }
    }

    /// <summary>
    /// Byte counts rather than entity counts. A handler that computes processedBytes * 100 /
    /// totalBytes in int arithmetic throws DivideByZeroException when totalBytes is 0.
    /// </summary>
    public class __DXFReader_ReadStatusEvent
    {
        public int totalBytes;
        public int processedBytes;

        public __DXFReader_ReadStatusEvent(int totalBytes, int processedBytes)
        {
            this.totalBytes = totalBytes;
            this.processedBytes = processedBytes;
        }
    }

    /// <summary>
    /// With ClassInterfaceType.None, COM sees only the interfaces this class implements, here the
    /// component's __DXFReader event interface.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxDXFReaderEventMulticaster
        : DXFREADER2lib.__DXFReader
    {
        /// <summary>
        /// The control that receives every callback; handlers see it as the sender, not this
        /// multicaster.
        /// </summary>
        private AxDXFReader parent;

        /// <summary>
        /// The parent is stored without a check, so a null parent makes each callback throw at its
        /// raise call.
        /// </summary>
        public AxDXFReaderEventMulticaster(AxDXFReader parent)
        {
            this.parent = parent;
        }

        public virtual void MouseDown(ref short button, ref short shift, ref float x, ref float y)
        {
            __DXFReader_MouseDownEvent e = new __DXFReader_MouseDownEvent(button, shift, x, y);
            this.parent.RaiseOnMouseDownEvent(parent, e);
            button = e.button;
            shift = e.shift;
            x = e.x;
            y = e.y;
        }

        public virtual void MouseMove(ref short button, ref short shift, ref float x, ref float y)
        {
            __DXFReader_MouseMoveEvent e = new __DXFReader_MouseMoveEvent(button, shift, x, y);
            this.parent.RaiseOnMouseMoveEvent(parent, e);
            button = e.button;
            shift = e.shift;
            x = e.x;
            y = e.y;
        }

        public virtual void MouseUp(ref short button, ref short shift, ref float x, ref float y)
        {
            __DXFReader_MouseUpEvent e = new __DXFReader_MouseUpEvent(button, shift, x, y);
            this.parent.RaiseOnMouseUpEvent(parent, e);
            button = e.button;
            shift = e.shift;
            x = e.x;
            y = e.y;
        }

        /// <summary>
        /// No arguments flow in either direction, so nothing is copied back; a new EventArgs is
        /// built for each click.
        /// </summary>
        public virtual void Click()
        {
            System.EventArgs e = new System.EventArgs();
            this.parent.RaiseOnClickEvent(parent, e);
        }

        /// <summary>
        /// Works like Click, but forwards to the parent's double-click raise method.
        /// </summary>
        public virtual void DblClick()
        {
            System.EventArgs e = new System.EventArgs();
            this.parent.RaiseOnDblClick(parent, e);
        }

        public virtual void KeyDown(ref short keyCode, ref short shift)
        {
            // Both values are read back after the raise, so a handler can rewrite the key code,
            // the shift value or both.
            __DXFReader_KeyDownEvent e = new __DXFReader_KeyDownEvent(keyCode, shift);
            this.parent.RaiseOnKeyDownEvent(parent, e);
            keyCode = e.keyCode;
            shift = e.shift;
        }

        public virtual void KeyPress(ref short keyAscii)
        {
            // Only one value makes the round trip here.
            __DXFReader_KeyPressEvent e = new __DXFReader_KeyPressEvent(keyAscii);
            this.parent.RaiseOnKeyPressEvent(parent, e);
            keyAscii = e.keyAscii;
        }

        public virtual void KeyUp(ref short keyCode, ref short shift)
        {
            __DXFReader_KeyUpEvent e = new __DXFReader_KeyUpEvent(keyCode, shift);
            this.parent.RaiseOnKeyUpEvent(parent, e);
            keyCode = e.keyCode;
            shift = e.shift;
        }

        /// <summary>
        /// The code and the message are packed together before the raise and copied back after it,
        /// so the component sees any edits to both at once.
        /// </summary>
        public virtual void Error(ref short errorCode, ref string errorString)
        {
            __DXFReader_ErrorEvent e = new __DXFReader_ErrorEvent(errorCode, errorString);
            this.parent.RaiseOnError(parent, e);
            errorCode = e.errorCode;
            errorString = e.errorString;
        }

        public virtual void RegenStatus(ref int totalEntities, ref int processedEntities)
        {
            // Regeneration progress takes the same round trip as the other status callbacks: pack,
            // raise, copy back.
            __DXFReader_RegenStatusEvent e = new __DXFReader_RegenStatusEvent(totalEntities, processedEntities);
            this.parent.RaiseOnRegenStatus(parent, e);
            totalEntities = e.totalEntities;
            processedEntities = e.processedEntities;
        }

        public virtual void PlotStatus(ref int totalEntities, ref int processedEntities)
        {
            __DXFReader_PlotStatusEvent e = new __DXFReader_PlotStatusEvent(totalEntities, processedEntities);
            // The copy-back runs whether or not a handler was attached; when none was, it only
            // rewrites the values that were read in.
            this.parent.RaiseOnPlotStatus(parent, e);
            totalEntities = e.totalEntities;
            processedEntities = e.processedEntities;
        }

        public virtual void WriteStatus(ref int totalEntities, ref int processedEntities)
        {
            __DXFReader_WriteStatusEvent e = new __DXFReader_WriteStatusEvent(totalEntities, processedEntities);
            // Write progress uses the same write-back path as plot progress.
            this.parent.RaiseOnWriteStatus(parent, e);
            totalEntities = e.totalEntities;
            processedEntities = e.processedEntities;
        }

        public virtual void ReadStatus(ref int totalBytes, ref int processedBytes)
        {
            __DXFReader_ReadStatusEvent e = new __DXFReader_ReadStatusEvent(totalBytes, processedBytes);
            // The raise goes through RaiseOnReadStatus in the partial class above; the byte counts
            // are then returned through the ref parameters.
            this.parent.RaiseOnReadStatus(parent, e);
            totalBytes = e.totalBytes;
            processedBytes = e.processedBytes;
        }
    }
}
