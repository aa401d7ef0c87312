/*
 * Lets the user pick the unit system, country, climate data file and regional template for new
 * projects. It works on a private clone of the stored new-project configuration. LoadData fills
 * the combo boxes and the climate name from that clone, and the meteo button can replace the
 * climate path in it. SaveData writes the choices back into the clone and then swaps a fresh clone
 * into IniObj. LoadData must run before SaveData or the template handler, since both index
 * _regionalTemplates, which only LoadData fills.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;

using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.Meteo;
using QuareTix.PV.Main.Project;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.Units;

namespace QuareTix.PV.Main.GUI
{
    public partial class ucRegionalSettings : UserControl
    {      
        #region Private members

        private readonly FeatureSettings _features;
        /// <summary>
        /// Working copy of the new-project settings; every edit lands here and only reaches
        /// IniObj.Instance when SaveData runs.
        /// </summary>
        private readonly IniObj.ProjectNewConfig _configNew;
        /// <summary>
        /// Guards meteoSynBtn_Click against being entered again while its dialogs are open.
        /// </summary>
        private bool _isSelectingMeteoBtn;

        /// <summary>
        /// Kept in the same order as comboBox1's items, so a combo index is also a list index.
        /// </summary>
        private List<RegionalTemplate> _regionalTemplates;

        #endregion

        public ucRegionalSettings()
        {
            InitializeComponent();

            _features = FeatureSettings.Inst;

            GuiConfig.Instance.ConfigureControls(this);

            CheckUnitSelection(this.unitBox);
            CheckUnitSelection(this.countryBox);
            CheckUnitSelection(this.comboBox1);

            meteoSynBtn.Image = Images.meteosyn;

            if (!_features.UnitsSelection)
            {
                unitBox.Visible = false;
                label6.Visible = false;                
            }

            // Cloned so edits stay private to this control until SaveData.
            _configNew = IniObj.Instance.ProjectNew.Clone();
        }

        private void CheckUnitSelection(ComboBox box)
        {
            // DropDownList lets the user choose only from the listed items, never type free text.
            box.DropDownStyle = ComboBoxStyle.DropDownList;
            box.AutoCompleteMode = AutoCompleteMode.None;
            box.AutoCompleteSource = AutoCompleteSource.None;
        }

        #region Methods

        /// <summary>
        /// Method to Load Main
        /// </summary>
        public void LoadData()
        {            
            if (_features.UnitsSelection)
            {
                // Done only when the unit feature is on; the constructor hides the unit box
                // otherwise.
                getAvailableUnits();
            }


            getCountries();

            string name = null;

            //get MeteoSyn
            if (File.Exists(_configNew.ClimateData))
            {
                name = new MeteoSynPresenter().GetMeteoName(_configNew.ClimateData);
            }

            // The file name message appears when the name is null. A missing file leaves the name
            // null, so the message is shown.
            textBox1.Text = name ?? string.Format(Resources.RS_Datei_nicht_gefunden,
                                                  Path.GetFileName(_configNew.ClimateData));

            fillRegionalSettingsGuiOptions();
        }

        private void fillRegionalSettingsGuiOptions()
        {
            // Items are appended in list order, keeping combo index equal to template index.
            _regionalTemplates = IniObj.ProjectNewConfig.AvailableTemplates;
            foreach (var regionalTemplate in _regionalTemplates)
            {
                comboBox1.Items.Add(regionalTemplate.LocalizedTitel());
            }
            // A stored template that is not in the list falls back to the first entry. Setting
            // SelectedIndex raises comboBox1_SelectedIndexChanged, which shows the template's
            // hint.
            comboBox1.SelectedIndex = _regionalTemplates.Contains(_configNew.RegionalTemplate)
                                          ? _regionalTemplates.IndexOf(_configNew.RegionalTemplate)
                                          : 0;
        }

        public bool SaveData()
        {
            // Only a changed template removes the user's default-values file, so older defaults
            // for the previous template are not kept with the new one.
            if(_configNew.RegionalTemplate != _regionalTemplates[comboBox1.SelectedIndex])
            {
                if (File.Exists(ConfigInfo.DefaultValuesUserPath))
                {
                    File.Delete(ConfigInfo.DefaultValuesUserPath);
                }

                _configNew.RegionalTemplate = _regionalTemplates[comboBox1.SelectedIndex];                
            }

            if (_features.UnitsSelection)
            {
                saveUnits();
            }

            // The country is stored as the ISO code of the selected ICountry, not as its display
            // text.
            _configNew.Country = (countryBox.SelectedItem as ICountry).IsoCode;

            // A fresh clone is stored, so later edits in this control do not change the saved
            // configuration.
            IniObj.Instance.ProjectNew = _configNew.Clone();

            // Called only after the new configuration has been stored in IniObj.
            new ConfigController().SetDefaultTemplatePath();

            return true;
        }

        private void saveUnits()
        {
            // With nothing selected, the current unit system stays unchanged.
            if (unitBox.SelectedItem != null)
            {
                var selSystem = (UnitSystem) unitBox.SelectedItem;
                UnitSystems.CurrentSystemId = selSystem.ID;
            }
        }

        #region Country

        private void getCountries()
        {
            var projectManager = new CountriesPresenter();

            countryBox.DataSource = projectManager.GetTranslatedCountries();

            // Sized from the presenter's country count and filled from the box's items at the same
            // index, so both counts are expected to match.
            var countries = new string[projectManager.Countries.Count];
            for (var i = 0; i < projectManager.Countries.Count; i++)
            {
                countries[i] = countryBox.Items[i].ToString();
            }

            countryBox.AutoCompleteCustomSource = new AutoCompleteStringCollection();
            countryBox.AutoCompleteCustomSource.AddRange(countries);

            // Selects the item whose ISO code matches the stored country; with no match, the box
            // keeps the selection data binding gave it.
            foreach (ICountry country in countryBox.Items)
            {
                if (country.IsoCode == _configNew.Country)
                {
                    countryBox.SelectedItem = country;
                    break;
                }
            }
        }

        #endregion Country

        #region Unit System

        private void getAvailableUnits()
        {
            var units = new List<UnitSystem>();

            // Units are listed in this order: PVexpress, then US, then USmetric, each only if its
            // feature flag is on. First throws if UnitSystems.Systems has no entry of that kind.
            if (_features.PVSOLUnits)
            {
                units.Add(UnitSystems.Systems.First(unit => unit.System == UnitEnum.PVexpress));
            }
            if (_features.USUnits)
            {
                units.Add(UnitSystems.Systems.First(unit => unit.System == UnitEnum.US));
            }
            if (_features.USMetricUnits)
            {
                units.Add(UnitSystems.Systems.First(unit => unit.System == UnitEnum.USmetric));
            }

            unitBox.DataSource = units;

            // Preselects the unit system whose ID equals the current one, if it was offered.
            foreach (UnitSystem item in unitBox.Items)
            {
                if (item.ID == UnitSystems.CurrentSystemId)
                {
                    unitBox.SelectedItem = item;
                    break;
                }
            }
        }
        #endregion Unit System

        #endregion Methods

        #region Button-Events

        private void meteoSynBtn_Click(object sender, EventArgs e)
        {
            if (_isSelectingMeteoBtn) return;
            _isSelectingMeteoBtn = true;

            meteoSynBtn.Enabled = false;

            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;

            // create new instance to get correct language
            var meteoSynPresenter = new MeteoSynPresenter();
            try
            {
                string path;
                // When resultok is true but path is null, the click ends without changes; the
                // finally block still restores the cursor.
                var resultok = meteoSynPresenter.ShowMeteoSyn(_configNew.ClimateData, out path);

                if (resultok)
                {
                    if (path == null)
                    {
                        _isSelectingMeteoBtn = false;
                        meteoSynBtn.Enabled = true;
                        return;
                    }


                    // Pairs the default climate file's name with its meteo name, so the demo
                    // dialog can offer it.
                    var defaultProject = new KeyValuePair<string, string>(
                        Path.GetFileName(ConfigInfo.MeteoDefaultPath), new MeteoSynPresenter().GetMeteoName(
                            ConfigInfo.MeteoDefaultPath));

                    // A null result from the demo dialog means nothing was chosen, and the stored
                    // climate path stays as it was.
                    path = new KsViewLoader(ProgramInfo.DomainPv).ShowDemoClimateDlg(path,
                                                                        Path.GetDirectoryName(
                                                                            ConfigInfo.MeteoDefaultPath), defaultProject);
                    if (path == null)
                    {
                        _isSelectingMeteoBtn = false;
                        meteoSynBtn.Enabled = true;
                        return;
                    }

                    _configNew.ClimateData = path;

                    textBox1.Text = meteoSynPresenter.GetMeteoName(path);
                }
                else
                {
                    // If the MeteoSyn step fails, only the shown text changes;
                    // _configNew.ClimateData keeps its old path.
                    textBox1.Text = Resources.RS_KlimadatenKonntenNichtGefundenWerden;
                }
            }
            finally
            {
                // Runs on every exit from the try, including the early returns.
                Cursor.Current = Cursors.Default;
            }
            _isSelectingMeteoBtn = false;
            meteoSynBtn.Enabled = true;
        }

        #endregion Button-Events

        #region New Project Events

        #region Template

        private void comboBox1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Looks up the template by the combo index, which matches the list order built in
            // fillRegionalSettingsGuiOptions.
            projectTemplateText.Text = _regionalTemplates[(sender as ComboBox).SelectedIndex].LocalizedHint();
        }

        #endregion Template

        #endregion New Project Events

    }
}
