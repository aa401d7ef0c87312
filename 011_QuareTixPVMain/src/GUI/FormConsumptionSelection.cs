/*
 * Windows Forms dialog that lists consumption items from its ConsumptionSelectViewModel in a tree
 * under one fixed root node and shows the details of the selected item. ViewModel must be assigned
 * before Initialize is called, which builds the tree and then reselects ViewModel.SelectedId. The
 * import and delete toolbar buttons run view-model commands, then rebuild the tree and reselect in
 * that same order. Selecting a node writes its Id back to ViewModel.SelectedId and toggles the
 * detail panel and the Next button. The Help button and the form's help request both run the
 * OnHelp command.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.Entity;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTree;
using QuareTix.Common.Forms;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.Properties;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;


namespace QuareTix.PV.Main.GUI {
  public class FormConsumptionSelection : Form, IDbEditView<ConsumptionSelectViewModel> {
    private IContainer components = null;
    private TableLayoutPanel tableLayoutPanel;
    private UltraTree treeView;
    private TableLayoutPanel panelComp;
    private ToolStrip toolStrip;
    private ToolStripButton toolStripButtonAddCompFav;
    private ToolStripButton toolStripButtonDeleteComp;
    private Panel panelButtons;
    private Button buttonHelp;
    private Button wizardCancelButton;
    private Button wizardNextButton;
    private Label labelName;
    private Label labelDescription;
    private Label labelValueCount;
    private Label labelNumberOfDays;
    private Label labelConsumption;
    private Label labelUpdatedAt;
    private UltraTextEditor tbDescription;
    private UltraTextEditor tbInternalName;
    private Label lblUpdatedAt;
    private UltraNumericEditor tbYearlyConsumption;
    private Label lblConsumption;
    private Label lblNumberOfDays;
    private Label lblValueCount;
    private Label labelSpacer;
    private Label labelYearlyConsumption;
    private Label labelYearlyConsumptionUnit;
    private ToolStripSeparator toolStripSeparator1;

    /// <summary>
    /// Gets or sets the ViewModel
    /// </summary>
    public ConsumptionSelectViewModel ViewModel { get; set; }

    /// <summary>
    /// Initializes a new instance of the <see cref="FormConsumptionSelection"/> class.
    /// </summary>
    public FormConsumptionSelection () {
      InitializeComponent();
      GuiConfig.Instance.ConfigureControls(this);
    }

    /// <summary>
    /// The order matters: updateTree reads treeView.Nodes[0], which only exists after
    /// updateTreeForList has rebuilt the tree.
    /// </summary>
    public void Initialize() {
      updateTreeForList();
      updateTree();
    }

    /// <summary>
    /// Each child node's key is the item's Id as a string and its Tag is the item itself;
    /// updateTree parses these keys back into Guids to find the selection.
    /// </summary>
    private void updateTreeForList() {
      treeView.BeginUpdate();
      treeView.Nodes.Clear();

      // The root node has no Tag, so selecting it hands null to showSelectedNodeContent.
      UltraTreeNode defaultListNode = treeView.Nodes.Add(Guid.Empty.ToString(), Resources.RS_Lastprofile);
      defaultListNode.LeftImages.Add(Images.chart_line);

      foreach (ConsumptionViewModelItem item in ViewModel.Items) {
        UltraTreeNode userNode = new UltraTreeNode(item.Id.ToString(), item.Name);
        userNode.Tag = item;
        userNode.LeftImages.Add(Images.chart_line);

        defaultListNode.Nodes.Add(userNode);
      }

      treeView.ExpandAll();
      treeView.EndUpdate();
    }

    public void toolStripButtonAddCompFav_Click(object sender, EventArgs e ) {
      ViewModel.OnImport.Execute(null);
      updateTreeForList();
      updateTree();
    }

    //event treeView.AfterSelect
    private void showSelectedNodeContent(ConsumptionViewModelItem node) {
      // A null item means the root node was picked: the details are hidden, Next is disabled and
      // the selection is reset to Guid.Empty.
      if (node == null) {
        panelComp.Visible = false;
        wizardNextButton.Enabled = false;
        ViewModel.SelectedId = Guid.Empty;
      }
      else {
        panelComp.Visible = true;
        wizardNextButton.Enabled = true;
        ViewModel.SelectedId = node.Id;
      }

      tbInternalName.Text = node == null ? string.Empty : node.Name;
      tbDescription.Text = node == null ? string.Empty : node.Description;
      lblValueCount.Text = node == null ? string.Empty : node.NoOfValues.ToString();
      lblNumberOfDays.Text = node == null ? string.Empty : node.NoOfDays.ToString();
      // The "0." format rounds to a whole number, so 1234.6 is shown as "1235 kWh".
      lblConsumption.Text = node == null ? string.Empty : string.Format("{0:0.} kWh", node.TotalConsumptionCalculated);
      lblUpdatedAt.Text = node == null ? string.Empty : node.UpdatedAt.ToString();
      tbYearlyConsumption.Value = node == null ? 0d : node.TotalConsumption;

      // Delete is enabled only for items flagged IsUserDefined.
      toolStripButtonDeleteComp.Enabled = node == null ? false : node.IsUserDefined;
    }


    /// <summary>
    /// With an empty SelectedId the root node is chosen. Otherwise the children are searched by
    /// key. If no child matches, for example after the selected item was deleted, the tree
    /// selection is left unchanged.
    /// </summary>
    private void updateTree() {
      Guid currentSelection = ViewModel.SelectedId;

      UltraTreeNode toSelect = null;

      if (currentSelection.Equals(Guid.Empty)) {
        toSelect = treeView.Nodes[0];
      }

      foreach (UltraTreeNode node in treeView.Nodes[0].Nodes) {
        if (currentSelection.Equals(new Guid(node.Key))) {
          toSelect = node;
          break;
        }
      }

      if (toSelect != null) {
        toSelect.Selected = true;
        treeView.ActiveNode = toSelect;
        treeView.TopNode = toSelect;
      }
    }



    private void treeView_AfterSelect(object sender, SelectEventArgs e) {
      // An event with no new selection is ignored, so the detail panel keeps showing the last
      // item.
      if (e.NewSelections.Count < 1) {
        return;
      }

      var item = (ConsumptionViewModelItem)e.NewSelections[0].Tag;
      showSelectedNodeContent(item);
    }

    private void toolStripButtonDeleteComp_Click( object sender, EventArgs e ) {
      ViewModel.OnDelete.Execute(null);

      updateTreeForList();
      updateTree();
    }

    /// <summary>
    /// The edited value is stored only when focus leaves the editor, and it goes to
    /// ViewModel.SelecedItem, not to the node's item.
    /// </summary>
    private void tbYearlyConsumption_Leave(object sender, EventArgs e) {
      ViewModel.SelecedItem.TotalConsumption = (double)tbYearlyConsumption.Value;
    }


    private void buttonHelp_Click(object sender, EventArgs e) {
      showHelp();
    }

    private void FormConsumptionSelection_HelpRequested(object sender, HelpEventArgs hlpevent) {
      showHelp();
    }

    private void showHelp() {
      ViewModel.OnHelp.Execute(null);
    }

    /// <summary>
    /// Releases the resources used by the form.
    /// </summary>
    protected override void Dispose(bool disposing) {
      if (disposing && components != null) {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Next closes the dialog with DialogResult.OK and Cancel with DialogResult.Cancel. The yearly
    /// consumption editor takes doubles up to 1e29, using a 9.2 input mask.
    /// </summary>
    private void InitializeComponent() {
      ComponentResourceManager resources = new ComponentResourceManager(typeof(FormConsumptionSelection));
      tableLayoutPanel = new TableLayoutPanel();
      toolStrip = new ToolStrip();
      toolStripButtonAddCompFav = new ToolStripButton();
      toolStripSeparator1 = new ToolStripSeparator();
      toolStripButtonDeleteComp = new ToolStripButton();
      treeView = new UltraTree();
      panelComp = new TableLayoutPanel();
      tbInternalName = new UltraTextEditor();
      tbDescription = new UltraTextEditor();
      labelName = new Label();
      labelDescription = new Label();
      labelValueCount = new Label();
      labelNumberOfDays = new Label();
      labelConsumption = new Label();
      lblConsumption = new Label();
      lblNumberOfDays = new Label();
      lblValueCount = new Label();
      labelSpacer = new Label();
      labelYearlyConsumption = new Label();
      labelYearlyConsumptionUnit = new Label();
      labelUpdatedAt = new Label();
      lblUpdatedAt = new Label();
      tbYearlyConsumption = new UltraNumericEditor();
      panelButtons = new Panel();
      buttonHelp = new Button();
      wizardCancelButton = new Button();
      wizardNextButton = new Button();
      tableLayoutPanel.SuspendLayout();
      toolStrip.SuspendLayout();
      ((ISupportInitialize)treeView).BeginInit();
      panelComp.SuspendLayout();
      ((ISupportInitialize)tbInternalName).BeginInit();
      ((ISupportInitialize)tbDescription).BeginInit();
      ((ISupportInitialize)tbYearlyConsumption).BeginInit();
      panelButtons.SuspendLayout();
      this.SuspendLayout();
      // 
      // tableLayoutPanel
      // 
      tableLayoutPanel.BackColor = System.Drawing.SystemColors.ControlLight;
      resources.ApplyResources(tableLayoutPanel, "tableLayoutPanel");
      tableLayoutPanel.Controls.Add(toolStrip, 0, 0);
      tableLayoutPanel.Controls.Add(treeView, 0, 1);
      tableLayoutPanel.Controls.Add(panelComp, 2, 1);
      tableLayoutPanel.Name = "tableLayoutPanel";
      // 
      // toolStrip
      // 
      toolStrip.BackColor = System.Drawing.Color.White;
      tableLayoutPanel.SetColumnSpan(toolStrip, 3);
      resources.ApplyResources(toolStrip, "toolStrip");
      toolStrip.Items.AddRange(new ToolStripItem[] { toolStripButtonAddCompFav, toolStripSeparator1, toolStripButtonDeleteComp });
      toolStrip.LayoutStyle = ToolStripLayoutStyle.Flow;
      toolStrip.Name = "toolStrip";
      toolStrip.RenderMode = ToolStripRenderMode.System;
      // 
      // toolStripButtonAddCompFav
      // 
      toolStripButtonAddCompFav.Image = Images.neu;
      resources.ApplyResources(toolStripButtonAddCompFav, "toolStripButtonAddCompFav");
      toolStripButtonAddCompFav.Name = "toolStripButtonAddCompFav";
      toolStripButtonAddCompFav.Click += new EventHandler(toolStripButtonAddCompFav_Click);
      // 
      // toolStripSeparator1
      // 
      toolStripSeparator1.Name = "toolStripSeparator1";
      resources.ApplyResources(toolStripSeparator1, "toolStripSeparator1");
      // 
      // toolStripButtonDeleteComp
      // 
      toolStripButtonDeleteComp.Image = Images.loeschen;
      resources.ApplyResources(toolStripButtonDeleteComp, "toolStripButtonDeleteComp");
      toolStripButtonDeleteComp.Name = "toolStripButtonDeleteComp";
      toolStripButtonDeleteComp.Click += new EventHandler(toolStripButtonDeleteComp_Click);
      // 
      // treeView
      // 
      resources.ApplyResources(treeView, "treeView");
      treeView.HideSelection = false;
      treeView.Name = "treeView";
      treeView.AfterSelect += new AfterNodeSelectEventHandler(treeView_AfterSelect);
      // 
      // panelComp
      // 
      panelComp.BackColor = System.Drawing.SystemColors.ButtonHighlight;
      resources.ApplyResources(panelComp, "panelComp");
      panelComp.Controls.Add(tbInternalName, 2, 0);
      panelComp.Controls.Add(tbDescription, 2, 1);
      panelComp.Controls.Add(labelName, 1, 0);
      panelComp.Controls.Add(labelDescription, 1, 1);
      panelComp.Controls.Add(labelValueCount, 1, 2);
      panelComp.Controls.Add(labelNumberOfDays, 1, 3);
      panelComp.Controls.Add(labelConsumption, 1, 4);
      panelComp.Controls.Add(lblConsumption, 2, 4);
      panelComp.Controls.Add(lblNumberOfDays, 2, 3);
      panelComp.Controls.Add(lblValueCount, 2, 2);
      panelComp.Controls.Add(labelSpacer, 0, 0);
      panelComp.Controls.Add(labelYearlyConsumption, 1, 7);
      panelComp.Controls.Add(labelYearlyConsumptionUnit, 3, 7);
      panelComp.Controls.Add(labelUpdatedAt, 1, 5);
      panelComp.Controls.Add(lblUpdatedAt, 2, 5);
      panelComp.Controls.Add(tbYearlyConsumption, 2, 7);
      panelComp.Name = "panelComp";
      // 
      // tbInternalName
      // 
      resources.ApplyResources(tbInternalName, "tbInternalName");
      panelComp.SetColumnSpan(tbInternalName, 2);
      tbInternalName.MaxLength = 255;
      tbInternalName.Name = "tbInternalName";
      // 
      // tbDescription
      // 
      panelComp.SetColumnSpan(tbDescription, 2);
      resources.ApplyResources(tbDescription, "tbDescription");
      tbDescription.MaxLength = 1024;
      tbDescription.Name = "tbDescription";
      // 
      // labelName
      // 
      resources.ApplyResources(labelName, "labelName");
      labelName.Name = "labelName";
      // 
      // labelDescription
      // 
      resources.ApplyResources(labelDescription, "labelDescription");
      labelDescription.Name = "labelDescription";
      // 
      // labelValueCount
      // 
      resources.ApplyResources(labelValueCount, "labelValueCount");
      labelValueCount.Name = "labelValueCount";
      // 
      // labelNumberOfDays
      // 
      resources.ApplyResources(labelNumberOfDays, "labelNumberOfDays");
      labelNumberOfDays.Name = "labelNumberOfDays";
      // 
      // labelConsumption
      // 
      resources.ApplyResources(labelConsumption, "labelConsumption");
      labelConsumption.Name = "labelConsumption";
      // 
      // lblConsumption
      // 
      resources.ApplyResources(lblConsumption, "lblConsumption");
      lblConsumption.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
      lblConsumption.Name = "lblConsumption";
      // 
      // lblNumberOfDays
      // 
      resources.ApplyResources(lblNumberOfDays, "lblNumberOfDays");
      lblNumberOfDays.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
      lblNumberOfDays.Name = "lblNumberOfDays";
      // 
      // lblValueCount
      // 
      resources.ApplyResources(lblValueCount, "lblValueCount");
      lblValueCount.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
      lblValueCount.Name = "lblValueCount";
      // 
      // labelSpacer
      // 
      resources.ApplyResources(labelSpacer, "labelSpacer");
      labelSpacer.Name = "labelSpacer";
      // 
      // labelYearlyConsumption
      // 
      resources.ApplyResources(labelYearlyConsumption, "labelYearlyConsumption");
      labelYearlyConsumption.Name = "labelYearlyConsumption";
      // 
      // labelYearlyConsumptionUnit
      // 
      resources.ApplyResources(labelYearlyConsumptionUnit, "labelYearlyConsumptionUnit");
      labelYearlyConsumptionUnit.Name = "labelYearlyConsumptionUnit";
      // 
      // labelUpdatedAt
      // 
      resources.ApplyResources(labelUpdatedAt, "labelUpdatedAt");
      labelUpdatedAt.Name = "labelUpdatedAt";
      // 
      // lblUpdatedAt
      // 
      resources.ApplyResources(lblUpdatedAt, "lblUpdatedAt");
      lblUpdatedAt.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
      lblUpdatedAt.Name = "lblUpdatedAt";
      // 
      // tbYearlyConsumption
      // 
      resources.ApplyResources(tbYearlyConsumption, "tbYearlyConsumption");
      tbYearlyConsumption.MaskInput = "{double:9.2}";
      tbYearlyConsumption.MaxValue = 1e+29;
      tbYearlyConsumption.Name = "tbYearlyConsumption";
      tbYearlyConsumption.NumericType = NumericType.Double;
      tbYearlyConsumption.Leave += new EventHandler(tbYearlyConsumption_Leave);
      // 
      // panelButtons
      // 
      panelButtons.Controls.Add(buttonHelp);
      panelButtons.Controls.Add(wizardCancelButton);
      panelButtons.Controls.Add(wizardNextButton);
      resources.ApplyResources(panelButtons, "panelButtons");
      panelButtons.Name = "panelButtons";
      // 
      // buttonHelp
      // 
      resources.ApplyResources(buttonHelp, "buttonHelp");
      buttonHelp.Image = Images.help;
      buttonHelp.Name = "buttonHelp";
      buttonHelp.UseVisualStyleBackColor = true;
      buttonHelp.Click += new EventHandler(buttonHelp_Click);
      // 
      // wizardCancelButton
      // 
      resources.ApplyResources(wizardCancelButton, "wizardCancelButton");
      wizardCancelButton.DialogResult = DialogResult.Cancel;
      wizardCancelButton.Name = "wizardCancelButton";
      wizardCancelButton.UseVisualStyleBackColor = true;
      // 
      // wizardNextButton
      // 
      resources.ApplyResources(wizardNextButton, "wizardNextButton");
      wizardNextButton.DialogResult = DialogResult.OK;
      wizardNextButton.Name = "wizardNextButton";
      wizardNextButton.UseVisualStyleBackColor = true;
      // 
      // FormConsumptionSelection
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = AutoScaleMode.Font;
      this.Controls.Add(panelButtons);
      this.Controls.Add(tableLayoutPanel);
      this.Name = "FormConsumptionSelection";
      this.HelpRequested += new HelpEventHandler(FormConsumptionSelection_HelpRequested);
      tableLayoutPanel.ResumeLayout(false);
      tableLayoutPanel.PerformLayout();
      toolStrip.ResumeLayout(false);
      toolStrip.PerformLayout();
      ((ISupportInitialize)treeView).EndInit();
      panelComp.ResumeLayout(false);
      panelComp.PerformLayout();
      ((ISupportInitialize)tbInternalName).EndInit();
      ((ISupportInitialize)tbDescription).EndInit();
      ((ISupportInitialize)tbYearlyConsumption).EndInit();
      panelButtons.ResumeLayout(false);
      this.ResumeLayout(false);
    }
  }
}
