/*
 * Shows the system's clusters as a tree and lets the user edit them: a root system node, one node
 * per cluster, and under each cluster an inverter row and a battery row. Cluster names and
 * inverter and battery counts are edited in place, clusters can be copied or deleted, and total
 * power and battery energy are drawn as bar graphics. LoadPage applies colours, takes the cluster,
 * consumption and PV generator models from ModelClass.Instance, creates a presenter and two detail
 * controls, rebuilds the tree and selects its root. Selecting a node swaps the detail control in
 * the right split panel and stores the cluster index and row type in fields that the edit and
 * change handlers read later.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Text;

using Infragistics.Win.UltraWinTree;

using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Consumption;

using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;

using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Main.Inverter;



namespace QuareTix.PV.Main.GUI
{
    public partial class ucClusters : QuareTix.PV.Main.WorkflowManager.Page
    {
        #region Member
    
        /// <summary>
        /// Cluster model taken from ModelClass.Instance on each load; the tree, the labels and the
        /// bar graphics all read from it.
        /// </summary>
        ClusterkonfigurationModel _Clusterkonfiguration;
        /// <summary>
        /// Detail control for one cluster, shown in the right panel for cluster, inverter and
        /// battery nodes. It is disposed and recreated on every load.
        /// </summary>
        ucBatterie _ucBatterie;
        /// <summary>
        /// Detail control for the whole system, shown in the right panel when the root node is
        /// selected. It shares the presenter created in ClusterdatenLaden.
        /// </summary>
        ucClusterkonfiguration _ucClusterKonfiguration;
        PvGeneratorModel _PVModul;
        
        /// <summary>
        /// Last value typed into a tree cell, set by CellValueChanged. It stays null until the user
        /// actually changes a cell, which lets AfterCellExitEditMode skip edits that changed
        /// nothing.
        /// </summary>
        object _BoxValue = null;
        /// <summary>
        /// Zero-based index of the cluster the selection belongs to. AfterSelect sets it to -1 when
        /// the root node is selected.
        /// </summary>
        int _Idx = 0;
        /// <summary>
        /// Tag of the selected inverter or battery row, one of the RS_Wechselrichter and
        /// RS_Batterie resource strings. It is null for the root and cluster nodes, which makes
        /// Anzahlpruefung take neither branch.
        /// </summary>
        string _ItemTyp = null;

        IClustersPresenter _Presenter;
        VerbrauchModel _Verbrauchsdaten = null;
        #endregion

        /// <summary>
        /// Builds the designer controls only; the models and child controls are not created until
        /// LoadPage runs.
        /// </summary>
        public ucClusters(string caption): base(caption)
        {    
            InitializeComponent();
        }

        IClustersPresenter Presenter
        {
            get { return _Presenter; }
            set { _Presenter = value; }
        }

        #region Methods

        /// <summary>
        /// Calls the base LoadPage first, then recolours the split panels, the tool strip and the
        /// cell borders from the ColorsPV palette.
        /// </summary>
        void FarbenSetzen()
        {
            base.LoadPage();

            splitContainer.BackColor = ColorsPV.Instance.BottomPanelsBordersToolBars;
            splitContainer.Panel1.BackColor = ColorsPV.Instance.BackGround;
            splitContainer.Panel2.BackColor = ColorsPV.Instance.BackGround; 
            toolStripCluster.BackColor = ColorsPV.Instance.BottomPanelsBordersToolBars;

            //Set BorderColor in Cells
            treeClusters.ColumnSettings.ColumnSets[0].Columns[0].CellAppearance.BorderColor = ColorsPV.Instance.BorderColor;
            // ColumnSets[0] and [1] are the two editable column sets from the designer. The root
            // node's column set is a separate object and keeps its own borders.
            treeClusters.ColumnSettings.ColumnSets[1].Columns[0].CellAppearance.BorderColor = ColorsPV.Instance.BorderColor;
        }

        /// <summary>
        /// Colours have to be set before ClusterdatenLaden, because building the tree copies the
        /// column sets whose appearance FarbenSetzen has just changed.
        /// </summary>
        public override void LoadPage()
        {
            FarbenSetzen();
            ClusterdatenLaden(); // Laden der Clusterlist
        }

        /// <summary>
        /// Reloads everything from the shared model, so calling it again throws away the previous
        /// presenter and detail controls.
        /// </summary>
        void ClusterdatenLaden() 
        {
            this._Clusterkonfiguration = ModelClass.Instance.Clusterkonfiguration;
            this._Verbrauchsdaten = ModelClass.Instance.VerbrauchData;
            this._PVModul = ModelClass.Instance.PVModule;
            Presenter = new ClustersPresenter(_Clusterkonfiguration);
            // Releases the controls from an earlier load before replacing them, so that repeated
            // loads do not keep old child controls alive.
            if (_ucBatterie != null) _ucBatterie.Dispose();
            if (_ucClusterKonfiguration != null) _ucClusterKonfiguration.Dispose();
            _ucBatterie = new ucBatterie(_Clusterkonfiguration);
            _ucBatterie.Dock = DockStyle.Fill;
            _ucClusterKonfiguration = new ucClusterkonfiguration(Presenter);
            // A battery type change and an automatic wiring run both go through _Node_changed,
            // which updates the tree text and the labels.
            _ucBatterie.Elements_changed += new EventHandler(_Node_changed);//Wechsel des Batterietyps
            _ucClusterKonfiguration.AutomaticWiringFired += new EventHandler(_Node_changed);

            Clusterliste_aufbauen();
            PVComponentsListeAufbauen();

            // Starts with the first cluster as the working index until a selection says otherwise.
            _Idx = 0;
        }

        /// <summary>
        /// Selects the system node. It depends on Clusterliste_aufbauen having created that node,
        /// because Nodes[0] fails on an empty tree.
        /// </summary>
        void PVComponentsListeAufbauen()
        {
            treeClusters.ActiveNode = treeClusters.Nodes[0];
            treeClusters.Nodes[0].Selected = true;
        }

        /// <summary>
        /// prüft auf gültige Anzahl an WR- und Batterien
        /// bei Ungültigkeit wird die Anzahl auf den letzten Wert zurückgesetzt
        /// </summary>
        int Anzahlpruefung(object a)
        {
            // Returns 0 for an inverter row or for any other row and 1 for a battery row. The
            // caller uses the value to decide which stored count to write back into the cell.
            int result;

            if (this._ItemTyp == Resources.RS_Wechselrichter)
            {
                result = 0;
                //wenn kein Wert eingegeben wird den vorherigen Übernehmen
                try
                {
                    result = Convert.ToInt32(a);
                    // A zero, a negative value or an input that does not convert to an integer keeps
                    // the cluster's previous inverter count, so clearing the cell never writes 0 into the model.
                    if (result <= 0) result = _Clusterkonfiguration.Clusters[_Idx].AnzahlWR.Value;
                }
                catch { result =_Clusterkonfiguration.Clusters[_Idx].AnzahlWR.Value; }
                
                    // The cleaned-up count goes into the model before the detail control is
                    // reloaded, so the control shows the new count.
                    _Clusterkonfiguration.Clusters[_Idx].AnzahlWR.Value = result;                
                

                // Reloads the cluster detail view for _Idx so it reflects the changed inverter
                // count.
                _ucBatterie.Load(_Idx);
                splitContainer.Panel2.Controls.Clear();
                splitContainer.Panel2.Controls.Add(_ucBatterie);

                return 0; // Wechsel des WR Typs
            }
            else if (this._ItemTyp == Resources.RS_Batterie)
            {
                result = 0;
                //wenn kein Wert eingegeben wird den vorherigen Übernehmen
                try
                {
                    result = Convert.ToInt32(a);
                    // As for inverters, a zero, negative or non-numeric entry falls back to the battery
                    // count already stored for this cluster.
                    if (result <= 0) result = _Clusterkonfiguration.Clusters[_Idx].AnzahlBatt.Value;
                }
                catch { result = _Clusterkonfiguration.Clusters[_Idx].AnzahlBatt.Value; }

                // Writes the battery count. For example, entering "-3" when 4 batteries are stored
                // writes 4 back, and the cell is then reset to 4.
                _Clusterkonfiguration.Clusters[_Idx].AnzahlBatt.Value = result;                
                

                _ucBatterie.Load(_Idx);
                splitContainer.Panel2.Controls.Clear();
                splitContainer.Panel2.Controls.Add(_ucBatterie);
                return 1; // Wechsel des Batterietyps
            }
            return 0;
        }

        /// <summary>
        /// Follows only the first child at levels 0 and 1 until it reaches a level-2 row, then
        /// auto-sizes the last column of that row's column set to fit all nodes.
        /// </summary>
        void SizeUltraTreeX(UltraTreeNode a)
        {
            if (a.Level < 2)
            {
                foreach (UltraTreeNode b in a.Nodes)
                {
                    SizeUltraTreeX(b);
                    return;
                }
                return;
            }

            // The last column is the one holding the component name and icon.
            a.Override.ColumnSet.Columns[a.Override.ColumnSet.Columns.Count - 1].PerformAutoResize(ColumnAutoSizeMode.AllNodes);
        }

        /// <summary>
        /// Refreshes the total power text and the autonomy text, redraws both bar graphics and then
        /// updates the status through the base page.
        /// </summary>
        void LabelsAktualisieren() 
        {
            lblGesamtleistungWert.Text = _Clusterkonfiguration.GesamtLeistungEineNachkommastelle +
                HiddenStrings.HiddenStringTable.Get(276548);
            // An autonomy time within 0.01 of zero is treated as zero and shows a fixed text
            // instead of the number of days.
            lblAutonomieWert.Text = Math.Abs(Presenter.IstAutonomieZeit-0) < 0.01 ? HiddenStrings.HiddenStringTable.Get(276564) : Presenter.IstAutonomieZeit + HiddenStrings.HiddenStringTable.Get(276558)+ QuareTix.PV.Main.Properties.Resources.RS_Tage;

            Balkengrafiken_zeichnen();
            UpdateStatus();
        }

        void Balkengrafiken_zeichnen()
        {
            //Gesamtleistung
            GesamtleistungZeichnen();

            //Gesamtenergie
            GesamtenergieZeichnen();
        }

        /// <summary>
        /// The scale runs from 0 to 1.2 times the total cluster power, and the design range starts
        /// at the maximum consumption power. For example, a total of 10 kW gives a scale and ranges
        /// of 12, with a marker line at 10.
        /// </summary>
        void GesamtleistungZeichnen()
        {
            double Auslegungsleistung = _Verbrauchsdaten.VerbrauchsleistungMaxkW;
            BalkenPainter balken = new BalkenPainter(picGesamtleistung.Width, picGesamtleistung.Height)
            {
                WithHeader = true,
                TitelGrafik = QuareTix.PV.Main.Properties.Resources.RS_Gesamtleistung +
                    HiddenStrings.HiddenStringTable.Get(276570),
                MinimaleZeichengroesse = 0,
                MaximaleZeichengroesse = _Clusterkonfiguration.GesamtLeistung * 1.2,
                MinimalerWert = 0,
                StartwertAuslegung = Auslegungsleistung,
                SpanneDesAuslegungsbereiches = _Clusterkonfiguration.GesamtLeistung * 1.2,
                SpanneDerWerte = _Clusterkonfiguration.GesamtLeistung * 1.2,
                StartwertToleranz = 0,
                SpanneDesToleranzbereiches = _Clusterkonfiguration.GesamtLeistung * 1.2,
            };

            WertMitLinie linearwert = new WertMitLinie() { AbstandAufSkala = _Clusterkonfiguration.GesamtLeistung, Text = _Clusterkonfiguration.GesamtLeistung.ToString() };
            balken.WerteListe.Add(linearwert);
            this.picGesamtleistung.Image = balken.PaintBar();
        }

        /// <summary>
        /// The design range starts at 4.8 times the total PV generator power; for example, 5 gives
        /// 24. The scale runs to 1.2 times the total battery energy in kWh.
        /// </summary>
        void GesamtenergieZeichnen()
        {
            double Auslegungsleistung = 4.8 * _PVModul.GesamtGeneratorleistung;
            // Builds the ampere-hour part of the marker text, which is appended after the kWh
            // value.
            string AuslegungsleistungStr = HiddenStrings.HiddenStringTable.Get(276584) +
                _Clusterkonfiguration.GesamtBatterieenergieAh + 
                HiddenStrings.HiddenStringTable.Get(276590) ;
            BalkenPainter balken = new BalkenPainter(picGesamtenergie.Width, picGesamtenergie.Height)
            {
                WithHeader = true,
                TitelGrafik = QuareTix.PV.Main.Properties.Resources.RS_Gesamtbatterieenergie + 
                    HiddenStrings.HiddenStringTable.Get(276602),
                MinimaleZeichengroesse = 0,
                MaximaleZeichengroesse = _Clusterkonfiguration.GesamtBatterieenergieKwh * 1.2,
                MinimalerWert = 0,
                StartwertAuslegung = Auslegungsleistung,
                SpanneDesAuslegungsbereiches = _Clusterkonfiguration.GesamtBatterieenergieKwh * 1.2,
                SpanneDerWerte = _Clusterkonfiguration.GesamtBatterieenergieKwh * 1.2,
                StartwertToleranz = 0,
                SpanneDesToleranzbereiches = _Clusterkonfiguration.GesamtBatterieenergieKwh * 1.2
            };

            WertMitLinie linearwert = new WertMitLinie() { AbstandAufSkala = _Clusterkonfiguration.GesamtBatterieenergieKwh, Text = _Clusterkonfiguration.GesamtBatterieenergieKwh +
                HiddenStrings.HiddenStringTable.Get(276618) + AuslegungsleistungStr };
            balken.WerteListe.Add(linearwert);
            this.picGesamtenergie.Image = balken.PaintBar();
        }

        /// <summary>
        /// Rebuilds the whole tree from the model. It clears every node, so any selection or
        /// expansion state is lost and has to be restored by the caller.
        /// </summary>
        private void Clusterliste_aufbauen()
        {
            UltraTreeNode systemNode = null;
            UltraTreeNode clusterNode = null;
	        UltraTreeNode batterieNode = null;
	        UltraTreeNode wrNode = null;

            //Clusterlisteaufbauen
            treeClusters.BeginUpdate();
            // Starts from an empty tree so that nodes from a removed cluster do not survive the
            // rebuild.
            treeClusters.Nodes.Clear();

            //Systemkonfiguration
            treeClusters.Override.SelectionType = SelectType.Default;
            // A running counter gives every node a unique key. With two clusters, the keys are 0
            // for the system node, then 1, 2, 3 and 4, 5, 6 for each cluster with its inverter and
            // battery rows.
            int index = 0;
            systemNode = treeClusters.Nodes.Add(index.ToString(), QuareTix.PV.Main.Properties.Resources.RS_Systemkonfiguration);
            systemNode.Override.ColumnSet = treeClusters.ColumnSettings.RootColumnSet;
            systemNode.Cells[0].Value = QuareTix.PV.Main.Properties.Resources.RS_Systemkonfiguration;
            systemNode.Tag = QuareTix.PV.Main.Properties.Resources.RS_Systemkonfiguration;
            index++;

            // Tree position and model index line up: the cluster at model index i is child i of
            // the system node. _Idx depends on this.
            for (int i = 0; i < _Clusterkonfiguration.Clusters.Count; i++)
            {
                int cid = i + 1;
                clusterNode = systemNode.Nodes.Add(index.ToString(), QuareTix.PV.Main.Properties.Resources.RS_Cluster +
                    HiddenStrings.HiddenStringTable.Get(276624) +
                    cid);
                clusterNode.Tag = QuareTix.PV.Main.Properties.Resources.RS_Cluster;
                clusterNode.Override.ColumnSet = treeClusters.ColumnSettings.ColumnSets[HiddenStrings.HiddenStringTable.Get(276630)];
                clusterNode.Override.CellClickAction = CellClickAction.EditCell;
                clusterNode.Cells[0].Value = _Clusterkonfiguration.Clusters[i].ClusterName;
                // A cluster without a name shows a generated label that uses its 1-based number.
                if (String.IsNullOrEmpty(_Clusterkonfiguration.Clusters[i].ClusterName))
                    clusterNode.Cells[0].Value = QuareTix.PV.Main.Properties.Resources.RS_System1 + HiddenStrings.HiddenStringTable.Get(276656) + cid;
                index++;

                //WR
                wrNode = clusterNode.Nodes.Add(index.ToString(), QuareTix.PV.Main.Properties.Resources.RS_Wechselrichter);
                wrNode.Tag = QuareTix.PV.Main.Properties.Resources.RS_Wechselrichter;
                wrNode.Override.ColumnSet = treeClusters.ColumnSettings.ColumnSets[HiddenStrings.HiddenStringTable.Get(276662)];
                wrNode.Override.CellClickAction = CellClickAction.EditCell;
                wrNode.Cells[0].Value = _Clusterkonfiguration.Clusters[i].AnzahlWR.Value.ToString();
                wrNode.Cells[1].Value = HiddenStrings.HiddenStringTable.Get(276694);
                wrNode.Cells[2].Value = _Clusterkonfiguration.Clusters[i].BattWechselrichter.Parameter.Name;
                wrNode.Cells[2].Appearance.Image = Images.SI5048_16;
                wrNode.Expanded = true;
                index++;

                //Batterie
                batterieNode = clusterNode.Nodes.Add(index.ToString(), QuareTix.PV.Main.Properties.Resources.RS_Batterie);
                batterieNode.Tag = QuareTix.PV.Main.Properties.Resources.RS_Batterie;
                batterieNode.Override.ColumnSet = treeClusters.ColumnSettings.ColumnSets[HiddenStrings.HiddenStringTable.Get(276700)];
                // The column set is the shared object from the tree's ColumnSets collection, so
                // this width applies to every node that uses it, not just this battery row.
                var currentColumn = batterieNode.Override.ColumnSet.Columns[batterieNode.Override.ColumnSet.Columns.Count - 1];
                // Fits the last column to the left panel less 115 pixels; for example, a 400-pixel
                // panel gives a 285-pixel column.
                currentColumn.LayoutInfo.PreferredCellSize = new Size(splitContainer.Panel1.Width - 115, currentColumn.LayoutInfo.PreferredCellSize.Height);
                batterieNode.Override.CellClickAction = CellClickAction.EditCell;
                batterieNode.Cells[0].Value = _Clusterkonfiguration.Clusters[i].AnzahlBatt.Value.ToInvString();
                batterieNode.Cells[1].Value = HiddenStrings.HiddenStringTable.Get(276732);
                batterieNode.Cells[2].Value = _Clusterkonfiguration.Clusters[i].Batterie.BatterieDBParameter.Name;
                batterieNode.Cells[2].Appearance.Image = Images.batterie;
                index++;
            }

            GuiConfig.SizeUltraTree(treeClusters);
            treeClusters.ExpandAll();

            treeClusters.EndUpdate();
            // After a rebuild the right panel always shows the system detail control.
            splitContainer.Panel2.Controls.Clear();
            splitContainer.Panel2.Controls.Add(_ucClusterKonfiguration);
        }
        #endregion

        #region Events

        /// <summary>
        /// Wired to the left panel's SizeChanged event so the name column is refitted whenever the
        /// tree area changes size.
        /// </summary>
        private void tsbAusgleichen_Click(object sender, EventArgs e)
        {
            SizeUltraTreeX(treeClusters.Nodes[0]);
        }

        /// <summary>
        /// Acts only when a cluster node is selected. It appends a copy of that cluster at the end
        /// of the list rather than next to the original.
        /// </summary>
        private void tsbAdd_Click(object sender, EventArgs e)
        {
            if (treeClusters.SelectedNodes[0].Level != 1) return;
                      
            _Idx = treeClusters.SelectedNodes[0].Index;
           
            // The presenter makes the copy; the new cluster then gets the next tree position after
            // the rebuild.
            _Clusterkonfiguration.Clusters.Add(Presenter.CopyCluster(_Clusterkonfiguration.Clusters[_Idx]));

            // Rebuilds the tree before reselecting the root, because the old nodes no longer match
            // the model once the cluster list has changed.
            Clusterliste_aufbauen();
            LabelsAktualisieren();
            PVComponentsListeAufbauen();
            _ucClusterKonfiguration.UpdateMultiClusterBoxCombo();
            
            ErrorController.Instance.CollectErrorsAndSend();
        }

        /// <summary>
        /// Acts only on a cluster node. AfterSelect enables the button only when there is more than
        /// one cluster, so at least one cluster always remains.
        /// </summary>
        private void tsbDelete_Click(object sender, EventArgs e)
        {
            if (treeClusters.SelectedNodes[0].Level != 1) return;

            _Idx = treeClusters.SelectedNodes[0].Index;

            // Removes by tree position, which matches the model index because both lists are built
            // in the same order.
            _Clusterkonfiguration.Clusters.RemoveAt(_Idx);

            Clusterliste_aufbauen();
            LabelsAktualisieren();
            PVComponentsListeAufbauen();
            _ucClusterKonfiguration.UpdateMultiClusterBoxCombo();
            ErrorController.Instance.CollectErrorsAndSend();
        }

        /// <summary>
        /// When the page loses focus, every cluster's battery gets its standard load values again.
        /// </summary>
        private void ucClusters_Leave(object sender, EventArgs e)
        {
            foreach (ClusterModel c in this._Clusterkonfiguration.Clusters)
            {
                BatterieModelOffGrid.SetStandardLoadValues(c.Batterie);
                
            }
        }

        /// <summary>
        /// Commits an edit once the cell leaves edit mode, using the value recorded by
        /// CellValueChanged rather than the cell's own contents.
        /// </summary>
        private void treeClusters_AfterCellExitEditMode(object sender, AfterCellExitEditModeEventArgs e)
        {
            UltraTreeNode node = e.Node;
            if (_BoxValue == null) return;
            // For a level-2 node the parent is its cluster. For a cluster node the parent is the
            // system node, so the cluster node's own index is used instead.
            _Idx = treeClusters.SelectedNodes[0].Level == 1 ? treeClusters.SelectedNodes[0].Index : treeClusters.SelectedNodes[0].Parent.Index;
            // Records which kind of row was edited so that Anzahlpruefung knows whether to update
            // the inverter or the battery count.
            _ItemTyp = treeClusters.SelectedNodes[0].Tag.ToString();

            if (node.Level == 1)
            {   // Clusternamen                                         
                if (node.Cells[0].Value == null) return;
                // Takes the node's position among its siblings as the model index and ignores any
                // node beyond the model's cluster count.
                int idx = node.ParentNodesCollection.IndexOf(node);
                if (idx >= this._Clusterkonfiguration.Clusters.Count) return;
                String name = node.Cells[0].Value.ToString();
                if (name != "")
                    this._Clusterkonfiguration.Clusters[idx].ClusterName = node.Cells[0].Value.ToString();
                else //wenn keine Eingabe dann Vorgän
                {
                    // An empty name is not stored; the cell goes back to the name already in the
                    // model.
                    node.Cells[0].Value = _Clusterkonfiguration.Clusters[idx].ClusterName;
                }
            }
            else
            {   // Anzahl an WR bzw. Batt
                //Anzahlcheck
                int typ = Anzahlpruefung(_BoxValue);
                // Puts the accepted count back into the cell, so invalid input such as "abc" is
                // replaced by the stored count.
                if (typ == 0)
                    node.Cells[0].Value = (object)this._Clusterkonfiguration.Clusters[_Idx].AnzahlWR.Value;
                else
                    node.Cells[0].Value = (object)this._Clusterkonfiguration.Clusters[_Idx].AnzahlBatt.Value;
            }

            // Clears the pending value so that leaving edit mode again without typing does not
            // repeat the commit.
            _BoxValue = null;
            LabelsAktualisieren();
            ErrorController.Instance.CollectErrorsAndSend();
        }

        /// <summary>
        /// Changes the right panel to match the selected level and sets _Idx and _ItemTyp for later
        /// edits and change events.
        /// </summary>
        void treeClusters_AfterSelect(object sender, SelectEventArgs e)
        {
            if (treeClusters.SelectedNodes.Count == 0) return;

            // Resets the shared state first, so a root selection leaves _Idx at -1 and _ItemTyp at
            // null.
            _Idx = -1;
            _ItemTyp = null;

            if (treeClusters.SelectedNodes[0].Level == 0)            
            {
                LabelsAktualisieren();
                splitContainer.Panel2.Controls.Clear();
                splitContainer.Panel2.Controls.Add(_ucClusterKonfiguration);
            }
            else if (treeClusters.SelectedNodes[0].Level == 1)
            {
                _Idx = treeClusters.SelectedNodes[0].Index;
                BatterieAnzeigen();
            }
            else
            {
                // For an inverter or battery row, the cluster index comes from the parent cluster
                // node.
                _Idx = treeClusters.SelectedNodes[0].Parent.Index;
                _ItemTyp = treeClusters.SelectedNodes[0].Tag.ToString();
                BatterieAnzeigen();
            }
            // Delete needs a cluster node and at least two clusters.
            if (_Clusterkonfiguration.Clusters.Count>1 && treeClusters.SelectedNodes[0].Level == 1)
            {
                tsbDelete.Enabled = true;
            }
            else
            {
                tsbDelete.Enabled = false;
            }
            // Copying a cluster is allowed only for a cluster node and only when the AC grid is
            // three-phase.
            if (ModelClass.Instance.ACNetz.IsDreiPhasig && treeClusters.SelectedNodes[0].Level == 1)
            {
                tsbAdd.Enabled = true;
            }
            else
            {
                tsbAdd.Enabled = false;
            }
        }

        /// <summary>
        /// Clears the panel before loading the detail control with the cluster at _Idx, then shows
        /// it again.
        /// </summary>
        private void BatterieAnzeigen()
        {
            splitContainer.Panel2.Controls.Clear();
            _ucBatterie.Load(_Idx);
            splitContainer.Panel2.Controls.Add(_ucBatterie);
        }
        
        /// <summary>
        /// Handles detail control changes. For the root selection it rebuilds the whole tree;
        /// otherwise it only updates the component names of the cluster at _Idx.
        /// </summary>
        private void _Node_changed(object sender, EventArgs e)
        {
            if (treeClusters.SelectedNodes[0].Level == 0)
            {
                Clusterliste_aufbauen();
                PVComponentsListeAufbauen();
            }
            else
            {
                // Uses the fixed layout from Clusterliste_aufbauen, with the inverter row as the
                // first child and the battery row as the second.
                this.treeClusters.Nodes[0].Nodes[_Idx].Nodes[0].Cells[2].Value = 
                    _Clusterkonfiguration.Clusters[_Idx].BattWechselrichter.Parameter.Name;
                this.treeClusters.Nodes[0].Nodes[_Idx].Nodes[1].Cells[2].Value = 
                    _Clusterkonfiguration.Clusters[_Idx].Batterie.BatterieDBParameter.Name;
            }
            LabelsAktualisieren();
        }

        /// <summary>
        /// Only records the new value; the model is not changed until AfterCellExitEditMode.
        /// </summary>
        private void treeClusters_CellValueChanged(object sender, CellValueChangedEventArgs e)
        {
            _BoxValue = e.CurrentValue; 
        }

        /// <summary>
        /// Resize handler for the power panel that redraws the graphic at the new picture size,
        /// unless the base page reports that resizing is not allowed.
        /// </summary>
        private void ucClusters_Layout(object sender, EventArgs e)
        {
            if (!CanResize) return;

            GesamtleistungZeichnen();
        }

        /// <summary>
        /// Resize handler for the energy panel, working the same way as the power panel handler.
        /// </summary>
        private void ucClusters_Layout_1(object sender, EventArgs e)
        {
            if (!CanResize) return;

            GesamtenergieZeichnen();
        }
        #endregion

        #region Dispose
        /// <summary>
        /// Disposes the designer component container when disposing is true, then hands over to the
        /// base class.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
    }
}
