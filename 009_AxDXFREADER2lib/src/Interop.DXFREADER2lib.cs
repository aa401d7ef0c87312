/*
 * Exposes values held by a hosted ActiveX control as typed .NET properties on a Windows Forms
 * AxHost subclass. Every property takes the same path: the accessor checks that the ocx field is
 * set. If it is not, the accessor throws AxHost.InvalidActiveXStateException with the property
 * name and whether a get or a set was attempted; otherwise it forwards the read or write straight
 * to the ocx object. This class keeps no state of its own beyond that reference, so each access
 * reaches the control afresh, and ocx must be assigned before any property here is touched.
 * Attributes hide every property from the designer's grid and from generated designer code.
 */
namespace AxDXFREADER2lib
{
    using System.ComponentModel;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    /// <summary>
    /// DXFReader
    /// </summary>
    public partial class AxDXFReader : AxHost
    {
        
        /// <summary>
        /// DispIdAttribute ties this property to the control's dispatch member with that id. The
        /// ids in this class are distinct and rise by one per property in declaration order, from
        /// DIMZIN through PEXTMAXy, so a property added among them needs an id that none of the
        /// others uses.
        /// </summary>
        [DispIdAttribute(1073938632)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DIMZIN
        {
            // Each read goes to the ocx object every time and nothing is cached here, so two reads
            // in a row return whatever the control holds at each moment.
            get
            {
                if ((this.ocx == null))
                {
                    // Throwing instead of returning a default keeps a missing control from passing
                    // as a real value. For example, reading DIMZIN while ocx is null throws with
                    // "DIMZIN" and PropertyGet rather than handing back 0.
                    throw new AxHost.InvalidActiveXStateException("DIMZIN", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DIMZIN;
            }
            // The setter checks ocx on its own, apart from the getter. A compound statement such
            // as DIMZIN += 1 runs the getter and then the setter, so both checks apply and either
            // one can throw.
            set
            {
                if ((this.ocx == null))
                {
                    // When ocx is null, the incoming value is not kept anywhere in this class, so
                    // a value assigned before the control is available is lost along with the
                    // exception.
                    throw new AxHost.InvalidActiveXStateException("DIMZIN", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DIMZIN = value;
            }
        }
        
        /// <summary>
        /// Browsable(false) keeps DISPSILH out of the property grid, and
        /// DesignerSerializationVisibility.Hidden stops the designer from writing an assignment
        /// into generated form code. Any value must therefore be set in code at run time, once ocx
        /// is available.
        /// </summary>
        [DispIdAttribute(1073938633)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DISPSILH
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DISPSILH", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The short comes back exactly as ocx reports it; no range check or conversion
                // happens on this side.
                return this.ocx.DISPSILH;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DISPSILH", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Any short from -32768 to 32767 passes through, because the wrapper does not
                // compare the value against a set of allowed values.
                this.ocx.DISPSILH = value;
            }
        }
        
        /// <summary>
        /// Because the property is virtual, a subclass can override DRAGMODE, for instance to check
        /// values first. An override that does not call base must repeat the ocx null check, or a
        /// null ocx surfaces as a NullReferenceException instead of InvalidActiveXStateException.
        /// </summary>
        [DispIdAttribute(1073938634)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short DRAGMODE
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DRAGMODE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DRAGMODE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DRAGMODE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Arithmetic on a short yields an int in C#, so a caller writes DRAGMODE =
                // (short)(DRAGMODE + 1). Starting from 32767, that wraps to -32768 in an unchecked
                // context and throws OverflowException in a checked one, before this setter runs.
                this.ocx.DRAGMODE = value;
            }
        }
        
        /// <summary>
        /// DWGCODEPAGE is the first string property in the class. Its value moves to and from the
        /// control with no trimming, parsing, empty check or null check in this class.
        /// </summary>
        [DispIdAttribute(1073938635)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual string DWGCODEPAGE
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DWGCODEPAGE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The string is returned as ocx gives it, with no substitution, so any empty or
                // missing value is left for the caller to handle.
                return this.ocx.DWGCODEPAGE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    // The set path uses PropertySet, so the exception message for a failed write
                    // differs from that of a failed read of the same property.
                    throw new AxHost.InvalidActiveXStateException("DWGCODEPAGE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DWGCODEPAGE = value;
            }
        }
        
        /// <summary>
        /// LASTSAVEDBY, like every property in this class, has both a getter and a setter, so it is
        /// writable through the wrapper whatever the control then does with the value.
        /// </summary>
        [DispIdAttribute(1073938636)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual string LASTSAVEDBY
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LASTSAVEDBY", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.LASTSAVEDBY;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LASTSAVEDBY", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.LASTSAVEDBY = value;
            }
        }
        
        /// <summary>
        /// CurrentElevation is a float, which holds about seven significant digits. A double must
        /// be cast on assignment: for example, (float)12.3456789 stores about 12.34568.
        /// </summary>
        [DispIdAttribute(1073938637)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual float CurrentElevation
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CurrentElevation", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The float is returned as is; assigning it to a double widens exactly, so no
                // further precision is lost on the read side.
                return this.ocx.CurrentElevation;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CurrentElevation", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The float is written exactly as given; any rounding already happened at the
                // caller's cast.
                this.ocx.CurrentElevation = value;
            }
        }
        
        /// <summary>
        /// EXTMAXx, EXTMAXy and EXTMAXz are three separate properties with separate dispatch ids.
        /// Reading a full triple takes three calls, each with its own ocx check, and there is no
        /// combined accessor that reads them together.
        /// </summary>
        [DispIdAttribute(1073938638)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual double EXTMAXx
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXTMAXx", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // This property is a double, so full precision passes in both directions and,
                // unlike the LIM properties, no cast is needed.
                return this.ocx.EXTMAXx;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXTMAXx", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.EXTMAXx = value;
            }
        }
        
