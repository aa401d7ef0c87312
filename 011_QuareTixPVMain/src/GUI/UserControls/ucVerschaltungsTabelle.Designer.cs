using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Properties;
using Infragistics.Win;
using Infragistics.Win.Misc;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace QuareTix.PV.Main.GUI.UserControls
{
    public class ucVerschaltungsTabelle : UserControl, IVerschaltungsContainer
    {
        private const int RowHeight = 25;

        #region private Variables

        private IInverterView _inverterView;

        private PvSystem _verschaltung;
        private VerschaltungsListe _verschaltungsListe;
        private PvField.ModuleAreaList _modulareas;
        private PvField.ModuleAreaList _allModulareas;

        private List<DdItem> _companyList;
        private Dictionary<Guid, List<DdItem>> _nameListForCompany;
        #endregion

        #region Public Properties

        public IInverterView InverterView
        {
            get { return _inverterView; }
            set { _inverterView = value; }
        }

        #endregion

        public ucVerschaltungsTabelle()
        {
            this.InitializeComponent();

            _mainGrpBox.ContentAreaAppearance.BorderColor = Main.ProgramConfiguration.ColorsPV.Instance.BottomPanelsBordersToolBars;
            _panAddWr.BackColor = System.Drawing.Color.FromArgb(240, 240, 240);

            _picWrAdd.Left = VerschaltungsLayout.TableMinMargin;
            _lblAddWr.Left = _picWrAdd.Left + _picWrAdd.Width;
        }

        #region public Methods

        public void LoadTable(PvField.ModuleAreaList modulareas, PvSystem verschaltung, VerschaltungsListe verschaltungsListe, PvField.ModuleAreaList allAreas)
        {
            _pnlClientArea.AutoScroll = false;

            _modulareas = modulareas;
            _verschaltung = verschaltung;
            _verschaltungsListe = verschaltungsListe;
            _allModulareas = allAreas;

            var resultList = new List<Control>();

            var hdrVerschaltung = new UcHeaderVerschaltung(_verschaltungsListe, _allModulareas);
            hdrVerschaltung.AddItems(modulareas, verschaltung);

            resultList.Add(hdrVerschaltung);
            resultList.Add(new Panel { Height = 10 });
            resultList.AddRange(getWrTabelle(verschaltung));

            var oldControls = new List<Control>();
            foreach (Control old in _pnlClientArea.ClientArea.Controls)
                oldControls.Add(old);

            _pnlClientArea.ClientArea.Controls.Clear();

            // A change in one of the old controls may have started this reload (their handlers
            // call it), so they are disposed once the current event has finished.
            foreach (Control old in oldControls)
            {
                if (old == this._panAddWr)
                    continue;
                if (IsHandleCreated)
                    BeginInvoke(new Action(old.Dispose));
                else
                    old.Dispose();
            }

            this._pnlClientArea.ResumeLayout(true);

            int height = 0;

            for (int i = resultList.Count - 1; 0 <= i; i--)
            {
                Control c = resultList[i];
                _pnlClientArea.ClientArea.Controls.Add(c);
                c.Dock = DockStyle.Top;
                height += c.Height;
            }

            if (modulareas.Count == 1 && (!verschaltungsIsValid || verschaltung.Count < 3))
            {
                height += getWrAddControl();
            }

            this._pnlClientArea.ClientSize = new Size(VerschaltungsLayout.TableMinMargin + VerschaltungsLayout.TableWidth + VerschaltungsLayout.TableRightMargin, height);
            this._mainGrpBox.Size = new Size(this._pnlClientArea.ClientSize.Width + 4, height + 4);

            _pnlClientArea.AutoScroll = true;
        }

        public void ChangedVerschaltung()
        {
            _inverterView.ChangedVerschaltung(_verschaltung); 
        }

        public void LoadPruefung()
        {
            foreach (Control item in _pnlClientArea.ClientArea.Controls)
            {
                if (item is UcHeaderVerschaltung)
                    (item as UcHeaderVerschaltung).LoadPruefung();

                if (item is UcWrRow)
                    (item as UcWrRow).LoadPruefung();

                if (item is UcMpp)
                    (item as UcMpp).LoadPruefung();
            }
        }

        #endregion

        #region private Methods ------------------------

        public void LoadTable()
        {
            this.LoadTable(this._modulareas, this._verschaltung, this._verschaltungsListe, this._allModulareas);
        }

        private int getWrAddControl()
        {
            this._pnlClientArea.ClientArea.Controls.Add(this._panAddWr);
            this._panAddWr.Dock = DockStyle.Bottom;

            return this._panAddWr.Height + 5; 
        }

        private Control getWrHeader(int nr)
        {
            Color fColor = Color.FromArgb(41, 105, 163);
            Panel pan = new Panel { ForeColor = fColor, Height = 20 };

            var p = new Point(VerschaltungsLayout.TableMinMargin, 4);
            string sh = string.Format(Resources.RS_Wechselrichter.ToUpper() + " " + "{0}", nr.ToString());
            var lbl = new Label { Text = sh, Location = p, AutoSize = true, };

            pan.Controls.Add(lbl);

            return pan; 
        }

        public List<DdItem> CompanyList
        {
            get { return _companyList ?? (_companyList = new DatabaseWrapper().CompanyList(onlyWithFavorites)); }
            set
            {
                if (value == null)
                    _nameListForCompany = null;
                _companyList = value;
            }
        }

        private bool onlyWithFavorites
        {
            get
            {
                var f = new Favorites();
                return f.OnlyWithFavoritesInv;
            }
        }

        public Dictionary<Guid, List<DdItem>> NameListForCompany
        {
            get
            {
                return _nameListForCompany ?? (_nameListForCompany = new Dictionary<Guid, List<DdItem>>());
            }
            set
            {
                _nameListForCompany = value;
            }
        }

        public void AddCompany(Guid comp, PvField.ModuleAreaList areaList)
        {
            if (!this.NameListForCompany.ContainsKey(comp))
            {
                var inverter = new DatabaseWrapper().InverterNamen(comp, onlyWithFavorites, areaList);

                this.NameListForCompany.Add(comp, inverter);
            }
        }

        private IEnumerable<Control> getWrTabelle(PvSystem verschaltung)
        {
            var result = new List<Control>();

            if (!verschaltungsIsValid) 
                return result;

            foreach (WrObj wrObj in verschaltung)
            {
                result.Add(this.getWrHeader(verschaltung.IndexOf(wrObj) + 1));

                UcWrRow wrR = new UcWrRow(this._verschaltungsListe, this._allModulareas);
                wrR.LoadWr(wrObj, verschaltung, this);
                result.Add(wrR);

                var inv = wrObj.Inverter;

                if (inv.HasAnyParallelbetrieb || inv.HasSpecialDimensioningRule)
                {
                    var uR = new UcWrSpecialRow(this._verschaltungsListe, this._allModulareas);
                    uR.LoadWr(wrObj, inv.HasAnyParallelbetrieb, inv.HasSpecialDimensioningRule, this);
                    result.Add(uR);
                }

                foreach (MPPTracker mpp in wrObj.MppListe)
                {
                    UcMpp uMpp = new UcMpp(this._verschaltungsListe, this._allModulareas);
                    uMpp.LoadMpp(mpp, wrObj, verschaltung, this);
                    result.Add(uMpp);
                }

                result.Add(new Panel { BackColor = Color.White, Height = RowHeight });
            }

            return result;
        }

        private bool verschaltungsIsValid
        {
            get { return this._verschaltung != null; }
        }

        private void _picWrAdd_Click(object sender, EventArgs e)
        {
            if (verschaltungsIsValid)
            {
                _verschaltungsListe.NewWr(_verschaltung, _modulareas[0].ModulfeldId);
            }
            else
            {
                _verschaltung = _verschaltungsListe.New(_allModulareas, _modulareas[0].ModulfeldId);
            }

            this.LoadTable();

            this._inverterView.ChangedVerschaltung(_verschaltung);
        }

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
			this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance underneathButtonsPanelAppearance43 = new Infragistics.Win.Appearance();
            this._panAddWr = new System.Windows.Forms.Panel();
            this._lblAddWr = new System.Windows.Forms.Label();
            this._picWrAdd = new System.Windows.Forms.PictureBox();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this._mainGrpBox = new Infragistics.Win.Misc.UltraGroupBox();
            this._pnlClientArea = new Infragistics.Win.Misc.UltraPanel();
            this._panAddWr.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._picWrAdd)).BeginInit();
            this.tableLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._mainGrpBox)).BeginInit();
            this._mainGrpBox.SuspendLayout();
            this._pnlClientArea.ClientArea.SuspendLayout();
            this._pnlClientArea.SuspendLayout();
            this.SuspendLayout();
            // 
            // _panAddWr
            // 
            this._panAddWr.BackColor = System.Drawing.SystemColors.ButtonHighlight;
            this._panAddWr.Controls.Add(this._lblAddWr);
            this._panAddWr.Controls.Add(this._picWrAdd);
            this._panAddWr.Dock = System.Windows.Forms.DockStyle.Bottom;
            this._panAddWr.Location = new System.Drawing.Point(0, 147);
            this._panAddWr.Name = "_panAddWr";
            this._panAddWr.Size = new System.Drawing.Size(554, 23);
            this._panAddWr.TabIndex = 0;
            // 
            // _lblAddWr
            // 
            this._lblAddWr.AutoSize = true;
            this._lblAddWr.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this._lblAddWr.Location = new System.Drawing.Point(165, 5);
            this._lblAddWr.Name = "_lblAddWr";
            this._lblAddWr.Size = new System.Drawing.Size(110, 13);
            this._lblAddWr.TabIndex = 1;
            this._lblAddWr.Text = QuareTix.PV.Main.Properties.Resources.RS_NeuerWechselrichter;
            // 
            // _picWrAdd
            // 
            this._picWrAdd.Cursor = System.Windows.Forms.Cursors.Hand;
            this._picWrAdd.Image = global::QuareTix.PV.Main.Images.Plus;
            this._picWrAdd.Location = new System.Drawing.Point(145, 3);
            this._picWrAdd.Name = "_picWrAdd";
            this._picWrAdd.Size = new System.Drawing.Size(20, 20);
            this._picWrAdd.TabIndex = 0;
            this._picWrAdd.TabStop = false;
            this.toolTip1.SetToolTip(this._picWrAdd, QuareTix.PV.Main.Properties.Resources.RS_NeuerWechselrichter);
            this._picWrAdd.Click += new System.EventHandler(this._picWrAdd_Click);
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 564F));
            this.tableLayoutPanel1.Controls.Add(this._mainGrpBox, 0, 0);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 1;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(564, 176);
            this.tableLayoutPanel1.TabIndex = 1;
            // 
            // _mainGrpBox
            // 
            this._mainGrpBox.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.Rounded3;
            underneathButtonsPanelAppearance43.BorderColor = System.Drawing.SystemColors.ControlDark;
            this._mainGrpBox.ContentAreaAppearance = underneathButtonsPanelAppearance43;
            this._mainGrpBox.Controls.Add(this._pnlClientArea);
            this._mainGrpBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this._mainGrpBox.Location = new System.Drawing.Point(0, 0);
            this._mainGrpBox.Margin = new System.Windows.Forms.Padding(0);
            this._mainGrpBox.Name = "_mainGrpBox";
            this._mainGrpBox.Size = new System.Drawing.Size(564, 176);
            this._mainGrpBox.TabIndex = 2;
            // 
            // _pnlClientArea
            // 
            this._pnlClientArea.AutoSize = true;
            this._pnlClientArea.ClientArea.Controls.Add(this._panAddWr);
            this._pnlClientArea.Location = new System.Drawing.Point(3, 3);
            this._pnlClientArea.Margin = new System.Windows.Forms.Padding(0);
            this._pnlClientArea.Name = "_pnlClientArea";
            this._pnlClientArea.Size = new System.Drawing.Size(554, 170);
            this._pnlClientArea.TabIndex = 1;
            this._pnlClientArea.AutoScroll = true;
            // 
            // ucVerschaltungsTabelle
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Margin = new System.Windows.Forms.Padding(0);
            this.Name = "ucVerschaltungsTabelle";
            this.Size = new System.Drawing.Size(564, 176);
            this._panAddWr.ResumeLayout(false);
            this._panAddWr.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._picWrAdd)).EndInit();
            this.tableLayoutPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._mainGrpBox)).EndInit();
            this._mainGrpBox.ResumeLayout(false);
            this._mainGrpBox.PerformLayout();
            this._pnlClientArea.ClientArea.ResumeLayout(false);
            this._pnlClientArea.ResumeLayout(false);
            this._pnlClientArea.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private Panel _panAddWr;
        private Label _lblAddWr;
        private PictureBox _picWrAdd;
        private IContainer components;
        private ToolTip toolTip1;
        private TableLayoutPanel tableLayoutPanel1;
        private UltraGroupBox _mainGrpBox;
        private UltraPanel _pnlClientArea;
    }
}
