namespace QuareTix.PV.Main.GUI.UserControls
{
    partial class UserControlDbFastSelection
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlDbFastSelection));
            this.tableLayoutPanelDbFastSelection = new System.Windows.Forms.TableLayoutPanel();
            this.labelCompany = new System.Windows.Forms.Label();
            this.labelModel = new System.Windows.Forms.Label();
            this.comboBoxCompany = new System.Windows.Forms.ComboBox();
            this.comboBoxModel = new System.Windows.Forms.ComboBox();
            this.panelGridLines = new System.Windows.Forms.Panel();
            this.buttonExtendedSelection = new System.Windows.Forms.Button();
            this.pictureBoxInfo = new System.Windows.Forms.PictureBox();
            this.panelOnlyFavorites = new System.Windows.Forms.Panel();
            this.ultraLinkLabelConfigureFavorites = new Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel();
            this.checkBoxOnlyFavorites = new System.Windows.Forms.CheckBox();
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            this.tableLayoutPanelDbFastSelection.SuspendLayout();
            this.panelGridLines.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo)).BeginInit();
            this.panelOnlyFavorites.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanelDbFastSelection
            // 
            resources.ApplyResources(this.tableLayoutPanelDbFastSelection, "tableLayoutPanelDbFastSelection");
            this.tableLayoutPanelDbFastSelection.Controls.Add(this.labelCompany, 0, 0);
            this.tableLayoutPanelDbFastSelection.Controls.Add(this.labelModel, 1, 0);
            this.tableLayoutPanelDbFastSelection.Controls.Add(this.comboBoxCompany, 0, 1);
            this.tableLayoutPanelDbFastSelection.Controls.Add(this.comboBoxModel, 1, 1);
            this.tableLayoutPanelDbFastSelection.Controls.Add(this.panelGridLines, 2, 1);
            this.tableLayoutPanelDbFastSelection.Controls.Add(this.panelOnlyFavorites, 0, 2);
            this.tableLayoutPanelDbFastSelection.Name = "tableLayoutPanelDbFastSelection";
            // 
            // labelCompany
            // 
            resources.ApplyResources(this.labelCompany, "labelCompany");
            this.labelCompany.Name = "labelCompany";
            // 
            // labelModel
            // 
            resources.ApplyResources(this.labelModel, "labelModel");
            this.labelModel.Name = "labelModel";
            // 
            // comboBoxCompany
            // 
            this.comboBoxCompany.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.comboBoxCompany.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            resources.ApplyResources(this.comboBoxCompany, "comboBoxCompany");
            this.comboBoxCompany.FormattingEnabled = true;
            this.comboBoxCompany.Name = "comboBoxCompany";
            this.comboBoxCompany.Tag = "TableCompanys";
            this.comboBoxCompany.SelectedIndexChanged += new System.EventHandler(this.combobox_datasets1_SelectedIndexChanged);
            // 
            // comboBoxModel
            // 
            this.comboBoxModel.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.comboBoxModel.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            resources.ApplyResources(this.comboBoxModel, "comboBoxModel");
            this.comboBoxModel.FormattingEnabled = true;
            this.comboBoxModel.Name = "comboBoxModel";
            this.comboBoxModel.Tag = "";
            this.comboBoxModel.SelectedIndexChanged += new System.EventHandler(this.combobox_datasets2_SelectedIndexChanged);
            // 
            // panelGridLines
            // 
            this.panelGridLines.Controls.Add(this.buttonExtendedSelection);
            this.panelGridLines.Controls.Add(this.pictureBoxInfo);
            resources.ApplyResources(this.panelGridLines, "panelGridLines");
            this.panelGridLines.Name = "panelGridLines";
            // 
            // buttonExtendedSelection
            // 
            this.buttonExtendedSelection.Image = global::QuareTix.PV.Main.Images.tabelle;
            resources.ApplyResources(this.buttonExtendedSelection, "buttonExtendedSelection");
            this.buttonExtendedSelection.Name = "buttonExtendedSelection";
            this.toolTip.SetToolTip(this.buttonExtendedSelection, resources.GetString("buttonExtendedSelection.ToolTip"));
            this.buttonExtendedSelection.UseVisualStyleBackColor = true;
            this.buttonExtendedSelection.Click += new System.EventHandler(this.ultraExtendedSelectionButton_Click);
            // 
            // pictureBoxInfo
            // 
            this.pictureBoxInfo.Cursor = System.Windows.Forms.Cursors.Hand;
            this.pictureBoxInfo.Image = global::QuareTix.PV.Main.Images.meldungen_info;
            resources.ApplyResources(this.pictureBoxInfo, "pictureBoxInfo");
            this.pictureBoxInfo.Name = "pictureBoxInfo";
            this.pictureBoxInfo.TabStop = false;
            this.pictureBoxInfo.Click += new System.EventHandler(this.pictureBoxInfo_Click);
            // 
            // panelOnlyFavorites
            // 
            this.tableLayoutPanelDbFastSelection.SetColumnSpan(this.panelOnlyFavorites, 3);
            this.panelOnlyFavorites.Controls.Add(this.ultraLinkLabelConfigureFavorites);
            this.panelOnlyFavorites.Controls.Add(this.checkBoxOnlyFavorites);
            resources.ApplyResources(this.panelOnlyFavorites, "panelOnlyFavorites");
            this.panelOnlyFavorites.Name = "panelOnlyFavorites";
            // 
            // ultraLinkLabelConfigureFavorites
            // 
            resources.ApplyResources(this.ultraLinkLabelConfigureFavorites, "ultraLinkLabelConfigureFavorites");
            this.ultraLinkLabelConfigureFavorites.Name = "ultraLinkLabelConfigureFavorites";
            this.ultraLinkLabelConfigureFavorites.TabStop = true;
            this.ultraLinkLabelConfigureFavorites.LinkClicked += new Infragistics.Win.FormattedLinkLabel.LinkClickedEventHandler(this.ultraLinkLabelConfigureFavorites_LinkClicked);
            // 
            // checkBoxOnlyFavorites
            // 
            resources.ApplyResources(this.checkBoxOnlyFavorites, "checkBoxOnlyFavorites");
            this.checkBoxOnlyFavorites.Name = "checkBoxOnlyFavorites";
            this.checkBoxOnlyFavorites.UseVisualStyleBackColor = true;
            this.checkBoxOnlyFavorites.Click += new System.EventHandler(this.buttonOnlyFavorites_Click);
            // 
            // UserControlDbFastSelection
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanelDbFastSelection);
            this.Name = "UserControlDbFastSelection";
            this.tableLayoutPanelDbFastSelection.ResumeLayout(false);
            this.tableLayoutPanelDbFastSelection.PerformLayout();
            this.panelGridLines.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo)).EndInit();
            this.panelOnlyFavorites.ResumeLayout(false);
            this.panelOnlyFavorites.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

    }
}
