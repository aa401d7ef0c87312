namespace QuareTix.PV.Main.GUI.UserControls
{
    partial class UserControlMeteoFastSelection
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlMeteoFastSelection));
            this.tableLayoutPanelDbFastSelection = new System.Windows.Forms.TableLayoutPanel();
            this.labelCountries = new System.Windows.Forms.Label();
            this.labelLocations = new System.Windows.Forms.Label();
            this.comboboxCountries = new System.Windows.Forms.ComboBox();
            this.comboboxLocations = new System.Windows.Forms.ComboBox();
            this.pnlGrid = new System.Windows.Forms.Panel();
            this.buttonExtendedSelection = new System.Windows.Forms.Button();
            this.tableLayoutPanelDbFastSelection.SuspendLayout();
            this.pnlGrid.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanelDbFastSelection
            // 
            resources.ApplyResources(this.tableLayoutPanelDbFastSelection, "tableLayoutPanelDbFastSelection");
            this.tableLayoutPanelDbFastSelection.Controls.Add(this.labelCountries, 0, 0);
            this.tableLayoutPanelDbFastSelection.Controls.Add(this.labelLocations, 1, 0);
            this.tableLayoutPanelDbFastSelection.Controls.Add(this.comboboxCountries, 0, 1);
            this.tableLayoutPanelDbFastSelection.Controls.Add(this.comboboxLocations, 1, 1);
            this.tableLayoutPanelDbFastSelection.Controls.Add(this.pnlGrid, 2, 1);
            this.tableLayoutPanelDbFastSelection.Name = "tableLayoutPanelDbFastSelection";
            // 
            // labelCountries
            // 
            resources.ApplyResources(this.labelCountries, "labelCountries");
            this.labelCountries.Name = "labelCountries";
            // 
            // labelLocations
            // 
            resources.ApplyResources(this.labelLocations, "labelLocations");
            this.labelLocations.Name = "labelLocations";
            // 
            // comboboxCountries
            // 
            this.comboboxCountries.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
            this.comboboxCountries.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            resources.ApplyResources(this.comboboxCountries, "comboboxCountries");
            this.comboboxCountries.FormattingEnabled = true;
            this.comboboxCountries.Name = "comboboxCountries";
            this.comboboxCountries.Tag = "Country";
            this.comboboxCountries.SelectedIndexChanged += new System.EventHandler(this.comboBoxCountries_SelectedIndexChanged);
            // 
            // comboboxLocations
            // 
            this.comboboxLocations.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
            this.comboboxLocations.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            resources.ApplyResources(this.comboboxLocations, "comboboxLocations");
            this.comboboxLocations.Name = "comboboxLocations";
            this.comboboxLocations.Tag = "Locations";
            this.comboboxLocations.SelectedIndexChanged += new System.EventHandler(this.comboBoxLocations_SelectedIndexChanged);
            // 
            // pnlGrid
            // 
            this.pnlGrid.Controls.Add(this.buttonExtendedSelection);
            resources.ApplyResources(this.pnlGrid, "pnlGrid");
            this.pnlGrid.Name = "pnlGrid";
            // 
            // buttonExtendedSelection
            // 
            this.buttonExtendedSelection.Image = global::QuareTix.PV.Main.Images.tabelle;
            resources.ApplyResources(this.buttonExtendedSelection, "buttonExtendedSelection");
            this.buttonExtendedSelection.Name = "buttonExtendedSelection";
            this.buttonExtendedSelection.UseVisualStyleBackColor = true;
            this.buttonExtendedSelection.Click += new System.EventHandler(this.ultraExtendedSelectionButton_Click);
            // 
            // UserControlMeteoFastSelection
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanelDbFastSelection);
            this.Name = "UserControlMeteoFastSelection";
            this.tableLayoutPanelDbFastSelection.ResumeLayout(false);
            this.tableLayoutPanelDbFastSelection.PerformLayout();
            this.pnlGrid.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

    }
}
