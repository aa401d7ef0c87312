/*
 * Hosts an ActiveX drawing-reader control inside a Windows Forms AxHost, so a form can place it
 * and reach its tables, collections and header values as ordinary .NET properties. Every property
 * forwards straight to the same-named member of the interface held in ocx, reading or writing it
 * with no caching, conversion or validation in between. When ocx is null, each accessor throws
 * AxHost.InvalidActiveXStateException instead of forwarding, so none of them work until the hosted
 * control exists. The class also keeps fields for event delegates, an event multicaster and a
 * connection-point cookie, which no property reads.
 */
namespace AxDXFREADER2lib
{
    using DXFREADER2lib;
    using stdole;
    using System;
    using System.ComponentModel;
    using System.Drawing.Design;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using VBA;

    [DefaultEvent("MouseDownEvent"), DesignTimeVisible(true), AxHost.Clsid("{b574b1bb-e507-4389-9e98-7c5bcda5349d}")]
    public partial class AxDXFReader : AxHost
    {
        /// <summary>
        /// The control's dispatch interface. Every accessor below checks it for null first, and the
        /// whole class depends on it being set before any property is used.
        /// </summary>
        private _DXFReader ocx;
        private AxDXFReaderEventMulticaster eventMulticaster;
        /// <summary>
        /// AxHost.ConnectionPointCookie is the Windows Forms handle for an advise connection to a
        /// COM connection point, and Disconnect ends that connection.
        /// </summary>
        private AxHost.ConnectionPointCookie cookie;
        /// <summary>
        /// Backing delegates, one per event kind. Mouse, key, error and the regen, plot, write and
        /// read status handlers use delegate types from DXFREADER2lib, while click and double-click
        /// use the plain EventHandler.
        /// </summary>
        private __DXFReader_MouseDownEventHandler mouseDownEvent;
        private __DXFReader_MouseMoveEventHandler mouseMoveEvent;
        private __DXFReader_MouseUpEventHandler mouseUpEvent;
        private EventHandler clickEvent;
        private EventHandler dblClickEvent;
        private __DXFReader_KeyDownEventHandler keyDownEvent;
        private __DXFReader_KeyPressEventHandler keyPressEvent;
        private __DXFReader_KeyUpEventHandler keyUpEvent;
        private __DXFReader_ErrorEventHandler errorEvent;
        private __DXFReader_RegenStatusEventHandler regenStatusEvent;
        private __DXFReader_PlotStatusEventHandler plotStatusEvent;
        private __DXFReader_WriteStatusEventHandler writeStatusEvent;
        private __DXFReader_ReadStatusEventHandler readStatusEvent;

        /// <summary>
        /// Hands the control's class id to AxHost, which uses it to find and create the ActiveX
        /// object. It is the same GUID as in the Clsid attribute on the class, written here without
        /// braces.
        /// </summary>
        public AxDXFReader() : base("b574b1bb-e507-4389-9e98-7c5bcda5349d")
        {
            // Registers About as the callback that AxHost runs from ShowAboutBox.
            base.SetAboutBoxDelegate(new AxHost.AboutBoxDelegate(this.About));
        }

        /// <summary>
        /// Hidden from serialization and from the property grid, so the designer neither lists the
        /// value nor writes it into form code. This keeps design time from reading ocx, which would
        /// throw while ocx is null.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), DispId(1073938464)]
        public virtual DXFReaderClass Class
        {
            get
            {
                // Guard shared by every accessor in this class. With no attached control there is
                // nothing to forward to, so the call fails with an exception naming the member and
                // the access kind, rather than with a NullReferenceException.
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Class", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Returns whatever object reference the control hands back. Nothing is cached, so
                // two reads make two calls into the control.
                return this.ocx.Class;
            }
            set
            {
                if (this.ocx == null)
                {
                    // The setter reports PropertySet rather than PropertyGet, so the exception
                    // tells the caller which direction of access failed.
                    throw new AxHost.InvalidActiveXStateException("Class", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The new value is passed over unchanged. Any rule on what the control accepts is
                // enforced, if at all, on the COM side.
                this.ocx.Class = value;
            }
        }

        /// <summary>
        /// Typed as VBA.Collection from the VBA type library. The setter assigns a collection
        /// object to the control's property rather than adding items to the existing one.
        /// </summary>
        [Browsable(false), DispId(1073938465), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual VBA.Collection Classes
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Classes", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Items in a VBA.Collection are indexed from 1, not 0, so a loop over this result
                // starts at 1 and ends at Count.
                return this.ocx.Classes;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Classes", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Classes = value;
            }
        }

        /// <summary>
        /// Same forwarding pattern, with type DXFReaderLineType. Like every property here it is
        /// virtual, so a subclass can override it and still reach the control through base.
        /// </summary>
        [DispId(1073938466), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public virtual DXFReaderLineType LineType
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("LineType", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.LineType;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("LineType", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.LineType = value;
            }
        }

        /// <summary>
        /// Collection counterpart of LineType. The two are separate calls, and this wrapper does
        /// nothing to keep them consistent with each other.
        /// </summary>
        [DispId(1073938467), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public virtual VBA.Collection LineTypes
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("LineTypes", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // A null ocx is the only case this getter handles itself. Any failure inside the
                // control surfaces from this call unchanged.
                return this.ocx.LineTypes;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("LineTypes", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.LineTypes = value;
            }
        }

        /// <summary>
        /// Forwards to the control's Style member, typed DXFReaderStyle. The same exception type
        /// and the same two access kinds apply as everywhere else.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), DispId(1073938468)]
        public virtual DXFReaderStyle Style
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Style", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Style;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Style", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Style = value;
            }
        }

        /// <summary>
        /// Any VBA.Collection can be assigned here. Its contents are not inspected before being
        /// passed on.
        /// </summary>
        [DispId(1073938469), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public virtual VBA.Collection Styles
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Styles", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Styles;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Styles", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Styles = value;
            }
        }