        /// <summary>
        /// Written independently of EXTMAXx and EXTMAXz, so changing one leaves the other two as
        /// the control holds them.
        /// </summary>
        [DispIdAttribute(1073938639)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual double EXTMAXy
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXTMAXy", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.EXTMAXy;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXTMAXy", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.EXTMAXy = value;
            }
        }
        
        /// <summary>
        /// Completes the EXTMAX group; an exception here after the x and y reads have succeeded
        /// leaves the caller with a partial triple.
        /// </summary>
        [DispIdAttribute(1073938640)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual double EXTMAXz
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXTMAXz", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.EXTMAXz;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXTMAXz", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.EXTMAXz = value;
            }
        }
        
        /// <summary>
        /// No property here is checked against another, so EXTMINx may be set larger than EXTMAXx
        /// without any error from this class.
        /// </summary>
        [DispIdAttribute(1073938641)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual double EXTMINx
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXTMINx", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.EXTMINx;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXTMINx", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.EXTMINx = value;
            }
        }
        
        /// <summary>
        /// This is a double passed straight through, like EXTMINx and EXTMINz.
        /// </summary>
        [DispIdAttribute(1073938642)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual double EXTMINy
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXTMINy", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.EXTMINy;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXTMINy", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.EXTMINy = value;
            }
        }
        
        /// <summary>
        /// The last of the EXTMIN group; it follows the same get and set path as the other five EXT
        /// properties.
        /// </summary>
        [DispIdAttribute(1073938643)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual double EXTMINz
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXTMINz", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.EXTMINz;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXTMINz", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.EXTMINz = value;
            }
        }
        
        /// <summary>
        /// FILLETRAD is a float, so negative values and zero reach the control unchanged; this
        /// wrapper rejects nothing.
        /// </summary>
        [DispIdAttribute(1073938644)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual float FILLETRAD
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("FILLETRAD", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Each read re-enters the control, so a caller wanting one consistent value across
                // several uses should read it once into a local.
                return this.ocx.FILLETRAD;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("FILLETRAD", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.FILLETRAD = value;
            }
        }
        
        /// <summary>
        /// FILLMODE is a short and is forwarded as a plain number; callers pass whatever values the
        /// control accepts.
        /// </summary>
        [DispIdAttribute(1073938645)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short FILLMODE
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("FILLMODE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The getter checks ocx before reading; an instance whose ocx has not been set can
                // never reach this return.
                return this.ocx.FILLMODE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("FILLMODE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.FILLMODE = value;
            }
        }
        
        /// <summary>
        /// HANDLING, like the other short properties, needs an explicit cast when assigned from an
        /// int expression, for example HANDLING = (short)someInt.
        /// </summary>
        [DispIdAttribute(1073938646)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short HANDLING
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("HANDLING", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.HANDLING;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("HANDLING", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.HANDLING = value;
            }
        }
        
        /// <summary>
        /// HANDSEED is typed as a string, so this class does no numeric parsing or formatting of
        /// it; the text goes to the control as given.
        /// </summary>
        [DispIdAttribute(1073938647)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual string HANDSEED
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("HANDSEED", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.HANDSEED;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("HANDSEED", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.HANDSEED = value;
            }
        }
        
        /// <summary>
        /// INSBASEx is a double like the EXT properties, so copying EXTMINx into it needs no cast
        /// and loses nothing.
        /// </summary>
        [DispIdAttribute(1073938648)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual double INSBASEx
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("INSBASEx", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.INSBASEx;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("INSBASEx", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.INSBASEx = value;
            }
        }
        
        /// <summary>
        /// This is a double passed straight through, like INSBASEx and INSBASEz.
        /// </summary>
        [DispIdAttribute(1073938649)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual double INSBASEy
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("INSBASEy", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.INSBASEy;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("INSBASEy", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.INSBASEy = value;
            }
        }
        
        /// <summary>
        /// The last of the three INSBASE properties; each has its own dispatch id and its own null
        /// checks.
        /// </summary>
        [DispIdAttribute(1073938650)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual double INSBASEz
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("INSBASEz", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.INSBASEz;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("INSBASEz", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.INSBASEz = value;
            }
        }
        
        /// <summary>
        /// LIMCHECK is a short; any value in the short range is sent on to the control without
        /// checking.
        /// </summary>
        [DispIdAttribute(1073938651)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short LIMCHECK
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LIMCHECK", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.LIMCHECK;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LIMCHECK", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.LIMCHECK = value;
            }
        }
        
        /// <summary>
        /// LIMMAXx is a float, so copying EXTMAXx into it needs an explicit (float) cast that
        /// narrows the value. For example, 0.1 becomes 0.100000001490116 when read back as a
        /// double.
        /// </summary>
        [DispIdAttribute(1073938652)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual float LIMMAXx
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LIMMAXx", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Comparisons between this value and a double EXT value can differ by the float
                // rounding shown above, even when the same number was assigned to both.
                return this.ocx.LIMMAXx;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LIMMAXx", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.LIMMAXx = value;
            }
        }
        
        /// <summary>
        /// A float like LIMMAXx; the same narrowing applies to anything assigned from a double.
        /// </summary>
        [DispIdAttribute(1073938653)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual float LIMMAXy
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LIMMAXy", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.LIMMAXy;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LIMMAXy", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.LIMMAXy = value;
            }
        }
        
        /// <summary>
        /// Reading LIMMINx into a double widens exactly, but the value already carries whatever
        /// single-precision rounding it had when it was set.
        /// </summary>
        [DispIdAttribute(1073938654)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual float LIMMINx
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LIMMINx", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.LIMMINx;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LIMMINx", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.LIMMINx = value;
            }
        }
        
        /// <summary>
        /// A float passed straight through; no relation to LIMMAXy is enforced here.
        /// </summary>
        [DispIdAttribute(1073938655)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual float LIMMINy
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LIMMINy", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.LIMMINy;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LIMMINy", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.LIMMINy = value;
            }
        }
        
        /// <summary>
        /// LTSCALE is a float and is not range-checked, so zero or negative values are passed on as
        /// they are.
        /// </summary>
        [DispIdAttribute(1073938656)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual float LTSCALE
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LTSCALE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.LTSCALE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LTSCALE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.LTSCALE = value;
            }
        }
        
        /// <summary>
        /// LUNITS is forwarded as a raw short; this class defines no named constants or enum for
        /// its values.
        /// </summary>
        [DispIdAttribute(1073938657)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short LUNITS
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LUNITS", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.LUNITS;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LUNITS", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.LUNITS = value;
            }
        }
        
        /// <summary>
        /// LUPREC is a short, so a computed int must be cast to short before it is assigned, and
        /// any overflow is decided at that cast.
        /// </summary>
        [DispIdAttribute(1073938658)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short LUPREC
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LUPREC", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.LUPREC;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LUPREC", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.LUPREC = value;
            }
        }
        
        /// <summary>
        /// MAXACTVP follows the same checked get and set as every short property here.
        /// </summary>
        [DispIdAttribute(1073938659)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short MAXACTVP
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("MAXACTVP", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MAXACTVP;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("MAXACTVP", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.MAXACTVP = value;
            }
        }
        
        /// <summary>
        /// MENU is a string property; the value is sent to and read from the control verbatim.
        /// </summary>
        [DispIdAttribute(1073938660)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual string MENU
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("MENU", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MENU;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("MENU", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.MENU = value;
            }
        }
        
        /// <summary>
        /// MIRRTEXT is passed as a short rather than a bool, so any short value, not only 0 and 1,
        /// reaches the control.
        /// </summary>
        [DispIdAttribute(1073938661)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short MIRRTEXT
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("MIRRTEXT", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MIRRTEXT;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("MIRRTEXT", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.MIRRTEXT = value;
            }
        }
        
        /// <summary>
        /// ORTHOMODE is likewise a short, with no restriction to particular values in this wrapper.
        /// </summary>
        [DispIdAttribute(1073938662)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short ORTHOMODE
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ORTHOMODE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ORTHOMODE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ORTHOMODE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ORTHOMODE = value;
            }
        }
        
        /// <summary>
        /// OSMODE is forwarded as a single short; this class does not split it into parts or check
        /// it.
        /// </summary>
        [DispIdAttribute(1073938663)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short OSMODE
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("OSMODE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.OSMODE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("OSMODE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.OSMODE = value;
            }
        }
        
        /// <summary>
        /// PDMODE is a short sent through without any range or value check.
        /// </summary>
        [DispIdAttribute(1073938664)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual short PDMODE
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PDMODE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PDMODE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PDMODE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PDMODE = value;
            }
        }
        
        /// <summary>
        /// PDSIZE is a float, so a double argument needs a cast, and negative values are not
        /// filtered here.
        /// </summary>
        [DispIdAttribute(1073938665)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual float PDSIZE
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PDSIZE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PDSIZE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PDSIZE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PDSIZE = value;
            }
        }
        
        /// <summary>
        /// PELEVATION is a float and shares CurrentElevation's single precision, so the two round a
        /// given double the same way.
        /// </summary>
        [DispIdAttribute(1073938666)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual float PELEVATION
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PELEVATION", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PELEVATION;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PELEVATION", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PELEVATION = value;
            }
        }
        
        /// <summary>
        /// PEXTMAXx is a double, and both of its accessors throw InvalidActiveXStateException when
        /// ocx is null.
        /// </summary>
        [DispIdAttribute(1073938667)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual double PEXTMAXx
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PEXTMAXx", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PEXTMAXx;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PEXTMAXx", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PEXTMAXx = value;
            }
        }
        
        /// <summary>
        /// PEXTMAXy is the last property in the class and follows the same pattern, with the
        /// highest dispatch id, 1073938668.
        /// </summary>
        [DispIdAttribute(1073938668)]
        [Browsable(false)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual double PEXTMAXy
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PEXTMAXy", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Like every getter here, this reads live from ocx and returns the double
                // unchanged.
                return this.ocx.PEXTMAXy;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PEXTMAXy", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The write reaches the control directly; nothing in this class records that it
                // happened.
                this.ocx.PEXTMAXy = value;
            }
        }
    }
}
