/*
 * Implements a WinForms location picker: a country combo, an optional state combo, a text filter
 * and an Infragistics grid of Location rows. User actions go to a ListPresenter, which pushes
 * lists back through SetCities, SetCountries, SetStates and the selection setters. The constructor
 * adds four unbound grid columns. InitializeLayout arranges the columns and InitializeRow fills
 * the unbound columns from the raw numeric ones. AttachPresenter must run before the user can
 * interact, because every handler dereferences _presenter. Clicking a row, releasing a key on it
 * or pressing Enter stores the row in _last and sends it to the presenter as the chosen city.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reactive;
using System.Reactive.Linq;
using System.Threading;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.CalcEngine;
using Infragistics.Win.UltraWinCalcManager;
using Infragistics.Win.UltraWinGrid;
using QuareTix.MeteoSynModul.Properties;

namespace QuareTix.MeteoSynModul
{
    public class ListView : UserControl
    {
        /// <summary>
        /// Opens the interpolation view from btnNew_Click, which passes this control as its
        /// argument.
        /// </summary>
        private readonly CreateView _createView;
        /// <summary>
        /// Location most recently chosen by click, key-up or Enter; SetSelectedCity forwards it to
        /// the presenter.
        /// </summary>
        private Location _last;

        private ListPresenter _presenter;
        private IContainer components;
        private GroupBox groupBox5;
        private ComboBox cbCountries;
        private ComboBox StatesList;
        private TextBox filter;
        private BindingSource CountriesBinding;
        private BindingSource CitiesBinding;
        private ToolStripMenuItem showInContainingFolderToolStripMenuItem;
        private Label label1;
        private GroupBox groupBox1;
        private System.Windows.Forms.Timer reselectTimer;
        private UltraGrid LocationsGrid;
        private BindingSource bindingSource1;
        private UltraCalcManager ultraCalcManager1;
        private Button btnNew;
        private ContextMenuStrip LocationContextMenu;
        private ToolStripMenuItem showInFolder;

        public ListView(CreateView createView)
        {
            _createView = createView;
            InitializeComponent();

            //fill unbound cells
            LocationsGrid.DisplayLayout.Bands[0].Columns.Add("G");
            // These unbound columns have no property behind them; InitializeRow writes their
            // values for each row, derived from Gm, Tm, GSTart and GEnd.
            LocationsGrid.DisplayLayout.Bands[0].Columns.Add("T");
            LocationsGrid.DisplayLayout.Bands[0].Columns.Add("From");
            LocationsGrid.DisplayLayout.Bands[0].Columns.Add("To");

            GuiConfigurator.Instance.ConfigureControls(this);

            // Puts the calc manager attached to the grid into manual calculation.
            ultraCalcManager1.CalcFrequency = CalcFrequency.Manual;
        }

        public void AttachPresenter(ListPresenter listPresenter)
        {
            _presenter = listPresenter;

            // Each call adds another subscription to TextChanged, so attaching twice makes every
            // filter change run twice.
            IObservable<EventPattern<EventArgs>> filterObs = Observable.FromEventPattern<EventArgs>(filter, "TextChanged");
            // Throttle waits until typing has paused for 500 ms and passes on only the last
            // change. ObserveOn then returns to the SynchronizationContext captured here, so this
            // method must be called on the UI thread for SetCities to pass its InvokeRequired
            // check.
            filterObs
                .Throttle(TimeSpan.FromMilliseconds(500))
                .ObserveOn(SynchronizationContext.Current)
                .Subscribe(l =>
                {
                    // Filters with the current text and the selected state; a null state is passed
                    // through as is.
                    SetCities(_presenter.FilterCities(filter.Text, (string) StatesList.SelectedItem));
                });
        }

        public void SetCities(List<Location> locations)
        {
            // When called from a thread other than the grid's, the list is dropped and the grid
            // keeps its old rows.
            if (LocationsGrid.InvokeRequired)
                return;

            LocationsGrid.BeginUpdate();
            LocationsGrid.DataSource = locations;
            LocationsGrid.EndUpdate();

            // The PCode column is shown only if at least one location has a non-empty PCode. An
            // empty list hides it. Because this runs after the data source is assigned, it
            // overrides the Hidden = true set in SetVisibility.
            bool anyPCode = locations.Where(l => !string.IsNullOrEmpty(l.PCode)).Any();
            LocationsGrid.DisplayLayout.Bands[0].Columns["PCode"].Hidden = !anyPCode;
        }

        public void SetCountries(ICollection<Country> countries)
        {
            CountriesBinding.DataSource = countries;
            cbCountries.DataSource = CountriesBinding;
            // Values are keyed by wmo3, which is what SetSelectedCountry matches on.
            cbCountries.ValueMember = "wmo3";
            // Needs an attached presenter; calling this before AttachPresenter fails on
            // _presenter.
            cbCountries.DisplayMember = _presenter.GetDisplayMember();
        }

        public void SetSelectedCountry(Country selectedCountry)
        {
            // A null country leaves the current combo selection untouched.
            if (!(selectedCountry is null))
                cbCountries.SelectedValue = selectedCountry.wmo3;
        }

        public void SetSelectedLocation(Location sel)
        {
            if (sel is null)
                return;

            if (LocationsGrid.Rows.Count > 0)
            {
                // Linear search by ID. The first matching row is selected and activated. If no row
                // matches, the selection is left unchanged.
                for (int i = 0; i <= LocationsGrid.Rows.Count - 1; i++)
                {
                    var cLoc = (Location) LocationsGrid.Rows[i].ListObject;
                    if (cLoc.ID == sel.ID)
                    {
                        LocationsGrid.Rows[i].Selected = true;
                        LocationsGrid.Rows[i].Activate();

                        return;
                    }
                }
            }
        }

        public void SetStates(List<string> states)
        {
            // The combo stays hidden for a null list or a list holding only null or empty strings.
            // In those cases its previous DataSource is also left in place.
            StatesList.Visible = false;
            if (!(states is null))
            {
                foreach (string state in states)
                {
                    if (!string.IsNullOrEmpty(state))
                    {
                        StatesList.Visible = true;
                        // The whole list, empty entries included, becomes the data source once one
                        // non-empty entry is found.
                        StatesList.DataSource = states;
                        break;
                    }
                }
            }
        }

        public void ShowInterpolationButton(bool withInterpolation)
        {
            btnNew.Visible = withInterpolation;
        }

        private static bool isWmo(InitializeRowEventArgs e)
        {
            try
            {
                return string.IsNullOrEmpty((string) e.Row.Cells["WmoId"].Value);
            }
            catch (Exception)
            {
                return false;
            }
        }

        private void LocationListView_Enter(object sender, EventArgs e)
        {
            // Notifies the presenter each time focus enters this control.
            _presenter.ViewIsEntered();
        }

        private void LocationsGrid_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            // Visibility, order and widths are applied inside one BeginUpdate/EndUpdate pair, so
            // the grid repaints once.
            LocationsGrid.BeginUpdate();
            SetVisibility();
            SetDisplayOrder();
            SetColWidths();

            // Overrides the designer's EditAndSelectText, so a click selects the whole row instead
            // of editing the cell.
            LocationsGrid.DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect;

            SetFormat(e);
            LocationsGrid.EndUpdate();
        }

        private void LocationsGrid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            // Only years from 1900 upward are shown. For example, GSTart 1991 gives From = 1991,
            // while 0 gives an empty cell. The casts require the cells to hold boxed int and
            // double values.
            if ((int) e.Row.Cells["GSTart"].Value > 1899)
            {
                e.Row.Cells["From"].Value = e.Row.Cells["GSTart"].Value;
            }
            else
            {
                e.Row.Cells["From"].Value = string.Empty;
            }

            if ((int) e.Row.Cells["GEnd"].Value > 1899)
            {
                e.Row.Cells["To"].Value = e.Row.Cells["GEnd"].Value;
            }
            else
            {
                e.Row.Cells["To"].Value = string.Empty;
            }

            if ((double) e.Row.Cells["Gm"].Value > 0)
            {
                // Divides by 1000 and truncates. For example, Gm 1234567.0 gives G = 1234. Zero or
                // negative values leave the cell empty.
                e.Row.Cells["G"].Value = (int) ((double) e.Row.Cells["Gm"].Value / 1000);
            }
            else
            {
                e.Row.Cells["G"].Value = string.Empty;
            }

            // Values within ±0.01 count as zero and show empty. Others are truncated toward zero:
            // 9.8 gives 9 and -2.7 gives -2.
            if (Math.Abs((double) e.Row.Cells["Tm"].Value) > 0.01) //test 0
            {
                e.Row.Cells["T"].Value = (int) (double) e.Row.Cells["Tm"].Value;
            }
            else
            {
                e.Row.Cells["T"].Value = string.Empty;
            }
        }

        private void LocationsGrid_KeyPress(object sender, KeyPressEventArgs e)
        {
            int c = 0;
            // Only these three keys need an active row; the letter search below works without one.
            if (LocationsGrid.ActiveRow == null && (e.KeyChar == '\r' || e.KeyChar == '(' || e.KeyChar == '&'))
                return;
            switch (e.KeyChar)
            {
                case '\r':
                    // Enter commits the active row as the chosen city.
                    _last = (Location) LocationsGrid.Rows[LocationsGrid.ActiveRow.Index].ListObject;
                    SetSelectedCity();
                    break;
                case '(':
                    // Moves the selection one row down; on the last row nothing happens.
                    c = LocationsGrid.ActiveRow.Index + 1;
                    if (c < LocationsGrid.Rows.Count)
                    {
                        LocationsGrid.Rows[c].Selected = true;
                        LocationsGrid.Rows[c].Activate();
                    }
                    break;
                case '&':
                    // Moves the selection one row up; on the first row nothing happens.
                    c = LocationsGrid.ActiveRow.Index - 1;
                    if (c >= 0)
                    {
                        LocationsGrid.Rows[c].Selected = true;
                        LocationsGrid.Rows[c].Activate();
                    }
                    break;
                default:
                    if (char.IsLetterOrDigit(e.KeyChar))
                    {
                        foreach (UltraGridRow r in LocationsGrid.Rows)
                        {
                            // Jumps to the first row whose Name starts with the typed letter or
                            // digit, ignoring case. If no name matches, the selection is
                            // unchanged.
                            if (r.Cells["Name"].Value.ToString().ToLower().StartsWith(e.KeyChar.ToString(), true,
                                CultureInfo.InvariantCulture))
                            {
                                r.Selected = true;
                                r.Activated = true;
                                break;
                            }
                        }
                    }
                    break;
            }
        }

        private void SetSelectedCityToIndex(int idx)
        {
            // Negative indexes are ignored.
            if (idx >= 0)
            {
                _last = (Location) LocationsGrid.Rows[idx].ListObject;
                SetSelectedCity();
            }
        }

        private void SelectedCountriesChanged()
        {
            // Clearing the filter raises TextChanged when the text was non-empty. After the 500 ms
            // throttle this causes a refilter with empty text.
            filter.Text = string.Empty;
            // A null SelectedItem casts to null and is passed to the presenter unchanged.
            _presenter.CountrySelected((Country) cbCountries.SelectedItem);
        }

        private void SetColumnsFormat(InitializeLayoutEventArgs e, string column, string format)
        {
            e.Layout.Bands[0].Columns[column].Format = format;
        }

        private void SetHAlignRight(InitializeLayoutEventArgs e, string column)
        {
            e.Layout.Bands[0].Columns[column].CellAppearance.TextHAlign = HAlign.Right;
        }

        private void SetSelectedCity()
        {
            _presenter.PropagateSelectedCity(_last);
        }

        private void SetSortComparerToDouble(InitializeLayoutEventArgs e, string column)
        {
            e.Layout.Bands[0].Columns[column].SortComparer = new DoubleComparer();
        }

        private void StatesList_SelectionChangeCommitted(object sender, EventArgs e)
        {
            // Like SelectedCountriesChanged, clearing the filter also queues a throttled refilter;
            // the direct load below runs first.
            filter.Text = string.Empty;
            List<Location> locations = _presenter.GetCitiesForState((string) StatesList.SelectedItem);
            SetCities(locations);
        }

        private void btnNew_Click(object sender, EventArgs e)
        {
            // Once ShowInterpolation returns, the help id is raised and the presenter reloads
            // cities and reselects the country, so the view reflects any new location.
            _createView.ShowInterpolation(this);
            DomainEvents.Raise(new SetHelpId { Id = "4030" });
            _presenter.RefreshCitiesModel();
            _presenter.RefreshSelectedCountryInView();
        }

        private void cbCountries_SelectionChangeCommitted(object sender, EventArgs e)
        {
            SelectedCountriesChanged();
        }

        private void contextMenuStrip1_Opening(object sender, CancelEventArgs e)
        {
            // Without an active row the menu does not open. Its item handler relies on this,
            // because it reads ActiveRow without a check.
            if (LocationsGrid.ActiveRow == null)
            {
                e.Cancel = true;
                return;
            }

            Location l = (Location) LocationsGrid.Rows[LocationsGrid.ActiveRow.Index].ListObject;
            // The menu is enabled only when the location has a file name and that file exists on
            // disk.
            LocationContextMenu.Enabled = !string.IsNullOrEmpty(l.FileName) & File.Exists(l.FileName);
        }

        private void showInContainingFolderToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Location l = (Location) LocationsGrid.Rows[LocationsGrid.ActiveRow.Index].ListObject;
            _presenter.ShowInFolder(l);
        }

        private void showInfolder_Click(object sender, EventArgs e)
        {
            // ActiveRow is non-null here because the Opening handler cancels the menu when no row
            // is active.
            _presenter.ShowInFolder((Location) LocationsGrid.Rows[LocationsGrid.ActiveRow.Index].ListObject);
        }

        private void ultraGrid1_ClickCell(object sender, ClickCellEventArgs e)
        {
            int c = e.Cell.Row.Index;
            SetSelectedCityToIndex(c);
        }

        private void LocationsGrid_KeyUp(object sender, KeyEventArgs e)
        {
            if (LocationsGrid.ActiveRow == null)
                return;

            // Any key release while a row is active reports that row. A row reached with the '('
            // or '&' keys is therefore propagated when the key comes up.
            int c = LocationsGrid.ActiveRow.Index;
            SetSelectedCityToIndex(c);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ListView));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            this.groupBox5 = new System.Windows.Forms.GroupBox();
            this.label1 = new System.Windows.Forms.Label();
            this.filter = new System.Windows.Forms.TextBox();
            this.cbCountries = new System.Windows.Forms.ComboBox();
            this.StatesList = new System.Windows.Forms.ComboBox();
            this.showInContainingFolderToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.CountriesBinding = new System.Windows.Forms.BindingSource(this.components);
            this.CitiesBinding = new System.Windows.Forms.BindingSource(this.components);
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.btnNew = new System.Windows.Forms.Button();
            this.LocationsGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.ultraCalcManager1 = new Infragistics.Win.UltraWinCalcManager.UltraCalcManager(this.components);
            this.LocationContextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.showInFolder = new System.Windows.Forms.ToolStripMenuItem();
            this.reselectTimer = new System.Windows.Forms.Timer(this.components);
            this.bindingSource1 = new System.Windows.Forms.BindingSource(this.components);
            this.groupBox5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.CountriesBinding)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CitiesBinding)).BeginInit();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.LocationsGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCalcManager1)).BeginInit();
            this.LocationContextMenu.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.bindingSource1)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBox5
            // 
            this.groupBox5.BackColor = System.Drawing.SystemColors.Control;
            this.groupBox5.Controls.Add(this.label1);
            this.groupBox5.Controls.Add(this.filter);
            this.groupBox5.Controls.Add(this.cbCountries);
            this.groupBox5.Controls.Add(this.StatesList);
            resources.ApplyResources(this.groupBox5, "groupBox5");
            this.groupBox5.Name = "groupBox5";
            this.groupBox5.TabStop = false;
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // filter
            // 
            resources.ApplyResources(this.filter, "filter");
            this.filter.Name = "filter";
            // 
            // cbCountries
            // 
            resources.ApplyResources(this.cbCountries, "cbCountries");
            this.cbCountries.FormattingEnabled = true;
            this.cbCountries.Name = "cbCountries";
            this.cbCountries.SelectionChangeCommitted += new System.EventHandler(this.cbCountries_SelectionChangeCommitted);
            // 
            // StatesList
            // 
            this.StatesList.FormattingEnabled = true;
            resources.ApplyResources(this.StatesList, "StatesList");
            this.StatesList.Name = "StatesList";
            this.StatesList.SelectionChangeCommitted += new System.EventHandler(this.StatesList_SelectionChangeCommitted);
            // 
            // showInContainingFolderToolStripMenuItem
            // 
            this.showInContainingFolderToolStripMenuItem.Name = "showInContainingFolderToolStripMenuItem";
            resources.ApplyResources(this.showInContainingFolderToolStripMenuItem, "showInContainingFolderToolStripMenuItem");
            this.showInContainingFolderToolStripMenuItem.Click += new System.EventHandler(this.showInContainingFolderToolStripMenuItem_Click);
            // 
            // CitiesBinding
            // 
            // Not bound to any list (its sort "Name" applied nowhere); Mono rejects a sort on a BindingSource without data.
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.btnNew);
            this.groupBox1.Controls.Add(this.LocationsGrid);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // btnNew
            // 
            resources.ApplyResources(this.btnNew, "btnNew");
            this.btnNew.Name = "btnNew";
            this.btnNew.UseVisualStyleBackColor = true;
            this.btnNew.Click += new System.EventHandler(this.btnNew_Click);
            // 
            // LocationsGrid
            // 
            this.LocationsGrid.CalcManager = this.ultraCalcManager1;
            this.LocationsGrid.ContextMenuStrip = this.LocationContextMenu;
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            resources.ApplyResources(appearance1, "appearance1");
            this.LocationsGrid.DisplayLayout.Appearance = appearance1;
            this.LocationsGrid.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.LocationsGrid.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.LocationsGrid.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.LocationsGrid.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.LocationsGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.LocationsGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.LocationsGrid.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.GradientActiveCaption;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.LocationsGrid.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.LocationsGrid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.LocationsGrid.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.False;
            appearance7.BorderColor = System.Drawing.Color.LightGray;
            appearance7.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.LocationsGrid.DisplayLayout.Override.CellAppearance = appearance7;
            this.LocationsGrid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.LocationsGrid.DisplayLayout.Override.CellPadding = 0;
            this.LocationsGrid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            appearance8.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(238)))), ((int)(((byte)(244)))), ((int)(((byte)(248)))));
            this.LocationsGrid.DisplayLayout.Override.RowAlternateAppearance = appearance8;
            appearance9.BackColor = System.Drawing.SystemColors.Window;
            appearance9.BorderColor = System.Drawing.Color.Silver;
            resources.ApplyResources(appearance9, "appearance9");
            this.LocationsGrid.DisplayLayout.Override.RowAppearance = appearance9;
            this.LocationsGrid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.LocationsGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            appearance10.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(202)))), ((int)(((byte)(213)))), ((int)(((byte)(226)))));
            this.LocationsGrid.DisplayLayout.Override.SelectedRowAppearance = appearance10;
            this.LocationsGrid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.LocationsGrid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.LocationsGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.LocationsGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            resources.ApplyResources(this.LocationsGrid, "LocationsGrid");
            this.LocationsGrid.Name = "LocationsGrid";
            this.LocationsGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.ClearType;
            this.LocationsGrid.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.LocationsGrid_InitializeLayout);
            this.LocationsGrid.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.LocationsGrid_InitializeRow);
            this.LocationsGrid.ClickCell += new Infragistics.Win.UltraWinGrid.ClickCellEventHandler(this.ultraGrid1_ClickCell);
            this.LocationsGrid.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.LocationsGrid_KeyPress);
            this.LocationsGrid.KeyUp += new System.Windows.Forms.KeyEventHandler(this.LocationsGrid_KeyUp);
            // 
            // ultraCalcManager1
            // 
            this.ultraCalcManager1.ContainingControl = this;
            // 
            // LocationContextMenu
            // 
            this.LocationContextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.showInFolder});
            this.LocationContextMenu.Name = "LocationContextMenu";
            resources.ApplyResources(this.LocationContextMenu, "LocationContextMenu");
            this.LocationContextMenu.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStrip1_Opening);
            // 
            // showInFolder
            // 
            this.showInFolder.Name = "showInFolder";
            resources.ApplyResources(this.showInFolder, "showInFolder");
            this.showInFolder.Click += new System.EventHandler(this.showInfolder_Click);
            // 
            // ListView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.Controls.Add(this.groupBox5);
            this.Controls.Add(this.groupBox1);
            this.Name = "ListView";
            resources.ApplyResources(this, "$this");
            this.Enter += new System.EventHandler(this.LocationListView_Enter);
            this.groupBox5.ResumeLayout(false);
            this.groupBox5.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.CountriesBinding)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CitiesBinding)).EndInit();
            this.groupBox1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.LocationsGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCalcManager1)).EndInit();
            this.LocationContextMenu.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.bindingSource1)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion

        private void SetDisplayOrder()
        {
            // Positions count up from 0 in the order written: Name 0, PCode 1, State 2, G 3, T 4,
            // From 5, To 6, Lat 7, Lon 8, DSource 9, FileName 10. Columns not listed keep their
            // default positions.
            int i = 0;
            LocationsGrid.DisplayLayout.Bands[0].Columns["Name"].Header.VisiblePosition = i++;
            LocationsGrid.DisplayLayout.Bands[0].Columns["Name"].Header.Caption = Resources.Standort;

            LocationsGrid.DisplayLayout.Bands[0].Columns["PCode"].Header.VisiblePosition = i++;
            LocationsGrid.DisplayLayout.Bands[0].Columns["PCode"].Header.Caption =
                Resources.zipcode;

            LocationsGrid.DisplayLayout.Bands[0].Columns["State"].Header.VisiblePosition = i++;
            LocationsGrid.DisplayLayout.Bands[0].Columns["State"].Header.Caption =
                Resources.Bundesland;

            LocationsGrid.DisplayLayout.Bands[0].Columns["G"].Header.VisiblePosition = i++;
            // G and T get fixed unit captions; the other captions come from the localized
            // resources.
            LocationsGrid.DisplayLayout.Bands[0].Columns["G"].Header.Caption =
                @"[kWh/m²a]";

            LocationsGrid.DisplayLayout.Bands[0].Columns["T"].Header.VisiblePosition = i++;
            LocationsGrid.DisplayLayout.Bands[0].Columns["T"].Header.Caption =
                @"[°C]";

            LocationsGrid.DisplayLayout.Bands[0].Columns["From"].Header.Caption =
                Resources.Zeitraum_Von;
            LocationsGrid.DisplayLayout.Bands[0].Columns["From"].Header.VisiblePosition = i++;

            LocationsGrid.DisplayLayout.Bands[0].Columns["To"].Header.Caption =
                Resources.Zeitraum_Bis;
            LocationsGrid.DisplayLayout.Bands[0].Columns["To"].Header.VisiblePosition = i++;

            LocationsGrid.DisplayLayout.Bands[0].Columns["Lat"].Header.VisiblePosition = i++;
            LocationsGrid.DisplayLayout.Bands[0].Columns["Lat"].Header.Caption =
                Resources.Latitude;

            LocationsGrid.DisplayLayout.Bands[0].Columns["Lon"].Header.VisiblePosition = i++;
            LocationsGrid.DisplayLayout.Bands[0].Columns["Lon"].Header.Caption =
                Resources.Longitude;

            LocationsGrid.DisplayLayout.Bands[0].Columns["DSource"].Header.VisiblePosition = i++;
            LocationsGrid.DisplayLayout.Bands[0].Columns["DSource"].Header.Caption =
                Resources.Datasource;

            LocationsGrid.DisplayLayout.Bands[0].Columns["FileName"].Header.VisiblePosition = i++;
            LocationsGrid.DisplayLayout.Bands[0].Columns["FileName"].Header.Caption =
                Resources.Filename;
        }

        private void SetFormat(InitializeLayoutEventArgs e)
        {
            // The formats and right alignment go on the displayed columns. The DoubleComparer goes
            // on the hidden raw columns Gm and Tm, and on Lat and Lon, which are shown directly.
            SetColumnsFormat(e, "G", "####");
            SetSortComparerToDouble(e, "Gm");
            SetHAlignRight(e, "G");

            SetColumnsFormat(e, "T", "#,#0.0");
            SetSortComparerToDouble(e, "Tm");
            SetHAlignRight(e, "T");

            // For example, a latitude of 48.1372 displays as 48.14, with the current culture's
            // separators.
            SetColumnsFormat(e, "Lat", "#,##0.00");
            SetSortComparerToDouble(e, "Lat");
            SetHAlignRight(e, "Lat");

            SetColumnsFormat(e, "Lon", "#,##0.00");
            SetSortComparerToDouble(e, "Lon");
            SetHAlignRight(e, "Lon");

            SetHAlignRight(e, "From");
            SetHAlignRight(e, "To");
            SetHAlignRight(e, "DSource");
            SetHAlignRight(e, "PCode");
        }

        private void SetColWidths()
        {
            // Only the narrow year and number columns get explicit widths; Name, PCode, DSource
            // and FileName keep the grid's defaults.
            LocationsGrid.DisplayLayout.Bands[0].Columns["To"].Width = 35;
            LocationsGrid.DisplayLayout.Bands[0].Columns["From"].Width = 35;
            LocationsGrid.DisplayLayout.Bands[0].Columns["Lat"].Width = 55;
            LocationsGrid.DisplayLayout.Bands[0].Columns["Lon"].Width = 55;
            LocationsGrid.DisplayLayout.Bands[0].Columns["T"].Width = 35;
            LocationsGrid.DisplayLayout.Bands[0].Columns["G"].Width = 50;
        }

        private void SetVisibility()
        {
            // Hides the raw values that the unbound columns present, plus internal fields. PCode
            // is hidden here, but SetCities shows it again when any location has a postal code.
            LocationsGrid.DisplayLayout.Bands[0].Columns["Gm"].Hidden = true;
            LocationsGrid.DisplayLayout.Bands[0].Columns["Tm"].Hidden = true;
            LocationsGrid.DisplayLayout.Bands[0].Columns["ID"].Hidden = true;
            LocationsGrid.DisplayLayout.Bands[0].Columns["Country"].Hidden = true;
            LocationsGrid.DisplayLayout.Bands[0].Columns["State"].Hidden =
                true; // not used at the moment in the GUI
            LocationsGrid.DisplayLayout.Bands[0].Columns["TZone"].Hidden = true;
            LocationsGrid.DisplayLayout.Bands[0].Columns["TStart"].Hidden = true;
            LocationsGrid.DisplayLayout.Bands[0].Columns["TEnd"].Hidden = true;
            LocationsGrid.DisplayLayout.Bands[0].Columns["GEnd"].Hidden = true;
            LocationsGrid.DisplayLayout.Bands[0].Columns["GStart"].Hidden = true;
            LocationsGrid.DisplayLayout.Bands[0].Columns["Fm"].Hidden = true;
            LocationsGrid.DisplayLayout.Bands[0].Columns["WmoId"].Hidden = true;
            LocationsGrid.DisplayLayout.Bands[0].Columns["PCode"].Hidden = true;
            LocationsGrid.DisplayLayout.Bands[0].Columns["DSource"].Hidden = false;
            LocationsGrid.DisplayLayout.Bands[0].Columns["Alt"].Hidden = true;
        }
    }
}
