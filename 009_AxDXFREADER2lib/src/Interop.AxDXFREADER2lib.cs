/*
 * Exposes an ActiveX drawing control to Windows Forms code as typed .NET properties, each of which
 * forwards its read or write to the ocx object. Every property except Font first tests ocx for
 * null and throws InvalidActiveXStateException naming the property and whether a get or a set
 * failed, so no call reaches a missing object. Most values pass through unchanged, while
 * AxesColor, MouseIcon and Font are converted between .NET types and OLE colour, picture and font
 * types by AxHost helpers on each access. Font alone falls back to the base control and never
 * throws, and hDC alone has no setter. All of these properties are marked hidden from designer
 * serialization, so values set in the designer are not written into designer-generated code.
 */
namespace AxDXFREADER2lib
{
    /// <summary>
    /// DXFReader
    /// </summary>
    public partial class AxDXFReader : System.Windows.Forms.AxHost
    {
        /// <summary>
        /// TranslationY Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027106)]
        public virtual float TranslationY
        {
            // Reads straight from ocx on every access with nothing cached in this class, so two
            // reads return whatever the control reports at each moment.
            get
            {
                // A null ocx leaves nothing to call; failing here with a named exception replaces
                // the NullReferenceException that the return line would otherwise raise.
                if ((ocx == null))
                {
                    // The exception carries the property name and ActiveXInvokeKind.PropertyGet,
                    // so a handler can tell which property failed and that it was a read.
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TranslationY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TranslationY;
            }
            // Writes go directly to ocx with no range check in this wrapper, so any float,
            // including NaN or an infinity, is handed to the control unchanged.
            set
            {
                if ((ocx == null))
                {
                    // The only difference from the getter's guard is
                    // ActiveXInvokeKind.PropertySet, which marks the failure as a write.
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TranslationY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.TranslationY = value;
            }
        }
        
        /// <summary>
        /// RotationAngle Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027105)]
        public virtual float RotationAngle
        {
            // RotationAngle is a float read from ocx as is; this wrapper does no unit conversion,
            // so the angle unit is whatever the control itself uses.
            get
            {
                // Same null guard as every other non-Font property; it must stay ahead of the ocx
                // call, or a missing control surfaces as a NullReferenceException instead.
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RotationAngle", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.RotationAngle;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RotationAngle", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The value is assigned without validation or read-back, so reading RotationAngle
                // afterwards shows what the control actually kept.
                this.ocx.RotationAngle = value;
            }
        }
        
        /// <summary>
        /// BaseY Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027104)]
        public virtual double BaseY
        {
            // BaseY is the only double-typed property in this file; its siblings PictureBaseY and
            // TranslationY are float, so it keeps full double precision on both read and write.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("BaseY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // No narrowing happens here: the double from ocx is returned as is.
                return this.ocx.BaseY;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("BaseY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // A double passed in reaches ocx without conversion in this wrapper.
                this.ocx.BaseY = value;
            }
        }
        
        /// <summary>
        /// PictureBaseY Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027103)]
        public virtual float PictureBaseY
        {
            // PictureBaseY is float unlike BaseY, so calling code copying one into the other needs
            // an explicit cast that rounds, for example 0.1 becomes about 0.100000001 as a float.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PictureBaseY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PictureBaseY;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PictureBaseY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The float is forwarded as given, with no link kept to BaseY.
                this.ocx.PictureBaseY = value;
            }
        }
        
        /// <summary>
        /// PlotScale Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027102)]
        public virtual float PlotScale
        {
            // PlotScale is passed through without any check for zero or negative values, so
            // guarding such input is left to the caller or the control.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotScale", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PlotScale;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotScale", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Assigns the scale in a single call to ocx; nothing here triggers a redraw.
                this.ocx.PlotScale = value;
            }
        }
        
