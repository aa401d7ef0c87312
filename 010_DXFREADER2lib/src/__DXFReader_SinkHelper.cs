/*
 * Receives calls from a COM event source and forwards each one to the delegate stored for that
 * event, doing nothing when that delegate is null. Instances are created inside this assembly, and
 * the registering code sets the delegate field it needs. The connection cookie is kept in
 * m_dwCookie so that connection can later be undone. ref parameters are handed straight to the
 * delegate, so any value a handler writes to them goes back to the event source.
 */
namespace DXFREADER2lib {
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// With no class interface generated, COM clients see this object only through the interfaces
    /// it implements. The type library flag hides it from browsing tools.
    /// </summary>
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FHidden)]
    public sealed class __DXFReader_SinkHelper : __DXFReader
    {
        
        /// <summary>
        /// Cookie returned by the connection point's Advise call. It stays zero until the
        /// registering code stores it.
        /// </summary>
        public int m_dwCookie;
        
        public __DXFReader_MouseDownEventHandler m_MouseDownDelegate;
        
        public __DXFReader_MouseMoveEventHandler m_MouseMoveDelegate;
        
        public __DXFReader_MouseUpEventHandler m_MouseUpDelegate;
        
        public __DXFReader_ClickEventHandler m_ClickDelegate;
        
        public __DXFReader_DblClickEventHandler m_DblClickDelegate;
        
        public __DXFReader_KeyDownEventHandler m_KeyDownDelegate;
        
        public __DXFReader_KeyPressEventHandler m_KeyPressDelegate;
        
        public __DXFReader_KeyUpEventHandler m_KeyUpDelegate;
        
        public __DXFReader_ErrorEventHandler m_ErrorDelegate;
        
        public __DXFReader_RegenStatusEventHandler m_RegenStatusDelegate;
        
        public __DXFReader_PlotStatusEventHandler m_PlotStatusDelegate;
        
        public __DXFReader_WriteStatusEventHandler m_WriteStatusDelegate;
        
        public __DXFReader_ReadStatusEventHandler m_ReadStatusDelegate;
        
        /// <summary>
        /// Starts with every delegate null, so each callback is a no-op until its field is set.
        /// </summary>
        internal __DXFReader_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_MouseDownDelegate = null;
            this.m_MouseMoveDelegate = null;
            this.m_MouseUpDelegate = null;
            this.m_ClickDelegate = null;
            this.m_DblClickDelegate = null;
            this.m_KeyDownDelegate = null;
            this.m_KeyPressDelegate = null;
            this.m_KeyUpDelegate = null;
            this.m_ErrorDelegate = null;
            this.m_RegenStatusDelegate = null;
            this.m_PlotStatusDelegate = null;
            this.m_WriteStatusDelegate = null;
            this.m_ReadStatusDelegate = null;
        }
        
        /// <summary>
        /// Passes the button, shift state and coordinates by reference, so a handler's changes to
        /// them reach the caller.
        /// </summary>
        public void MouseDown(ref short Button, ref short Shift, ref float x, ref float y) {
            if ((this.m_MouseDownDelegate != null)) {
                this.m_MouseDownDelegate(ref Button, ref Shift, ref x, ref y);
            }
            else {
            }
        }
        
        public void MouseMove(ref short Button, ref short Shift, ref float x, ref float y) {
            if ((this.m_MouseMoveDelegate != null)) {
                this.m_MouseMoveDelegate(ref Button, ref Shift, ref x, ref y);
            }
            else {
            }
        }
        
        public void MouseUp(ref short Button, ref short Shift, ref float x, ref float y) {
            if ((this.m_MouseUpDelegate != null)) {
                this.m_MouseUpDelegate(ref Button, ref Shift, ref x, ref y);
            }
            else {
            }
        }
        
        /// <summary>
        /// Click and DblClick carry no arguments and only invoke their delegate when it is set.
        /// </summary>
        public void Click() {
            if ((this.m_ClickDelegate != null)) {
                this.m_ClickDelegate();
            }
            else {
            }
        }
        
        public void DblClick() {
            if ((this.m_DblClickDelegate != null)) {
                this.m_DblClickDelegate();
            }
            else {
            }
        }
        
        public void KeyDown(ref short KeyCode, ref short Shift) {
            if ((this.m_KeyDownDelegate != null)) {
                this.m_KeyDownDelegate(ref KeyCode, ref Shift);
            }
            else {
            }
        }
        
        /// <summary>
        /// A handler may change KeyAscii, and the updated value travels back through the ref
        /// parameter.
        /// </summary>
        public void KeyPress(ref short KeyAscii) {
            if ((this.m_KeyPressDelegate != null)) {
                this.m_KeyPressDelegate(ref KeyAscii);
            }
            else {
            }
        }
        
        public void KeyUp(ref short KeyCode, ref short Shift) {
            if ((this.m_KeyUpDelegate != null)) {
                this.m_KeyUpDelegate(ref KeyCode, ref Shift);
            }
            else {
            }
        }
        
        /// <summary>
        /// ErrorMsg is a ref string, so a handler may replace the message the caller sees
        /// afterwards.
        /// </summary>
        public void Error(ref short ErrorNumber, ref string ErrorMsg) {
            if ((this.m_ErrorDelegate != null)) {
                this.m_ErrorDelegate(ref ErrorNumber, ref ErrorMsg);
            }
            else {
            }
        }
        
        /// <summary>
        /// The status code and percent pair here and in the next three callbacks are forwarded as
        /// received unless a handler writes to them.
        /// </summary>
        public void RegenStatus(ref int RegenStatus, ref int Percent) {
            if ((this.m_RegenStatusDelegate != null)) {
                this.m_RegenStatusDelegate(ref RegenStatus, ref Percent);
            }
            else {
            }
        }
        
        public void PlotStatus(ref int PlotStatus, ref int Percent) {
            if ((this.m_PlotStatusDelegate != null)) {
                this.m_PlotStatusDelegate(ref PlotStatus, ref Percent);
            }
            else {
            }
        }
        
        public void WriteStatus(ref int WriteStatus, ref int Percent) {
            if ((this.m_WriteStatusDelegate != null)) {
                this.m_WriteStatusDelegate(ref WriteStatus, ref Percent);
            }
            else {
            }
        }
        
        public void ReadStatus(ref int ReadStatus, ref int Percent) {
            if ((this.m_ReadStatusDelegate != null)) {
                this.m_ReadStatusDelegate(ref ReadStatus, ref Percent);
            }
            else {
            }
        }
    }
}
