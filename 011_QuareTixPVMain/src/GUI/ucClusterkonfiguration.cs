/*
 * Lets the user choose the multicluster box that fits the current grid, and opens a dialog that
 * replaces the whole cluster configuration held in ModelClass.Instance. The combo box is filled
 * from McboxToDisplay, which filters the configuration's boxes by phase count, grid voltage and
 * cluster count. Picking an entry writes the matching box back to the configuration. Confirming
 * the dialog swaps in the new configuration, reloads each cluster's battery and battery inverter
 * entries from the database for saving, and raises AutomaticWiringFired. The _IsIniting flag stops
 * selection changes raised while the constructor fills the combo from being written back.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.Cluster;

namespace QuareTix.PV.Main.GUI
{
	public class ucClusterkonfiguration : UserControl
	{
		public event EventHandler AutomaticWiringFired;
		/// <summary>
		/// readonly, so it can be true only during the constructor; afterwards every selection
		/// change reaches the model.
		/// </summary>
		readonly bool _IsIniting;
		#region Konstructoren
        public ucClusterkonfiguration(IClustersPresenter ClustersPresenter)
        {
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);
            GuiConfig.Instance.ConfigureControls(this);

            bt_BattWR.Image = Images.BatterieWR;
            // Set before the combo is filled so the SelectedIndexChanged handler ignores the
            // selections made by data binding.
            _IsIniting = true;
            // The control keeps its own reference to the configuration; BtBattWR_Click refreshes
            // it after replacing the model's instance.
            _pObjClusterkonfiguration = ModelClass.Instance.Clusterkonfiguration;
            _pClustersPresenter = ClustersPresenter;
            UpdateMultiClusterBoxCombo();
            _IsIniting= false;
        }

        private readonly IClustersPresenter _pClustersPresenter;
        private ClusterkonfigurationModel _pObjClusterkonfiguration;

		#endregion Konstructoren

		#region Events

        /// <summary>
        /// Aktualisiert die MCBox-Auswahl.
        /// </summary>
        public void UpdateMultiClusterBoxCombo()
        {
            // The filtered list replaces the designer's binding source as the data source.
            List<McBox> mcBoxes = McboxToDisplay();

            cb_mcBoxSystem.DataSource = mcBoxes;
            cb_mcBoxSystem.DisplayMember = "Name";

            // The stored selection is reselected by Id when it is still offered. If the filtered
            // list is empty, nothing is selected and the stored box is left unchanged.
            if (mcBoxes.Contains(_pObjClusterkonfiguration.SelectedMcBox))
            {
                cb_mcBoxSystem.SelectedIndex = mcBoxes.FindIndex(a => a.Id == _pObjClusterkonfiguration.SelectedMcBox.Id);
            }
            else if (mcBoxes.Count > 0)
            {
                // With a non-empty filtered list the first
                // allowed box replaces a selection that is no longer offered.
                cb_mcBoxSystem.SelectedIndex = 0;
                _pObjClusterkonfiguration.SelectedMcBox = mcBoxes[0];
            }
        }

        /// <summary>
        /// Zeigt den Dialog zum Ändern der Clusterkonfiguration.
        /// </summary>
		void BtBattWR_Click(object sender, EventArgs e)
		{

			// The dialog gets the presenter and the current configuration; only an OK result
			// changes anything.
			var dlg = new FormClusterkonfig(_pClustersPresenter, ModelClass.Instance.Clusterkonfiguration);
		    dlg.ShowDialog();
		    if (dlg.DialogResult == DialogResult.OK)
		    {
                // Units are read from the first cluster of the old configuration before it is
                // replaced, because they are copied onto every cluster of the new one below. This
                // requires the old configuration to hold at least one cluster.
                var u1 = ModelClass.Instance.Clusterkonfiguration.Clusters[0].BattWechselrichter.Parameter.Units;
                var u2 = ModelClass.Instance.Clusterkonfiguration.Clusters[0].Batterie.BatterieDBParameter.Units;

		        ModelClass.Instance.Clusterkonfiguration = dlg.Verschaltung;
		        _pObjClusterkonfiguration = ModelClass.Instance.Clusterkonfiguration;

                foreach (var cluster in ModelClass.Instance.Clusterkonfiguration.Clusters)
                {
                    // A fresh context is created for each cluster and disposed at the end of that
                    // pass, after its entities are attached and registered.
                    using (var model = QuareTix.PV.IoC.IoCFactory.Resolve<PvDbContext>())
                    {
                        //Einheiten vor Datenbank ersatz übergabe sichern...
                        cluster.BattWechselrichter.Parameter.Units = u1;

                        // The inverter entity is looked up by the parameter's ID, attached to this
                        // context and registered with Save under the same Guid; the battery
                        // follows the same steps.
                        var batterieInvGuid = cluster.BattWechselrichter.Parameter.ID;
                        var batterieInverter = new Calculation.BatterieInvService {Context = model};
                        //Batterie WR auslesen
                        var batterieInv = batterieInverter.GetBatterieInverter(batterieInvGuid);

                        model.Attach(batterieInv);
                        QuareTix.PV.Main.Serialization.Save.AddDbEntryToSaveXmlList(batterieInvGuid, batterieInv, model);

                        cluster.Batterie.BatterieDBParameter.Units = u2;

                        var batterieGuid = cluster.Batterie.BatterieDBParameter.ID;
                        var batterie = new Calculation.BatterieService {Context = model};

                        //Batterie auslesen
                        var pvBatterie = batterie.GetPVBatterie(batterieGuid);

                        model.Attach(pvBatterie);
                        QuareTix.PV.Main.Serialization.Save.AddDbEntryToSaveXmlList(batterieGuid, pvBatterie, model);

                    }

                    // Raised inside the loop, so subscribers are notified once per cluster of the
                    // new configuration.
                    if (AutomaticWiringFired != null)
                    {
                        AutomaticWiringFired(this, new EventArgs());
                    }
                }
		    }
		    // Disposed whatever the dialog result, and collected errors are sent afterwards in
		    // either case.
		    dlg.Dispose();

			ErrorHandling.ErrorController.Instance.CollectErrorsAndSend();
		}

        /// <summary>
        /// ermittlet anhand der Netzspannung und Phasenzahl die Steckeranzeigbaren MCBox
        /// </summary>

        List<McBox> McboxToDisplay()
        {

            // Grid voltage and phase count from the AC grid model decide which of the rules below
            // applies.
            double Udc = ModelClass.Instance.ACNetz.NetzSpannung.Value;
            var mcBoxHelper = new List<McBox>();
            bool dreiphasig = ModelClass.Instance.ACNetz.IsDreiPhasig;
            foreach (McBox _McBox in _pObjClusterkonfiguration.McBoxes)
            {

                // Single phase: only the entry whose Id is OhneMcBox is offered.
                if (dreiphasig == false && _McBox.Id == ClusterkonfigurationModel.OhneMcBox)
                {
                    mcBoxHelper.Add(_McBox);
                }
                else if (dreiphasig && Udc > 120)
                {
                    // Clusters.Count * 3 is compared with 3, 6 and 12, so OhneMcBox, McBox6 and
                    // McBox12 are allowed for up to 1, 2 or 4 clusters, and McBox36 is always
                    // offered. E.g. three clusters on a three-phase grid above 120 give 9, which
                    // leaves McBox12 and McBox36.
                    if ((_pObjClusterkonfiguration.Clusters.Count * 3) <= 3 && _McBox.Id == ClusterkonfigurationModel.OhneMcBox)
                    {
                        mcBoxHelper.Add(_McBox);
                    }
                    if ((_pObjClusterkonfiguration.Clusters.Count * 3) <= 6 && _McBox.Id == ClusterkonfigurationModel.McBox6)
                    {
                        mcBoxHelper.Add(_McBox);
                    }
                    if ((_pObjClusterkonfiguration.Clusters.Count * 3) <= 12 && _McBox.Id == ClusterkonfigurationModel.McBox12)
                    {
                        mcBoxHelper.Add(_McBox);
                    }
                    if (_McBox.Id == ClusterkonfigurationModel.McBox36)
                    {
                        mcBoxHelper.Add(_McBox);
                    }
                }
                else if (dreiphasig && Udc == 120)
                {

                    // At exactly 120, only OhneMcBox (for a single cluster) and McBox12 are
                    // offered; a three-phase grid below 120 offers nothing.
                    if ((_pObjClusterkonfiguration.Clusters.Count * 3) <= 3 && _McBox.Id == ClusterkonfigurationModel.OhneMcBox)
                    {
                        mcBoxHelper.Add(_McBox);
                    }
                    if (_McBox.Id == ClusterkonfigurationModel.McBox12)
                    {
                        mcBoxHelper.Add(_McBox);
                    }
                }

            }
            // The result keeps the order of McBoxes.
            return mcBoxHelper;
        }

        /// <summary>
        /// Übernimmt die in der Auswahl gewählte MCBox in die Clusterkonfiguration.
        /// </summary>
        void CbMcBoxSystemSelectedIndexChanged(object sender, EventArgs e)
        {
            // Skips changes raised while the constructor fills the combo, and changes that leave
            // no item selected.
            if (_IsIniting || cb_mcBoxSystem.SelectedItem == null)
                return;

            // SelectedValue is the Id, set through ValueMember. The box is looked up in the full
            // McBoxes list that every offered entry comes from, so the stored box is that list's
            // instance.
            int selectedIndex = _pObjClusterkonfiguration.McBoxes.FindIndex(a => a.Id == new Guid(cb_mcBoxSystem.SelectedValue.ToString()));
            _pObjClusterkonfiguration.SelectedMcBox = _pObjClusterkonfiguration.McBoxes[selectedIndex];
            ErrorHandling.ErrorController.Instance.CollectErrorsAndSend();
        }

        #endregion Events

        #region Designer

        private IContainer components = null;
        private Panel panel1;
        private Button bt_BattWR;
        private Label label2;
        private Label label1;
        private BindingSource mcBoxBindingSource;
        private ComboBox cb_mcBoxSystem;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: the combo's SelectedIndexChanged and the button's Click handlers are
        /// wired here, and the binding source typed to McBox is replaced by the filtered list at
        /// run time.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            var resources = new ComponentResourceManager(typeof(ucClusterkonfiguration));
            panel1 = new Panel();
            cb_mcBoxSystem = new ComboBox();
            mcBoxBindingSource = new BindingSource(components);
            label1 = new Label();
            label2 = new Label();
            bt_BattWR = new Button();
            panel1.SuspendLayout();
            ((ISupportInitialize)mcBoxBindingSource).BeginInit();
            SuspendLayout();
            // panel1
            resources.ApplyResources(panel1, "panel1");
            panel1.Controls.Add(cb_mcBoxSystem);
            panel1.Controls.Add(label1);
            panel1.Controls.Add(label2);
            panel1.Controls.Add(bt_BattWR);
            panel1.Name = "panel1";
            // cb_mcBoxSystem
            cb_mcBoxSystem.DataSource = mcBoxBindingSource;
            cb_mcBoxSystem.DisplayMember = "Name";
            cb_mcBoxSystem.FormattingEnabled = true;
            resources.ApplyResources(cb_mcBoxSystem, "cb_mcBoxSystem");
            cb_mcBoxSystem.Name = "cb_mcBoxSystem";
            cb_mcBoxSystem.ValueMember = "Id";
            cb_mcBoxSystem.SelectedIndexChanged += CbMcBoxSystemSelectedIndexChanged;
            // mcBoxBindingSource
            mcBoxBindingSource.DataSource = typeof(McBox);
            // label1
            resources.ApplyResources(label1, "label1");
            label1.Name = "label1";
            // label2
            resources.ApplyResources(label2, "label2");
            label2.Name = "label2";
            // bt_BattWR
            bt_BattWR.Image = Images.BatterieWR;
            resources.ApplyResources(bt_BattWR, "bt_BattWR");
            bt_BattWR.Name = "bt_BattWR";
            bt_BattWR.UseVisualStyleBackColor = true;
            bt_BattWR.Click += BtBattWR_Click;
            // ucClusterkonfiguration
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            AutoValidate = AutoValidate.EnableAllowFocusChange;
            Controls.Add(panel1);
            Name = "ucClusterkonfiguration";
            panel1.ResumeLayout(false);
            panel1.PerformLayout();
            ((ISupportInitialize)mcBoxBindingSource).EndInit();
            ResumeLayout(false);
        }

        #endregion Designer

    }
}
