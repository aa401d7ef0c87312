/*
 * A UserControl that shows one photovoltaic wiring setup split into an inverter part (aTeilWR) and
 * up to three wiring parts, each bound to one of three inverter objects. Callers set AreaList
 * first, then the WRObj properties, because each inverter setter looks up that inverter's
 * connected module areas in AreaList to compute the part's sizing factor. The click and
 * double-click handlers are fanned out to this control and all four parts, and
 * SetClickEvent/SetDoubleClickEvent extend them to every nested child control. Hovering a picture
 * box whose Tag names an inverter opens a modal check dialog for that inverter.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.GUI
{
    public class AbstractVerschaltungsbox : UserControl
    {
        /// <summary>
        /// Wiring passed to the check dialog as the only entry of its list.
        /// </summary>
        private AutomaticPvSystem _Verschaltung;
        /// <summary>
        /// Source of module areas for the sizing factor and the check dialog; must be set before
        /// any WRObj setter runs.
        /// </summary>
        private ModuleAreaList _AreaList;

        /// <summary>
        /// The four parts are created in the constructor and never replaced, so the properties
        /// below can dereference them at any time after construction.
        /// </summary>
        protected TeilVerschaltung aTeilVS;
        protected TeilWR aTeilWR;
        protected TeilVerschaltung aTeilVS1;
        protected TeilVerschaltung aTeilVS2;

        private EventHandler _vsClickEvent;
        private EventHandler _doubleClickEvent;

        private FormVSUeberpruefung _formVSUeberpruefung;

        private WrObj _wrObj1, _wrObj2, _wrObj3;

        public Dictionary<Guid, System.Drawing.Color> ModulFeldFarbe
        {
            // Only aTeilVS holds the colours; aTeilVS1 and aTeilVS2 are not affected.
            get { return aTeilVS.ModulFeldFarbe; }
            set { aTeilVS.ModulFeldFarbe = value; }
        }

        public EventHandler VSClickEvent
        {
            get { return _vsClickEvent; }
            set
            {
                // Each assignment adds the handler to this control's own Click as well as passing
                // it to all four parts.
                base.Click += value;
                aTeilWR.ClickEvent = value;
                aTeilVS.ClickEvent = value;
                aTeilVS1.ClickEvent = value;
                aTeilVS2.ClickEvent = value;
                _vsClickEvent = value;
            }
        }

        public EventHandler DoubleClickEvent
        {
            get { return _doubleClickEvent; }
            set
            {
                base.DoubleClick += value;
                aTeilWR.DoubleClickEvent = value;
                aTeilVS.DoubleClickEvent = value;
                aTeilVS1.DoubleClickEvent = value;
                aTeilVS2.DoubleClickEvent = value;
                _doubleClickEvent = value;
            }
        }

        public AutomaticPvSystem Verschaltung
        {
            get { return _Verschaltung; }
            set { _Verschaltung = value; }
        }

        public ModuleAreaList AreaList
        {
            get { return _AreaList; }
            set { _AreaList = value; }
        }

        public WrObj WRObj1
        {
            get
            {
                return _wrObj1;
            }
            set
            {
                _wrObj1 = value;
                aTeilWR.WR = value;
                aTeilVS.WR = value;
                // The value must not be null, and its connected area IDs are resolved through
                // AreaList before ValidationWr computes the factor.
                aTeilVS.Dimensionierungsfaktor = new ValidationWr(value, AreaList.AreaList(value.ConnectedModulAreaIDs)).Dimensionierungsfaktor;
            }
        }

        public WrObj WRObj2
        {
            get
            {
                return _wrObj2;
            }
            set
            {
                _wrObj2 = value;
                // The second and third inverters only drive their wiring part; only the first
                // inverter is also shown in aTeilWR.
                aTeilVS1.WR = value;
                aTeilVS1.Dimensionierungsfaktor = new ValidationWr(value, AreaList.AreaList(value.ConnectedModulAreaIDs)).Dimensionierungsfaktor;
            }
        }

        public WrObj WRObj3
        {
            get
            {
                return _wrObj3;
            }
            set
            {
                _wrObj3 = value;
                aTeilVS2.WR = value;
                aTeilVS2.Dimensionierungsfaktor = new ValidationWr(value, AreaList.AreaList(value.ConnectedModulAreaIDs)).Dimensionierungsfaktor;
            }
        }


        public AbstractVerschaltungsbox()
        {
            // The designer code then assigns a fresh Container, which Dispose later releases.
            components = null;
            InitializeComponent();

            this.aTeilVS = new TeilVerschaltung();
            this.aTeilWR = new TeilWR();
            this.aTeilVS1 = new TeilVerschaltung();
            this.aTeilVS2 = new TeilVerschaltung();
        }

        /// <summary>
        /// A virtual factory; derived classes can override it to return an instance of their own
        /// type.
        /// </summary>
        public virtual AbstractVerschaltungsbox ErzeugeVerschaltungsbox()
        {
            return new AbstractVerschaltungsbox();
        }

        public virtual void Adapt()
        {
        }

        /// <summary>
        /// Walks the whole child tree depth first, so controls nested at any level also raise
        /// VSClickEvent; if that property is still unset, nothing is attached.
        /// </summary>
        protected void SetClickEvent(Control uc)
        {
            foreach (Control subControl in uc.Controls)
            {
                subControl.Click += this.VSClickEvent;
                if (subControl.Controls.Count > 0)
                    SetClickEvent(subControl);
            }
        }

        protected void SetDoubleClickEvent(Control uc)
        {
            foreach (Control subControl in uc.Controls)
            {
                subControl.DoubleClick += this.DoubleClickEvent;
                if (subControl.Controls.Count > 0)
                    SetDoubleClickEvent(subControl);
            }
        }

        public virtual void Load()
        {
        }

        protected void Abstract_MouseEnter(Object sender, EventArgs e)
        {
            PictureBox pictureBox = (PictureBox)sender;
            WrObj wr;
            // A Tag of 1 selects the first inverter and 2 the second; every other value, including
            // a null Tag (converted to 0), selects the third.
            switch (Convert.ToInt32(pictureBox.Tag))
            {
                case 1:
                    wr = _wrObj1;
                    break;

                case 2:
                    wr = _wrObj2;
                    break;

                default:
                    wr = _wrObj3;
                    break;
            }
            // ShowDialog blocks until the user closes the dialog, after which it is disposed
            // immediately.
            _formVSUeberpruefung = new FormVSUeberpruefung(new VerschaltungsListe { Verschaltung }, wr.WrGuid, AreaList);
            _formVSUeberpruefung.ShowDialog();
            _formVSUeberpruefung.Dispose();
        }

        #region Vom Komponenten-Designer generierter Code

        /// <summary> 
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AbstractVerschaltungsbox));
            this.panel = new System.Windows.Forms.Panel();
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            this.SuspendLayout();
            // 
            // panel
            // 
            resources.ApplyResources(this.panel, "panel");
            this.panel.Name = "panel";
            // 
            // toolTip
            // 
            this.toolTip.AutomaticDelay = 300;
            this.toolTip.AutoPopDelay = 20000;
            this.toolTip.InitialDelay = 300;
            this.toolTip.ReshowDelay = 0;
            this.toolTip.ToolTipTitle = "Produktionsanalyse:";
            // 
            // AbstractVerschaltungsbox
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel);
            this.Name = "AbstractVerschaltungsbox";
            this.ResumeLayout(false);

        }
        #endregion

        private Panel panel;
        private IContainer components;
        private ToolTip toolTip;
    }
}
