/*
 * Exposes a block of a hosted ActiveX control's properties to Windows Forms code as typed .NET
 * properties of an AxHost subclass. Each property uses the same pattern. The getter and setter
 * first check the shared ocx field and, while it is null, throw
 * AxHost.InvalidActiveXStateException naming the property and the kind of access. Otherwise they
 * forward the read or write straight to the member of ocx with the same name. Nothing is cached,
 * converted, validated or range-checked in this layer, so each access is one call into the
 * control, and the result or side effect is whatever the control produces. All members are hidden
 * from the property grid and from designer serialization, so they can only be used from code at
 * run time once ocx is set.
 */
namespace AxDXFREADER2lib
{
    using System.ComponentModel;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    
    
    public partial class AxDXFReader : AxHost
    {
        
        /// <summary>
        /// Every property below carries these three attributes. DispId gives the dispatch
        /// identifier the control uses for this member, so changing the number sends the call to a
        /// different member or to none. Hidden keeps the Windows Forms designer from writing the
        /// value into generated initialization code. Browsable(false) keeps the property out of the
        /// property grid. The properties are virtual, so a subclass can override one of them while
        /// the rest keep forwarding.
        /// </summary>
        [DispId(1073938706)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual short SURFTAB2
        {
            // The value is read from the control on every call and nothing is stored on the
            // wrapper, so two reads can differ if the control changed in between.
            get
            {
                // ocx is the field shared by all properties here. While it is null there is no
                // control to forward to, so the access fails at once with a descriptive exception
                // instead of a NullReferenceException from the member access below.
                if ((ocx == null))
                {
                    // The exception carries the property name and PropertyGet, so code that
                    // catches it can tell which member and which direction of access failed.
                    throw new AxHost.InvalidActiveXStateException("SURFTAB2", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The short from the control is returned unchanged, so any value from -32768 to
                // 32767 can come through.
                return ocx.SURFTAB2;
            }
            // Writes go through the same null check as reads. A value set before ocx is assigned
            // throws and is not kept for later.
            set
            {
                if ((ocx == null))
                {
                    // PropertySet lets the exception tell a failed write apart from a failed read
                    // of the same property.
                    throw new AxHost.InvalidActiveXStateException("SURFTAB2", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The value is forwarded as given. The wrapper puts no range on it, so whether a
                // value such as -1 is accepted is decided by the control.
                ocx.SURFTAB2 = value;
            }
        }
        
        /// <summary>
        /// Same forwarding pattern as SURFTAB2, with the next dispatch identifier. The two
        /// properties are independent here, and setting one does not touch the other in this layer.
        /// </summary>
        [DispId(1073938707)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual short SURFTYPE
        {
            // Like every getter in this class, this one can be called repeatedly; each call is a
            // separate trip into the control.
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("SURFTYPE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.SURFTYPE;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("SURFTYPE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.SURFTYPE = value;
            }
        }
        
        /// <summary>
        /// SURFU and SURFV are separate short properties that the wrapper does not link. Code that
        /// needs both updated makes two calls, and each call can throw on its own if ocx is null.
        /// </summary>
        [DispId(1073938708)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual short SURFU
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("SURFU", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.SURFU;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("SURFU", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // A subclass that overrides this setter without calling the base setter never
                // reaches the control, because no other code here stores the value.
                ocx.SURFU = value;
            }
        }
        
        [DispId(1073938709)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual short SURFV
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("SURFV", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.SURFV;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("SURFV", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.SURFV = value;
            }
        }
        
        /// <summary>
        /// First of four double-typed properties. Unlike the short and float ones, these values
        /// keep double precision all the way to the control, with no rounding in this wrapper.
        /// </summary>
        [DispId(1073938710)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual double TDCREATE
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TDCREATE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Returned as a double without conversion, so a value such as 2.5 read here is
                // exactly what the control reported.
                return ocx.TDCREATE;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TDCREATE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.TDCREATE = value;
            }
        }
        
        /// <summary>
        /// Each double property is both readable and writable in this wrapper. Nothing here makes
        /// any of them read-only, so whether a write takes effect is up to the control.
        /// </summary>
        [DispId(1073938711)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual double TDINDWG
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TDINDWG", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.TDINDWG;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TDINDWG", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.TDINDWG = value;
            }
        }
        
        /// <summary>
        /// Independent of TDCREATE and TDINDWG. The wrapper computes nothing from one of them for
        /// another.
        /// </summary>
        [DispId(1073938712)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual double TDUPDATE
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TDUPDATE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.TDUPDATE;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TDUPDATE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.TDUPDATE = value;
            }
        }
        
        /// <summary>
        /// Last of the double group. Assigning a float or int to it widens implicitly in C#, while
        /// the float properties that follow need an explicit cast when given a double.
        /// </summary>
        [DispId(1073938713)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual double TDUSRTIMER
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TDUSRTIMER", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.TDUSRTIMER;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TDUSRTIMER", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.TDUSRTIMER = value;
            }
        }
        
        /// <summary>
        /// First float-typed property. A double such as 0.1 must be cast to float by the caller,
        /// and the value sent is the nearest single-precision number, about 0.100000001.
        /// </summary>
        [DispId(1073938714)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float TEXTSIZE
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TEXTSIZE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.TEXTSIZE;
            }
            // The setter does no check of its own, so negative numbers, zero and NaN all reach the
            // control unchanged.
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TEXTSIZE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.TEXTSIZE = value;
            }
        }
        
        /// <summary>
        /// Same pattern as the properties above, despite the mixed-case name. The string passed to
        /// the exception is the .NET property name, so it matches what the caller wrote.
        /// </summary>
        [DispId(1073938715)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float CurrentThickness
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CurrentThickness", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.CurrentThickness;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CurrentThickness", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.CurrentThickness = value;
            }
        }

        /// <summary>
        /// ViewPortMinX, ViewPortMinY, ViewPortMaxX and ViewPortMaxY are four independent
        /// properties. The wrapper does not check that a minimum stays below its maximum, and each
        /// one is written in its own call.
        /// </summary>
        [DispId(1073938716)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float ViewPortMinX
        {
            // Reading a pair of bounds takes two calls, so a consistent pair depends on the
            // control not changing between them.
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ViewPortMinX", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.ViewPortMinX;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ViewPortMinX", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // There is no batch update, so between two calls the control holds a mix of old
                // and new bounds. For example, moving a range from 0..10 to 20..30 by setting the
                // minimum first briefly gives a minimum of 20 with a maximum of 10.
                ocx.ViewPortMinX = value;
            }
        }
        
        [DispId(1073938717)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float ViewPortMinY
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ViewPortMinY", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.ViewPortMinY;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ViewPortMinY", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.ViewPortMinY = value;
            }
        }
        
