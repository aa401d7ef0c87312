/*
 * Exposes named values of a hosted ActiveX control as .NET properties on AxDXFReader, a Windows
 * Forms AxHost wrapper. Every property follows the same shape. The getter reads the same-named
 * member of ocx and returns it unchanged, and the setter writes the incoming value straight to
 * that member, with no conversion, caching or range check in between. Before either step, each
 * accessor tests ocx for null and throws AxHost.InvalidActiveXStateException naming the property
 * and the kind of access, so callers can use these properties only once ocx holds the control.
 * Each one is hidden from the property browser and from designer code serialization, so values are
 * read and written only from code at run time.
 */
namespace AxDXFREADER2lib
{
    public partial class AxDXFReader : System.Windows.Forms.AxHost
    {
        /// <summary>
        /// ANGBASE carries a float, so the value crosses to ocx in single precision. A caller
        /// holding a double must cast it, and digits beyond about seven significant places are
        /// lost: the double 0.1 becomes the nearest float, which widened back to double reads
        /// 0.100000001490116.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1073938558)]
        [System.ComponentModel.Browsable(false)]
        public virtual float ANGBASE
        {
            get
            {
                // The null test comes before any use of ocx. Without it, the next line would fail
                // with a NullReferenceException that names no property. The exception below
                // reports ANGBASE together with PropertyGet.
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ANGBASE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ANGBASE;
            }
            set
            {
                // The setter repeats the same guard but passes PropertySet, so a failed write can
                // be told apart from a failed read by the access kind the exception carries.
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ANGBASE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ANGBASE = value;
            }
        }

        /// <summary>
        /// ANGDIR is a 16-bit short, so it holds -32768 to 32767. A constant such as 1 converts
        /// implicitly because it fits, but an int variable needs an explicit cast. An unchecked
        /// cast of a variable holding 40000 wraps to 40000 - 65536 = -25536 before ever reaching
        /// ocx.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938559)]
        [System.ComponentModel.Browsable(false)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short ANGDIR
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ANGDIR", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The value comes from ocx on every read and nothing is cached here, so two reads
                // can differ if the control has changed the value in between.
                return this.ocx.ANGDIR;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ANGDIR", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ANGDIR = value;
            }
        }