        /// <summary>
        /// Typed DXFReaderLayer. When the guard fails, the exception text is Layer, matching the
        /// property name, so the message points back at this accessor.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), DispId(1073938470)]
        public virtual DXFReaderLayer Layer
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Layer", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Layer;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Layer", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Layer = value;
            }
        }

        /// <summary>
        /// Returns a collection object, while CurrentLayer further down is a plain string. They are
        /// read independently of each other.
        /// </summary>
        [DispId(1073938471), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public virtual VBA.Collection Layers
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Layers", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Layers;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Layers", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Layers = value;
            }
        }

        /// <summary>
        /// Block and BlockRecord are separate types, DXFReaderBlock and DXFReaderBlockRecord, and
        /// each has its own collection property.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(1073938472)]
        public virtual DXFReaderBlock Block
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Block", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Block;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Block", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Block = value;
            }
        }

        /// <summary>
        /// Collection partner of Block. Writing it does not change what Block returns on this side,
        /// because nothing is stored here.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), DispId(1073938473)]
        public virtual VBA.Collection Blocks
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Blocks", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Blocks;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Blocks", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Blocks = value;
            }
        }

        /// <summary>
        /// The property is spelled ViewPort with a capital P, while its type is DXFReaderViewport.
        /// The name in the exception follows the property, not the type.
        /// </summary>
        [Browsable(false), DispId(1073938474), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual DXFReaderViewport ViewPort
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ViewPort", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ViewPort;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ViewPort", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ViewPort = value;
            }
        }

        /// <summary>
        /// Collection counterpart of ViewPort, forwarded under the name ViewPorts.
        /// </summary>
        [DispId(1073938475), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual VBA.Collection ViewPorts
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ViewPorts", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ViewPorts;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ViewPorts", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ViewPorts = value;
            }
        }

        /// <summary>
        /// Typed DXFReaderView and forwarded under the name View.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), DispId(1073938476)]
        public virtual DXFReaderView View
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("View", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.View;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("View", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.View = value;
            }
        }

        /// <summary>
        /// Collection partner of View. The getter returns the control's collection reference, not a
        /// copy made here.
        /// </summary>
        [DispId(1073938477), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual VBA.Collection Views
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Views", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Views;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Views", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Views = value;
            }
        }

        /// <summary>
        /// Typed DXFReaderUCS. The property name and the exception text both use the acronym
        /// unchanged.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), DispId(1073938478)]
        public virtual DXFReaderUCS UCS
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("UCS", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.UCS;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("UCS", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.UCS = value;
            }
        }

        /// <summary>
        /// The plural keeps the acronym and adds a lower-case s, and callers must use that exact
        /// spelling.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(1073938479), Browsable(false)]
        public virtual VBA.Collection UCSs
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("UCSs", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.UCSs;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("UCSs", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.UCSs = value;
            }
        }

        /// <summary>
        /// DIMSTYLEc differs in casing from its collection partner DimStyles. Each forwards under
        /// its own name, so neither spelling can stand in for the other.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), DispId(1073938480)]
        public virtual DXFReaderDimstyle DIMSTYLEc
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("DIMSTYLEc", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMSTYLEc;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("DIMSTYLEc", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMSTYLEc = value;
            }
        }

        /// <summary>
        /// Collection partner of DIMSTYLEc, forwarded under DimStyles.
        /// </summary>
        [DispId(1073938481), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual VBA.Collection DimStyles
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("DimStyles", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DimStyles;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("DimStyles", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DimStyles = value;
            }
        }

        /// <summary>
        /// Typed DXFReaderEntity and forwarded under the name Entity.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(1073938482)]
        public virtual DXFReaderEntity Entity
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Entity", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Entity;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Entity", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Entity = value;
            }
        }

        /// <summary>
        /// Collection partner of Entity. A null ocx throws with the text Entities, not Entity.
        /// </summary>
        [DispId(1073938483), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual VBA.Collection Entities
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Entities", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Entities;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Entities", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Entities = value;
            }
        }

        /// <summary>
        /// Named Obj, with type DXFReaderObject, while its collection partner is named Objects.
        /// </summary>
        [DispId(1073938484), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public virtual DXFReaderObject Obj
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Obj", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Obj;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Obj", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Obj = value;
            }
        }

        /// <summary>
        /// Collection partner of Obj, forwarded under Objects.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(1073938485)]
        public virtual VBA.Collection Objects
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Objects", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Objects;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Objects", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Objects = value;
            }
        }

        /// <summary>
        /// Typed DXFReaderAppID and forwarded under AppID.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(1073938486), Browsable(false)]
        public virtual DXFReaderAppID AppID
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("AppID", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AppID;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("AppID", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AppID = value;
            }
        }

        /// <summary>
        /// Collection partner of AppID, forwarded under AppIDs.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), DispId(1073938487)]
        public virtual VBA.Collection AppIDs
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("AppIDs", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AppIDs;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("AppIDs", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AppIDs = value;
            }
        }

        /// <summary>
        /// Typed DXFReaderBlockRecord. It is a different member on the control from Block.
        /// </summary>
        [Browsable(false), DispId(1073938488), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual DXFReaderBlockRecord BlockRecord
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("BlockRecord", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.BlockRecord;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("BlockRecord", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.BlockRecord = value;
            }
        }

        /// <summary>
        /// Collection partner of BlockRecord, forwarded under BlockRecords.
        /// </summary>
        [DispId(1073938489), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual VBA.Collection BlockRecords
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("BlockRecords", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.BlockRecords;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("BlockRecords", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.BlockRecords = value;
            }
        }

        /// <summary>
        /// The first of the header-style values. These carry dates, strings and numbers rather than
        /// objects or collections, and are forwarded the same way.
        /// </summary>
        [DispId(1073938546), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public virtual DateTime DateCreated
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("DateCreated", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The value arrives as a DateTime through COM date marshaling, and the setter
                // sends a DateTime back the same way.
                return this.ocx.DateCreated;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("DateCreated", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DateCreated = value;
            }
        }

        /// <summary>
        /// A string forwarded unchanged in both directions, with no parsing or format check here.
        /// </summary>
        [DispId(1073938547), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public virtual string ACADVersion
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ACADVersion", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ACADVersion;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ACADVersion", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ACADVersion = value;
            }
        }

        /// <summary>
        /// DateTime, forwarded in both directions like DateCreated.
        /// </summary>
        [Browsable(false), DispId(1073938548), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual DateTime DateLastEdited
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("DateLastEdited", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DateLastEdited;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("DateLastEdited", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DateLastEdited = value;
            }
        }

        /// <summary>
        /// Exposed as a DateTime, while a separate int count sits in TotalEditTimeDays. The two are
        /// read and written independently and never combined here, so a caller needing both makes
        /// two calls.
        /// </summary>
        [Browsable(false), DispId(1073938549), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual DateTime TotalEditTime
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("TotalEditTime", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TotalEditTime;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("TotalEditTime", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.TotalEditTime = value;
            }
        }

        /// <summary>
        /// A 32-bit int, so any value from -2147483648 to 2147483647 can be passed. Nothing here
        /// ties it to TotalEditTime.
        /// </summary>
        [DispId(1073938550), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public virtual int TotalEditTimeDays
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("TotalEditTimeDays", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TotalEditTimeDays;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("TotalEditTimeDays", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.TotalEditTimeDays = value;
            }
        }

        /// <summary>
        /// Same DateTime-plus-separate-int arrangement as TotalEditTime, paired with UserTimerDays.
        /// </summary>
        [DispId(1073938551), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public virtual DateTime UserTimer
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("UserTimer", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.UserTimer;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("UserTimer", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.UserTimer = value;
            }
        }

        /// <summary>
        /// A 32-bit int forwarded unchanged, read and written separately from UserTimer.
        /// </summary>
        [DispId(1073938552), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int UserTimerDays
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("UserTimerDays", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.UserTimerDays;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("UserTimerDays", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.UserTimerDays = value;
            }
        }

        /// <summary>
        /// Takes and returns a plain string, not a DXFReaderLayer object. No lookup against Layers
        /// happens in this wrapper.
        /// </summary>
        [DispId(1073938553), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public virtual string CurrentLayer
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("CurrentLayer", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CurrentLayer;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("CurrentLayer", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CurrentLayer = value;
            }
        }

        /// <summary>
        /// A string, not a DXFReaderLineType. Any link to the LineTypes collection exists only
        /// inside the control, if at all.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(1073938554), Browsable(false)]
        public virtual string CurrentLineType
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("CurrentLineType", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CurrentLineType;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("CurrentLineType", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CurrentLineType = value;
            }
        }

        /// <summary>
        /// Typed short, so only values from -32768 to 32767 fit. A wider integer needs an explicit
        /// cast at the call site, which wraps in an unchecked context: (short)40000 becomes 40000 -
        /// 65536 = -25536.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(1073938557), Browsable(false)]
        public virtual short ACADMAINTVER
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ACADMAINTVER", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ACADMAINTVER;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ACADMAINTVER", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Writes straight through like every other setter. No change event is raised on
                // the .NET side, so observers learn of the new value only by reading it again.
                this.ocx.ACADMAINTVER = value;
            }
        }
    }
}