        /// <summary>
        /// Same rules as ViewPortMinX. Setting the maximums before the minimums reverses which
        /// intermediate mix the control sees, but the wrapper itself does not care about the order.
        /// </summary>
        [DispId(1073938718)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float ViewPortMaxX
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ViewPortMaxX", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.ViewPortMaxX;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ViewPortMaxX", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.ViewPortMaxX = value;
            }
        }
        
        [DispId(1073938719)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float ViewPortMaxY
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ViewPortMaxY", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.ViewPortMaxY;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ViewPortMaxY", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.ViewPortMaxY = value;
            }
        }
        
        /// <summary>
        /// Back to short, so no fractional value can be passed. An int literal above 32767 will not
        /// compile without a cast, and an unchecked cast wraps: (short)40000 becomes -25536.
        /// </summary>
        [DispId(1073938720)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual short TILEMODE
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TILEMODE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.TILEMODE;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TILEMODE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.TILEMODE = value;
            }
        }
        
        /// <summary>
        /// A float property between short ones. Types vary from member to member in this class, so
        /// callers need to check each signature rather than infer it from the neighbouring members.
        /// </summary>
        [DispId(1073938721)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float TRACEWID
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TRACEWID", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.TRACEWID;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TRACEWID", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.TRACEWID = value;
            }
        }
        
        /// <summary>
        /// Another short forwarded as is. Reading it and writing the same value back costs two
        /// calls to the control.
        /// </summary>
        [DispId(1073938722)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual short TREEDEPTH
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TREEDEPTH", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.TREEDEPTH;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TREEDEPTH", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.TREEDEPTH = value;
            }
        }
        
        /// <summary>
        /// The only string property here. The wrapper does not test the value for null or empty
        /// text, so either one is handed to the control unchanged, and the control's handling
        /// decides the outcome.
        /// </summary>
        [DispId(1073938723)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual string UCSName
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSName", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The string reference from ocx is returned directly. The wrapper does not trim it
                // or replace a null with an empty string.
                return ocx.UCSName;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSName", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.UCSName = value;
            }
        }
        
        /// <summary>
        /// UCSORGx, UCSORGy and UCSORGz are three separate float components. Setting a full triple
        /// takes three calls, and the wrapper keeps no combined point, so partly updated values
        /// exist between those calls.
        /// </summary>
        [DispId(1073938724)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float UCSORGx
        {
            // Each component read is its own call, so a caller that builds a point from x, y and z
            // makes three reads.
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSORGx", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.UCSORGx;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSORGx", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.UCSORGx = value;
            }
        }
        
        [DispId(1073938725)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float UCSORGy
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSORGy", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.UCSORGy;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSORGy", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.UCSORGy = value;
            }
        }
        
        [DispId(1073938726)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float UCSORGz
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSORGz", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.UCSORGz;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSORGz", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.UCSORGz = value;
            }
        }
        
        /// <summary>
        /// UCSXDIRx to UCSXDIRz and UCSYDIRx to UCSYDIRz are six more independent floats. Nothing
        /// here normalizes them or relates one to another, so values such as 2, 0, 0 are forwarded
        /// exactly as written.
        /// </summary>
        [DispId(1073938727)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float UCSXDIRx
        {
            // The getter returns the control's current component even if the other two components
            // were just changed, because nothing is grouped in this layer.
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSXDIRx", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.UCSXDIRx;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSXDIRx", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.UCSXDIRx = value;
            }
        }
        
        [DispId(1073938728)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float UCSXDIRy
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSXDIRy", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.UCSXDIRy;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSXDIRy", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.UCSXDIRy = value;
            }
        }
        
        [DispId(1073938729)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float UCSXDIRz
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSXDIRz", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.UCSXDIRz;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSXDIRz", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.UCSXDIRz = value;
            }
        }
        
        /// <summary>
        /// The Y-direction components follow the same rules as the X-direction ones above: each
        /// component is read or written alone.
        /// </summary>
        [DispId(1073938730)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float UCSYDIRx
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSYDIRx", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.UCSYDIRx;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSYDIRx", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.UCSYDIRx = value;
            }
        }
        
        [DispId(1073938731)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float UCSYDIRy
        {
            // A null ocx makes this getter throw before any other component is touched, so a loop
            // that reads all six components stops at the first one.
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSYDIRy", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.UCSYDIRy;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSYDIRy", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.UCSYDIRy = value;
            }
        }
        
        [DispId(1073938732)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float UCSYDIRz
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSYDIRz", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.UCSYDIRz;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UCSYDIRz", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.UCSYDIRz = value;
            }
        }
        
        /// <summary>
        /// A short like TILEMODE. No enum is defined in this class, so callers pass and receive raw
        /// short values.
        /// </summary>
        [DispId(1073938733)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual short UNITMODE
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UNITMODE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.UNITMODE;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("UNITMODE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.UNITMODE = value;
            }
        }
        
        /// <summary>
        /// USERI1 through USERI5 are five short properties with consecutive dispatch identifiers.
        /// Each value lives only in the control, so a value set here comes back through the same
        /// getter and not from a wrapper field.
        /// </summary>
        [DispId(1073938734)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual short USERI1
        {
            // If ocx is replaced elsewhere in the class, later reads return the new control's
            // value, since no earlier value is stored here.
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERI1", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.USERI1;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERI1", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.USERI1 = value;
            }
        }
        
        [DispId(1073938735)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual short USERI2
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERI2", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.USERI2;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERI2", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.USERI2 = value;
            }
        }
        
        [DispId(1073938736)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual short USERI3
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERI3", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.USERI3;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERI3", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.USERI3 = value;
            }
        }
        
        /// <summary>
        /// Overriding one of these properties in a subclass changes only that member. The others
        /// keep calling ocx directly.
        /// </summary>
        [DispId(1073938737)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual short USERI4
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERI4", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.USERI4;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERI4", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.USERI4 = value;
            }
        }
        
        [DispId(1073938738)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual short USERI5
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERI5", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.USERI5;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERI5", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.USERI5 = value;
            }
        }
        
        /// <summary>
        /// USERR1 through USERR4 are four float properties that follow the short-valued USERI
        /// group. A float goes in and a float comes out, with no conversion by the wrapper.
        /// </summary>
        [DispId(1073938739)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float USERR1
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERR1", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.USERR1;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERR1", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.USERR1 = value;
            }
        }
        
        [DispId(1073938740)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float USERR2
        {
            // Same null check as every other getter, so reading any USERR value before ocx is set
            // throws InvalidActiveXStateException naming that property.
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERR2", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.USERR2;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERR2", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.USERR2 = value;
            }
        }
        
        [DispId(1073938741)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float USERR3
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERR3", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.USERR3;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERR3", AxHost.ActiveXInvokeKind.PropertySet);
                }
                ocx.USERR3 = value;
            }
        }
        
        [DispId(1073938742)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual float USERR4
        {
            get
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERR4", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return ocx.USERR4;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("USERR4", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Last forwarding member. A property added after it needs its own null check, a
                // DispId that matches the control and the same attributes to behave like the rest.
                ocx.USERR4 = value;
            }
        }
    }
}