        /// <summary>
        /// The order of the three attributes differs from one property to the next in this file,
        /// which has no effect: C# applies the same attributes whatever order they are listed in.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        [System.Runtime.InteropServices.DispId(1073938560)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short ATTDIA
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ATTDIA", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ATTDIA;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ATTDIA", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The setter passes value through unchanged. Any range checking on this short
                // happens outside this wrapper, so an out-of-range number is not rejected here.
                this.ocx.ATTDIA = value;
            }
        }

        /// <summary>
        /// ATTMODE is declared virtual, so a subclass can override it to add checks. An override
        /// that skips the ocx null test and reads ocx directly would raise NullReferenceException
        /// instead of InvalidActiveXStateException.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        [System.Runtime.InteropServices.DispId(1073938561)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short ATTMODE
        {
            get
            {
                if ((this.ocx == null))
                {
                    // "ATTMODE" is a string literal, not nameof. Renaming the property therefore
                    // means changing this text and the one in the setter by hand, or the exception
                    // will report the old name.
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ATTMODE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ATTMODE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ATTMODE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ATTMODE = value;
            }
        }

        /// <summary>
        /// Browsable(false) keeps ATTREQ out of the Properties window. Hidden serialization stops
        /// the forms designer from emitting an assignment for it in generated code, so no
        /// design-time value is persisted with the form.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1073938562)]
        [System.ComponentModel.Browsable(false)]
        public virtual short ATTREQ
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ATTREQ", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // If ocx itself throws while ATTREQ is read, that exception reaches the caller
                // unchanged. There is no try/catch here, and the state test only covers a null
                // ocx.
                return this.ocx.ATTREQ;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ATTREQ", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ATTREQ = value;
            }
        }

        /// <summary>
        /// The DispId attribute gives the dispatch identifier for this member. In this file the
        /// number rises by one per property, from ANGBASE at 1073938558 to DIMDEC at 1073938594,
        /// which is 36 steps across 37 properties.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938563)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.ComponentModel.Browsable(false)]
        public virtual short AUNITS
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AUNITS", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AUNITS;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AUNITS", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Assigning a value equal to the current one still makes the call into ocx. This
                // setter does no comparison and raises no change notification.
                this.ocx.AUNITS = value;
            }
        }

        /// <summary>
        /// Like the other short properties, AUPREC's getter returns whatever 16-bit value ocx
        /// holds, including negative ones. The wrapper applies no mapping between numbers and
        /// meanings.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1073938564)]
        public virtual short AUPREC
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AUPREC", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AUPREC;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AUPREC", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AUPREC = value;
            }
        }

        /// <summary>
        /// Reading BLIPMODE while ocx is null throws rather than returning a default such as 0.
        /// Code that queries properties before the control exists must catch
        /// InvalidActiveXStateException or wait until ocx is set.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938565)]
        [System.ComponentModel.Browsable(false)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short BLIPMODE
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("BLIPMODE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.BLIPMODE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("BLIPMODE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // No lock or thread check surrounds this write. Any thread affinity of the
                // underlying control is not enforced by this wrapper, so callers decide which
                // thread touches it.
                this.ocx.BLIPMODE = value;
            }
        }

        /// <summary>
        /// CELTSCALE passes a float both ways. Special values such as NaN or infinity are not
        /// filtered here and reach ocx exactly as given.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        [System.Runtime.InteropServices.DispId(1073938566)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual float CELTSCALE
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CELTSCALE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CELTSCALE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CELTSCALE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CELTSCALE = value;
            }
        }

        /// <summary>
        /// CHAMFERA through CHAMFERD are four separate float properties with DispIds 1073938567 to
        /// 1073938570. Each has its own guard and its own call into ocx, and setting one does not
        /// touch the others in this wrapper.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        [System.Runtime.InteropServices.DispId(1073938567)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual float CHAMFERA
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CHAMFERA", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CHAMFERA;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CHAMFERA", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CHAMFERA = value;
            }
        }

        /// <summary>
        /// The CHAMFERB setter writes only this.ocx.CHAMFERB. A caller that wants several chamfer
        /// values changed together must assign each one, and a throw partway through leaves the
        /// earlier assignments already made.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938568)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.ComponentModel.Browsable(false)]
        public virtual float CHAMFERB
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CHAMFERB", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CHAMFERB;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CHAMFERB", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CHAMFERB = value;
            }
        }

        /// <summary>
        /// Comparing floats returned here with == is exact. A value set from a double and read back
        /// can differ from that double by rounding, for example 0.3 returns as about 0.30000001192.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938569)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.ComponentModel.Browsable(false)]
        public virtual float CHAMFERC
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CHAMFERC", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CHAMFERC;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CHAMFERC", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CHAMFERC = value;
            }
        }

        /// <summary>
        /// As with the other floats, float.MaxValue or negative numbers pass straight through.
        /// Whether ocx accepts them is not decided in this wrapper.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.ComponentModel.Browsable(false)]
        [System.Runtime.InteropServices.DispId(1073938570)]
        public virtual float CHAMFERD
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CHAMFERD", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CHAMFERD;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CHAMFERD", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CHAMFERD = value;
            }
        }

        /// <summary>
        /// The null test runs on every call rather than once. If ocx is set back to null after
        /// creation, these accessors start throwing again.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        [System.Runtime.InteropServices.DispId(1073938571)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short CMLJUST
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CMLJUST", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CMLJUST;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CMLJUST", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CMLJUST = value;
            }
        }

        /// <summary>
        /// CMLSCALE is typed short here, so only whole numbers in -32768..32767 can be passed. A
        /// fractional value must be converted by the caller, and (short)1.5 truncates to 1.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1073938572)]
        [System.ComponentModel.Browsable(false)]
        public virtual short CMLSCALE
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CMLSCALE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CMLSCALE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CMLSCALE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CMLSCALE = value;
            }
        }

        /// <summary>
        /// CMLSTYLE is the first string property in this file. The getter returns the reference ocx
        /// gives back and the setter forwards value as is, with no null, empty or length check in
        /// this wrapper.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938573)]
        [System.ComponentModel.Browsable(false)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual string CMLSTYLE
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CMLSTYLE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Nothing here substitutes an empty string for a missing value, so callers should
                // not assume a non-null result before calling string methods on it.
                return this.ocx.CMLSTYLE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CMLSTYLE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CMLSTYLE = value;
            }
        }

        /// <summary>
        /// The setter's value is already a short, so conversions happen at the call site. Adding
        /// two shorts yields an int, so COORDS = a + b needs (short)(a + b) to compile.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1073938574)]
        public virtual short COORDS
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("COORDS", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.COORDS;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("COORDS", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.COORDS = value;
            }
        }

        /// <summary>
        /// InvalidActiveXStateException is raised only by the null test here. A catch for it around
        /// DELOBJ access will not see errors raised inside ocx, because those are not converted
        /// into it.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1073938575)]
        [System.ComponentModel.Browsable(false)]
        public virtual short DELOBJ
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DELOBJ", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DELOBJ;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DELOBJ", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DELOBJ = value;
            }
        }

        /// <summary>
        /// DIMALT begins a run of DIM-prefixed properties that share the same guard-then-forward
        /// shape. Within that run they differ only in member name, .NET type and DispId.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938576)]
        [System.ComponentModel.Browsable(false)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMALT
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALT", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMALT;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALT", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMALT = value;
            }
        }

        /// <summary>
        /// DIMALTD is a short at DispId 1073938577. It is distinct from DIMALTTD below even though
        /// the names differ by a single letter.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938577)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.ComponentModel.Browsable(false)]
        public virtual short DIMALTD
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALTD", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMALTD;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALTD", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMALTD = value;
            }
        }

        /// <summary>
        /// DIMALTF is the only float among the DIMALT-prefixed properties. Its neighbours are
        /// shorts, so copying code between them means changing the type as well as every occurrence
        /// of the name.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        [System.Runtime.InteropServices.DispId(1073938578)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual float DIMALTF
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALTF", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMALTF;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALTF", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMALTF = value;
            }
        }

        /// <summary>
        /// DIMALTTD (DispId 1073938579) and DIMALTD (DispId 1073938577) are separate members. When
        /// a block is copied, the name must be updated in the property, both ocx calls and both
        /// exception strings, or reads and writes will land on the wrong member.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        [System.Runtime.InteropServices.DispId(1073938579)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMALTTD
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALTTD", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMALTTD;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALTTD", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMALTTD = value;
            }
        }

        /// <summary>
        /// DIMALTTZ at 1073938580 and DIMALTZ at 1073938582 are likewise near-identical names for
        /// different members of ocx, so mistyping one compiles silently if both exist on ocx.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938580)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.ComponentModel.Browsable(false)]
        public virtual short DIMALTTZ
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALTTZ", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMALTTZ;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALTTZ", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMALTTZ = value;
            }
        }

        /// <summary>
        /// The setter returns nothing, so it cannot signal that a value was not taken. The only way
        /// to see what ocx now holds is to read DIMALTU back.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938581)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.ComponentModel.Browsable(false)]
        public virtual short DIMALTU
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALTU", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMALTU;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALTU", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMALTU = value;
            }
        }

        [System.ComponentModel.Browsable(false)]
        [System.Runtime.InteropServices.DispId(1073938582)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMALTZ
        {
            // A debugger watch window also runs this getter. Inspecting DIMALTZ before ocx is set
            // therefore shows the InvalidActiveXStateException instead of a value.
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALTZ", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMALTZ;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMALTZ", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMALTZ = value;
            }
        }

        /// <summary>
        /// DIMAPOST is a string. Assigning null forwards null to ocx, and nothing here turns it
        /// into an empty string first.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.ComponentModel.Browsable(false)]
        [System.Runtime.InteropServices.DispId(1073938583)]
        public virtual string DIMAPOST
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMAPOST", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMAPOST;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMAPOST", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The string reference is handed over as received. How ocx stores or marshals it
                // is outside this setter, which does no trimming or copying of its own.
                this.ocx.DIMAPOST = value;
            }
        }

        /// <summary>
        /// DIMASO at DispId 1073938584 follows the plain short pattern. The guard then the forward
        /// means a read or write never reaches ocx while ocx is null.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938584)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.ComponentModel.Browsable(false)]
        public virtual short DIMASO
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMASO", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMASO;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMASO", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMASO = value;
            }
        }

        /// <summary>
        /// DIMASZ takes a float. A literal like 0.18 in C# is a double, so the assignment needs
        /// 0.18f or a cast, or the compiler reports an implicit-conversion error.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938585)]
        [System.ComponentModel.Browsable(false)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual float DIMASZ
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMASZ", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMASZ;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMASZ", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMASZ = value;
            }
        }

        /// <summary>
        /// DIMAUNIT is a short. A value read from it can be written straight back without
        /// conversion, since getter and setter share the same type.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1073938586)]
        public virtual short DIMAUNIT
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMAUNIT", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMAUNIT;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMAUNIT", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMAUNIT = value;
            }
        }

        /// <summary>
        /// DIMBLK, DIMBLK1 and DIMBLK2 are three separate string members with consecutive DispIds
        /// 1073938587 to 1073938589. Setting DIMBLK here does not assign DIMBLK1 or DIMBLK2.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938587)]
        [System.ComponentModel.Browsable(false)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual string DIMBLK
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMBLK", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMBLK;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMBLK", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMBLK = value;
            }
        }

        /// <summary>
        /// DIMBLK1 reports "DIMBLK1" in its exceptions. Copying DIMBLK's block without updating
        /// this literal would make failures point at the wrong property.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1073938588)]
        [System.ComponentModel.Browsable(false)]
        public virtual string DIMBLK1
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMBLK1", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMBLK1;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMBLK1", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMBLK1 = value;
            }
        }

        /// <summary>
        /// DIMBLK2 has its own getter and setter call into ocx. Clearing it, for example with an
        /// empty string, affects only this member as far as this wrapper is concerned.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.ComponentModel.Browsable(false)]
        [System.Runtime.InteropServices.DispId(1073938589)]
        public virtual string DIMBLK2
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMBLK2", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMBLK2;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMBLK2", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMBLK2 = value;
            }
        }

        /// <summary>
        /// DIMCEN accepts any float, including zero and negative numbers. The sign is passed to ocx
        /// untouched, since there is no clamp or absolute value here.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938590)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.ComponentModel.Browsable(false)]
        public virtual float DIMCEN
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMCEN", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMCEN;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMCEN", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMCEN = value;
            }
        }

        /// <summary>
        /// DIMCLRD, DIMCLRE and DIMCLRT are three short properties with DispIds 1073938591 to
        /// 1073938593. Each is read and written separately through ocx.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938591)]
        [System.ComponentModel.Browsable(false)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMCLRD
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMCLRD", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMCLRD;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMCLRD", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMCLRD = value;
            }
        }

        /// <summary>
        /// DIMCLRE's setter throws with PropertySet when ocx is null. Code that sets several of
        /// these values in a row stops at the first one, leaving none of the later ones assigned.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        [System.Runtime.InteropServices.DispId(1073938592)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMCLRE
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMCLRE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMCLRE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMCLRE", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMCLRE = value;
            }
        }

        /// <summary>
        /// DIMCLRT takes a short, so an int variable must be cast. An unchecked cast of 65535 gives
        /// -1, which this wrapper forwards without complaint.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938593)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.ComponentModel.Browsable(false)]
        public virtual short DIMCLRT
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMCLRT", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMCLRT;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMCLRT", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMCLRT = value;
            }
        }

        /// <summary>
        /// DIMDEC, at DispId 1073938594, is the last property in this file. A constant like 4
        /// converts to short implicitly because it fits the range, while an int variable still
        /// needs a cast.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1073938594)]
        [System.ComponentModel.Browsable(false)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMDEC
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMDEC", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // As elsewhere, the getter returns the short from ocx directly. Any value ocx
                // holds, in or out of whatever range callers expect, comes back unmodified.
                return this.ocx.DIMDEC;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DIMDEC", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMDEC = value;
            }
        }
    }
}