        /// <summary>
        /// PaletteWindowLeft Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027101)]
        public virtual int PaletteWindowLeft
        {
            // PaletteWindowLeft and PaletteWindowTop are the only int properties in this file that
            // can be written; hDC is also int but read-only.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PaletteWindowLeft", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PaletteWindowLeft;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PaletteWindowLeft", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The int is forwarded unchanged, so negative positions are not rejected by this
                // wrapper.
                this.ocx.PaletteWindowLeft = value;
            }
        }
        
        /// <summary>
        /// PaletteWindowTop Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027100)]
        public virtual int PaletteWindowTop
        {
            // Read and written separately from PaletteWindowLeft, so moving both coordinates takes
            // two independent calls to ocx.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PaletteWindowTop", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PaletteWindowTop;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PaletteWindowTop", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PaletteWindowTop = value;
            }
        }
        
        /// <summary>
        /// PictureScaleX Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027099)]
		public virtual float PictureScaleX
        {
			// PictureScaleX and PictureScaleY are separate floats; this wrapper does not tie them
			// together, so equal scaling means setting both.
			get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PictureScaleX", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
				return this.ocx.PictureScaleX;
			}
			set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PictureScaleX", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
				// Stores only the X factor; PictureScaleY is left as it was.
				this.ocx.PictureScaleX = value;
			}
        }

        /// <summary>
        /// PictureScaleY Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027098)]
        public virtual float PictureScaleY
        {
			// Same read path as PictureScaleX, returning the Y factor alone.
			get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PictureScaleY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
				return this.ocx.PictureScaleY;
			}
			set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PictureScaleY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
				// Setting Y alone can leave X and Y unequal, since nothing here syncs them.
				this.ocx.PictureScaleY = value;
			}
        }
        
        /// <summary>
        /// PlotPenWidth Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027097)]
        public virtual short PlotPenWidth
        {
            // PlotPenWidth is a short, so values are limited to -32768 through 32767.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotPenWidth", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PlotPenWidth;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotPenWidth", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // A caller holding an int must cast; an unchecked cast of 40000 wraps to -25536
                // before it reaches this setter.
                this.ocx.PlotPenWidth = value;
            }
        }
        
        /// <summary>
        /// MaxY Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027096)]
        public virtual float MaxY
        {
            // MaxY and MinY are forwarded independently; nothing here keeps MinY at or below MaxY.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MaxY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MaxY;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MaxY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Writing MaxY below the current MinY is not prevented here; the order in which a
                // caller sets the two bounds is left to the caller.
                this.ocx.MaxY = value;
            }
        }
        
        /// <summary>
        /// MinY Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027095)]
        public virtual float MinY
        {
            // Reads the lower bound on its own, so a pair of reads of MinY and MaxY is two
            // separate calls to ocx.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MinY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MinY;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MinY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Like MaxY, forwarded with no comparison against the other bound.
                this.ocx.MinY = value;
            }
        }
        
        /// <summary>
        /// Version Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027094)]
        public virtual string Version
        {
            // Version is a read-write string here, passed both ways without trimming or checks.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Version", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Version;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Version", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The setter hands the string, null included, straight to ocx.
                this.ocx.Version = value;
            }
        }
        
        /// <summary>
        /// AutoRedraw Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027093)]
        public virtual bool AutoRedraw
        {
            // AutoRedraw is a plain bool flag forwarded in both directions.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AutoRedraw", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AutoRedraw;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AutoRedraw", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Only the flag is set; this wrapper starts no drawing itself.
                this.ocx.AutoRedraw = value;
            }
        }
        
        /// <summary>
        /// PlotMarginLeft Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027092)]
        public virtual float PlotMarginLeft
        {
            // The four PlotMargin properties share one pattern and are each a separate round trip
            // to ocx, so setting all four is four calls in the order the caller writes them.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotMarginLeft", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PlotMarginLeft;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotMarginLeft", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Forwards the left margin only; the other three margins are untouched.
                this.ocx.PlotMarginLeft = value;
            }
        }
        
        /// <summary>
        /// PlotMarginRight Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027091)]
        public virtual float PlotMarginRight
        {
            // Same read path as PlotMarginLeft for the right-hand margin.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotMarginRight", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PlotMarginRight;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotMarginRight", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // No check against PlotMarginLeft is made, so margins that overlap are not
                // rejected here.
                this.ocx.PlotMarginRight = value;
            }
        }
        
        /// <summary>
        /// PlotMarginTop Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027090)]
        public virtual float PlotMarginTop
        {
            // Reads the top margin on its own.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotMarginTop", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PlotMarginTop;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotMarginTop", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Writes the top margin independently of PlotMarginBottom.
                this.ocx.PlotMarginTop = value;
            }
        }
        
        /// <summary>
        /// PlotMarginBottom Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027089)]
        public virtual float PlotMarginBottom
        {
            // Last of the four margins, with the same guard and pass-through.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotMarginBottom", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PlotMarginBottom;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotMarginBottom", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The bottom margin value is forwarded unchanged.
                this.ocx.PlotMarginBottom = value;
            }
        }
        
        /// <summary>
        /// ShowPlotMargins Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027088)]
        public virtual bool ShowPlotMargins
        {
            // ShowPlotMargins is a bool toggle, kept separate from the four margin values it
            // relates to.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowPlotMargins", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ShowPlotMargins;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowPlotMargins", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Changing this flag does not alter the margin values themselves.
                this.ocx.ShowPlotMargins = value;
            }
        }
        
        /// <summary>
        /// AxesColor Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027087)]
        [System.Runtime.InteropServices.ComAliasName("System.UInt32")]
        public virtual System.Drawing.Color AxesColor
        {
            // AxesColor is the only property here typed System.Drawing.Color; the getter builds a
            // new Color from the control's OLE colour number on each read.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AxesColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // GetColorFromOleColor reads the number in 0x00BBGGRR order, so for example
                // 0x000000FF becomes pure red, red 255, green 0, blue 0.
                return System.Windows.Forms.AxHost.GetColorFromOleColor(this.ocx.AxesColor);
            }
            // The setter performs the reverse conversion before writing.
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AxesColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // GetOleColorFromColor packs the Color back into 0x00BBGGRR; Color.FromArgb(255,
                // 0, 128) gives 0x008000FF, and the Color's alpha channel is not carried into the
                // number.
                this.ocx.AxesColor = System.Windows.Forms.AxHost.GetOleColorFromColor(value);
            }
        }
        
        /// <summary>
        /// ShowAxes Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027086)]
        public virtual bool ShowAxes
        {
            // ShowAxes is a bool toggle with the same guard-then-forward shape as the other flags.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowAxes", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ShowAxes;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowAxes", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ShowAxes = value;
            }
        }
        
        /// <summary>
        /// ShowBasePoint Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027085)]
        public virtual bool ShowBasePoint
        {
            // ShowBasePoint is forwarded in the same way, with no link to the BaseY coordinate
            // kept in this wrapper.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowBasePoint", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ShowBasePoint;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowBasePoint", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ShowBasePoint = value;
            }
        }
        
        /// <summary>
        /// ShowGrid Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027084)]
        public virtual bool ShowGrid
        {
            // ShowGrid reads the flag straight from ocx.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowGrid", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ShowGrid;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowGrid", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Only the flag is assigned; no redraw is requested here.
                this.ocx.ShowGrid = value;
            }
        }
        
        /// <summary>
        /// DrawingComment Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027083)]
        public virtual string DrawingComment
        {
            // DrawingComment is a read-write string passed through unchanged.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawingComment", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DrawingComment;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawingComment", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Whatever string is given, null included, goes to ocx as is.
                this.ocx.DrawingComment = value;
            }
        }
        
        /// <summary>
        /// ShowLimits Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027082)]
        public virtual bool ShowLimits
        {
            // ShowLimits is another independent bool toggle.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowLimits", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ShowLimits;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowLimits", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Forwarded without touching MinY or MaxY.
                this.ocx.ShowLimits = value;
            }
        }
        
        /// <summary>
        /// MouseIcon Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027081)]
		[System.Runtime.InteropServices.ComAliasName("stdole.StdPicture")]
        public virtual System.Drawing.Image MouseIcon
        {
			// MouseIcon converts between the control's OLE picture and a System.Drawing.Image in
			// both directions.
			get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MouseIcon", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
				// GetPictureFromIPicture turns the picture from ocx into an Image on each read, so
				// the result is a fresh object rather than a live link to the control.
				return ((System.Drawing.Image)(System.Windows.Forms.AxHost.GetPictureFromIPicture(this.ocx.MouseIcon)));
			}
			// The setter converts before assigning, mirroring the getter.
			set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MouseIcon", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
				// GetIPictureFromPicture builds an OLE picture from the Image, which is then cast
				// to stdole.StdPicture before being assigned to ocx.MouseIcon.
				ocx.MouseIcon = ((stdole.StdPicture)(System.Windows.Forms.AxHost.GetIPictureFromPicture(value)));
			}
        }
        
        /// <summary>
        /// Font Property
        /// </summary>
		[System.Runtime.InteropServices.ComAliasName("stdole.StdFont")]
        [System.Runtime.InteropServices.DispId(-512)]
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[System.ComponentModel.Browsable(true)]
        public override System.Drawing.Font Font
        {
			// Unlike every other property here, Font never throws for a missing ocx; it falls back
			// to base.Font instead.
			get
            {
				// Both tests are needed: ocx must exist to be called, and PropsValid() must return
				// true before the control's properties are read, otherwise the inherited font is
				// reported.
				if ((ocx != null) 
							&& PropsValid())
                {
					// GetFontFromIFont converts the control's OLE font into a System.Drawing.Font
					// on each read.
					return ((System.Drawing.Font)(System.Windows.Forms.AxHost.GetFontFromIFont(this.ocx.Font)));
				}
				else
                {
					// Taken whenever ocx is null or PropsValid() is false, so early reads still
					// return a usable font.
					return base.Font;
				}
			}
			// The setter never throws: base.Font is updated first in every case, so a font set
			// before ocx exists is still kept on the base control.
			set
            {
				base.Font = value;
                // The control's own font is updated only when ocx is present; otherwise only
                // base.Font holds the new value.
                if ((ocx != null))
                {
					// The .NET font is converted with GetIFontFromFont and cast to stdole.StdFont
					// for the assignment.
					ocx.Font = ((stdole.StdFont)(System.Windows.Forms.AxHost.GetIFontFromFont(value)));
				}
			}
        }
        
        /// <summary>
        /// ToolTipText Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027080)]
        public virtual string ToolTipText
        {
            // ToolTipText is a plain string read from ocx.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ToolTipText", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ToolTipText;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ToolTipText", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The text is passed through without length or null checks.
                this.ocx.ToolTipText = value;
            }
        }

        
        /// <summary>
        /// PlotAspectRatio Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027079)]
		public virtual float PlotAspectRatio
        {
			// PlotAspectRatio and DisplayAspectRatio are separate floats, and this wrapper keeps
			// no relation between them.
			get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotAspectRatio", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
				return this.ocx.PlotAspectRatio;
			}
			set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotAspectRatio", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
				// A zero or negative ratio is forwarded unchecked.
				this.ocx.PlotAspectRatio = value;
			}
        }

        /// <summary>
        /// DisplayAspectRatio Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027078)]
        public virtual float DisplayAspectRatio
        {
			// Reads the display ratio independently of PlotAspectRatio.
			get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DisplayAspectRatio", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
				return this.ocx.DisplayAspectRatio;
			}
			set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DisplayAspectRatio", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
				// Setting this does not change PlotAspectRatio.
				this.ocx.DisplayAspectRatio = value;
			}
        }
        
        /// <summary>
        /// CurrentColor Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027077)]
        [System.ComponentModel.Browsable(false)]
        public virtual short CurrentColor
        {
            // CurrentColor is a short, not a System.Drawing.Color like AxesColor, so no OLE colour
            // conversion applies and the raw number passes through; Browsable(false) also keeps it
            // out of the property grid.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CurrentColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CurrentColor;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CurrentColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The short is forwarded unchanged, with no range mapping.
                this.ocx.CurrentColor = value;
            }
        }
        
        /// <summary>
        /// CurrentTextStyle Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027076)]
        [System.ComponentModel.Browsable(false)]
        public virtual string CurrentTextStyle
        {
            // CurrentTextStyle is a string hidden from the property grid as well as from
            // serialization.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CurrentTextStyle", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CurrentTextStyle;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CurrentTextStyle", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The style name is assigned as given, with no check that such a style exists.
                this.ocx.CurrentTextStyle = value;
            }
        }
        
        /// <summary>
        /// PlotOriginX Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027075)]
        public virtual float PlotOriginX
        {
			// PlotOriginX and PlotOriginY are separate floats, so moving the origin takes two
			// calls.
			get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotOriginX", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
				return this.ocx.PlotOriginX;
			}
			set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotOriginX", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
				// Updates only the X coordinate of the origin.
				this.ocx.PlotOriginX = value;
			}
		}

        /// <summary>
        /// PlotOriginY Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027074)]
        public virtual float PlotOriginY
        {
            // Same read path as PlotOriginX for the Y coordinate.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotOriginY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PlotOriginY;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotOriginY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Setting Y leaves PlotOriginX unchanged.
                this.ocx.PlotOriginY = value;
            }
        }
        
        /// <summary>
        /// hDC Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027073)]
        public virtual int hDC
        {
            // hDC has only a getter, so assigning it is a compile-time error; the int is read
            // fresh from ocx on each access.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("hDC", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Returns the int as reported, with no conversion to a handle type in this
                // wrapper.
                return this.ocx.hDC;
            }
        }
        
        /// <summary>
        /// DrawMode Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1745027072)]
        public virtual short DrawMode
        {
            // DrawMode is a short passed through in both directions, with no enumeration or range
            // check here.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DrawMode;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Any short, including negative values, is forwarded unchanged.
                this.ocx.DrawMode = value;
            }
        }
        
        /// <summary>
        /// CELWEIGHT Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1073938873)]
        [System.ComponentModel.Browsable(false)]
        public virtual short CELWEIGHT
        {
            // CELWEIGHT, CSHADOW and CEPSNID are all short, hidden from the property grid and from
            // serialization, and use DispIds from a different numeric range than the other
            // properties.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CELWEIGHT", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CELWEIGHT;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CELWEIGHT", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Forwards the short as given, under the same null guard as the others.
                this.ocx.CELWEIGHT = value;
            }
        }
        
        /// <summary>
        /// CSHADOW Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1073938874)]
        [System.ComponentModel.Browsable(false)]
        public virtual short CSHADOW
        {
            // Same pattern as CELWEIGHT, reading a short straight from ocx.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CSHADOW", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CSHADOW;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CSHADOW", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Assigned without validation, like its two neighbours.
                this.ocx.CSHADOW = value;
            }
        }
        
        /// <summary>
        /// CEPSNID Property
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispId(1073938875)]
        [System.ComponentModel.Browsable(false)]
        public virtual short CEPSNID
        {
            // Last of the three short properties, with the identical guard-then-forward shape.
            get
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CEPSNID", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CEPSNID;
            }
            set
            {
                if ((ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CEPSNID", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The value goes to ocx unchanged; a null ocx is caught by the guard above with
                // PropertySet as the kind.
                this.ocx.CEPSNID = value;
            }
        }
    }
}
