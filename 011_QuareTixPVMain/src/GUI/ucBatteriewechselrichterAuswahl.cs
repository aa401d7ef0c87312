/*
 * A user control that asks the controller for battery inverter configurations when the button is
 * clicked and shows them in a cluster list. The click handler stores the result in _invConfigs. An
 * empty result puts the controller's message into the list text. A non-empty result fills the list
 * and raises FoundElements. InverterConfigSelected reads the stored result, SelectedInvConfig
 * reads the list's current selection, and the list's close request is passed on to the host as
 * GoToNextPage.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// First step of the cluster configuration: determines the battery inverter configurations
    /// that cover the consumption peak and lets one be chosen (double-click goes to the battery
    /// step).
    /// </summary>
    public class ucBatteriewechselrichterAuswahl : UserControl
    {
        private readonly IBatteryInvConfigurationController _controler;
        private readonly ucClusterList _mycluster = new ucClusterList();
        private readonly Button btnDetermineConfig;
        private List<List<Cluster.Cluster>> _invConfigs;

        public ucBatteriewechselrichterAuswahl(IBatteryInvConfigurationController c)
        {
            _controler = c;
            // FormClusterkonfig recognises the inverter step by this tag.
            Tag = ConfigInfo.ImageBatterieInvConfigPath;
            Dock = DockStyle.Fill;

            btnDetermineConfig = new Button
            {
                Image = Images.BatterieWR,
                TextImageRelation = TextImageRelation.ImageBeforeText,
                Text = Properties.Resources.RS_Wechselrichter,
                AutoSize = true,
                Dock = DockStyle.Top
            };
            btnDetermineConfig.Click += btnDetermineConfig_Click;
            _mycluster.Dock = DockStyle.Fill;
            // The list's close request is routed through OnCloseDialog, which raises GoToNextPage
            // only when the host has set it.
            _mycluster.CloseDialog = OnCloseDialog;
            _mycluster.BatteryVisible = false;
            _mycluster.Text = Properties.Resources.RS_ErmittelnSieDiePassendenBatterieWechselrichterDurch;
            // WinForms docks controls in reverse order of addition, so the button added last takes
            // the top strip and the list fills what remains.
            Controls.Add(_mycluster);
            Controls.Add(btnDetermineConfig);
            GuiConfig.Instance.ConfigureControls(this);
        }

        public Action GoToNextPage { get; set; }

        public Action FoundElements { get; set; }

        /// <summary>True once configurations were determined; the list then always has a selection.</summary>
        public bool InverterConfigSelected
        {
            // False before the first click (null) and also after a click that found no
            // configuration.
            get { return _invConfigs != null && _invConfigs.Count > 0; }
        }

        public List<Cluster.Cluster> SelectedInvConfig
        {
            get { return _mycluster.SelItem; }
        }

        public void VerschaltungsAuswahlKeyUp(KeyEventArgs e)
        {
            _mycluster.VerschaltungsAuswahlKeyUp(e);
        }

        private void btnDetermineConfig_Click(object sender, EventArgs e)
        {
            // The button is disabled while the controller runs synchronously and re-enabled once
            // the result has been shown.
            btnDetermineConfig.Enabled = false;
            string info;
            _invConfigs = _controler.GetnumberInv(out info);
            if (_invConfigs.Count == 0)
            {
                // With no result, only the list text changes; the ClusterList shown earlier is not
                // reset here.
                _mycluster.Text = info;
            }
            else
            {
                _mycluster.ClusterList = _invConfigs;
                // FoundElements is raised only when at least one configuration was found.
                if (FoundElements != null)
                {
                    FoundElements();
                }
            }
            btnDetermineConfig.Enabled = true;
        }

        private void OnCloseDialog()
        {
            if (GoToNextPage != null)
            {
                GoToNextPage();
            }
        }
    }
}
