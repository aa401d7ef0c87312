/*
 * Lets the user choose which report sections and sub-sections are enabled, using a two-level
 * checkbox tree built from the report configuration held by ModelClass.Instance.Result. The
 * constructor loads that configuration and builds the tree. The BeforeCheck and AfterCheck
 * handlers keep the children in step with their parent: they grey the children out and block
 * checking a child under an unchecked parent. OK writes the check marks back into the loaded model
 * and closes. Preview writes them into a fresh default model that replaces the current config, and
 * Restore defaults saves a default model and rebuilds the tree.
 */
namespace QuareTix.PV.Main.GUI
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Linq;
    using System.Windows.Forms;
    using QuareTix.Common.Forms;
    using QuareTix.PV.Main.Presentation;
    using Infragistics.Win;
    using Properties;

    /// <summary>
    /// Report settings form.
    /// </summary>
    // ReSharper disable once InconsistentNaming
    public class FormReportSettings : Form
    {
        /// <summary>
        /// Report settings.
        /// </summary>
        private ReportModel reportSettings;
        
        /// <summary>
        /// IContainer for components.
        /// </summary>
        private IContainer components;
        
        /// <summary>
        /// TableLayoutPanel main.
        /// </summary>
        private TableLayoutPanel tableLayoutPanelMain;

        /// <summary>
        /// Panel buttons.
        /// </summary>
        private Panel panelButtons;

        /// <summary>
        /// Button cancel.
        /// </summary>
        private Button buttonCancel;

        /// <summary>
        /// Button OK.
        /// </summary>
        private Button buttonOk;

        /// <summary>
        /// TableLayoutPanel.
        /// </summary>
        private TableLayoutPanel tableLayoutPanelTreeView;

        /// <summary>
        /// Restore config defaults button.
        /// </summary>
        private Button buttonRestoreConfigDefaults;

        /// <summary>
        /// Preview button.
        /// </summary>
        private Button buttonPreview;

        /// <summary>
        /// TreeView.
        /// </summary>
        private TreeView treeView1;
        
        /// <summary>
        /// Initializes a new instance of the <see cref="FormReportSettings"/> class.
        /// </summary>
        public FormReportSettings()
        {
            this.InitializeComponent();
            // Runs after InitializeComponent because the controls it configures must already
            // exist.
            GuiConfig.Instance.ConfigureControls(this);

            // The model is kept in a field so the OK handler can write the check marks back into
            // it.
            this.reportSettings = ModelClass.Instance.Result.ReportConfig;
            // The tree is filled only after the designer has created treeView1 and wired its check
            // handlers.
            this.InitTreeView(this.reportSettings);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // components is null when the designer added nothing that needs it, so it is disposed
            // only when present.
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Check selection and show a message if nothing is selected.
        /// </summary>
        /// <returns>True if no node is selected</returns>
        private bool SelectionCheck()
        {
            // Checks only top-level nodes, because a child cannot stay checked under an unchecked
            // parent.
            if (!this.GetSelection())
            {
                MessageBox.Show(Resources.RS_MindEinEintragAnwaehlen);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Initialize tree view
        /// </summary>
        /// <param name="reportSettings">Report settings model</param>
        private void InitTreeView(IEnumerable<ReportConfigItems> reportSettings)
        {
            // Items with Visible false are skipped, along with all their children. Each visible
            // child keeps its model item in Tag so later write-backs can find it by Id.
            foreach (var item in reportSettings)
            {
                if (!item.Visible)
                {
                    continue;
                }

                // Setting Checked here, before the node is added to the tree, keeps the check
                // handlers from firing while the tree is being built.
                var treeNode = new TreeNode
                                {
                                    Text = string.Format("{0}", item.Text),
                                    Checked = item.Checked,
                                    Tag = item
                                };
                // Hidden children are filtered out here, so the tree can hold fewer children than
                // item.Childs.
                var nodes = from anItem in item.Childs where anItem.Visible select
                                new TreeNode
                                    {
                                        Text = string.Format("{0}", anItem.Text),
                                        Checked = anItem.Checked,
                                        Tag = anItem
                                    };

                foreach (var treeChildNode in nodes)
                {
                    treeNode.Nodes.Add(treeChildNode);
                }

                // Greys the children of an unchecked parent to match what TreeView1AfterCheck does
                // when the user unchecks it.
                if (!treeNode.Checked)
                {
                    for (var i = 0; i < treeNode.Nodes.Count; i++)
                    {
                        treeNode.Nodes[i].ForeColor = Color.Gray;
                        treeNode.Nodes[i].BackColor = Color.WhiteSmoke;
                    }
                }

                this.treeView1.Nodes.Add(treeNode);
                // Collapsing after each addition leaves every section folded once the loop ends.
                this.treeView1.CollapseAll();
            }
        }

        /// <summary>
        /// Get selection
        /// </summary>
        /// <returns>True if min one node selected</returns>
        private bool GetSelection()
        {
            // Returns false on an empty tree, so the OK and Preview handlers refuse to proceed.
            var selection = false;
            for (var i = 0; i < this.treeView1.Nodes.Count; i++)
            {
                selection = selection || this.treeView1.Nodes[i].Checked;
            }

            return selection;
        }

        /// <summary>
        /// Get selection of tree view
        /// </summary>
        /// <param name="model">Report settings</param>
        private void GetSelection(ReportModel model)
        {
            // Matches nodes to model items by Id, not by reference, so the tree also works after
            // Restore defaults, whose node Tags belong to a different model instance.
            for (var i = 0; i < this.treeView1.Nodes.Count; i++)
            {
                var node = this.treeView1.Nodes[i];
                var item = node.Tag as ReportConfigItems;
                // First throws InvalidOperationException if the target model has no item with this
                // Id.
                var parent = model.First(anItem => anItem.Id == item.Id);
                parent.Checked = node.Checked;
                for (var ii = 0; ii < node.Nodes.Count; ii++)
                {
                    var childNode = node.Nodes[ii];
                    var childItem = childNode.Tag as ReportConfigItems;
                    // Children are looked up only inside the matched parent, so an Id only has to
                    // be unique among its siblings.
                    var itemChild = parent.Childs.First(anItem => anItem.Id == childItem.Id);
                    itemChild.Checked = childNode.Checked;
                }
            }
        }

        /// <summary>
        /// OK button event
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event data</param>
        private void Button1Click(object sender, EventArgs e)
        {
            // If nothing is checked, the message is shown and the form stays open with the model
            // untouched.
            if (this.SelectionCheck())
            {
                return;
            }

            // Writes the selection before Close so the loaded configuration reflects the tree when
            // the dialog returns.
            this.GetSelection(this.reportSettings);
            this.Close();
        }

        /// <summary>
        /// Restore config defaults button event
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event data</param>
        private void ButtonRestoreConfigDefaultsClick(object sender, EventArgs e)
        {
            // ConfigureReport fills the new model with the default sections. That model is saved
            // at once, before the user confirms with OK.
            var settings = new ReportModel();
            settings.ConfigureReport();
            ModelClass.Instance.SaveReportSettings(settings);
            // The old nodes must be cleared, or InitTreeView would append a second set of
            // sections.
            this.treeView1.Nodes.Clear();
            this.InitTreeView(settings);
        }

        /// <summary>
        /// Preview button event
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event data</param>
        private void ButtonpreviewClick(object sender, EventArgs e)
        {
            if (this.SelectionCheck())
            {
                return;
            }

            // Preview starts from a default model so items that are hidden in the tree keep their
            // default Checked values.
            var settingsPreview = new ReportModel();
            settingsPreview.ConfigureReport();
            this.GetSelection(settingsPreview);
            // Replaces the shared configuration without closing the form, so the user can keep
            // adjusting it.
            ModelClass.Instance.Result.ReportConfig = settingsPreview;
        }
        
        /// <summary>
        /// Treeview AfterCheck event
        /// </summary>
        /// <param name="sender">Send of event</param>
        /// <param name="e">Event data</param>
        private void TreeView1AfterCheck(object sender, TreeViewEventArgs e)
        {
            // Leaf nodes have nothing to propagate. This includes the children updated by the
            // loops below, whose own AfterCheck returns here.
            if (e.Node.Nodes.Count == 0)
            {
                return;
            }

            // Setting each child's Checked raises BeforeCheck for that child. The parent already
            // holds its new state, so checking is allowed and unchecking always passes.
            if (e.Node.Checked)
            {
                for (var i = 0; i < e.Node.Nodes.Count; i++)
                {
                    e.Node.Nodes[i].Checked = e.Node.Checked;
                    e.Node.Nodes[i].ForeColor = Color.Black;
                    e.Node.Nodes[i].BackColor = Color.White;
                }
            }
            else
            {
                for (var i = 0; i < e.Node.Nodes.Count; i++)
                {
                    e.Node.Nodes[i].Checked = e.Node.Checked;
                    e.Node.Nodes[i].ForeColor = Color.Gray;
                    e.Node.Nodes[i].BackColor = Color.WhiteSmoke;
                }
            }
        }

        /// <summary>
        /// Treeview BeforeCheck event
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event data</param>
        private void TreeView1BeforeCheck(object sender, TreeViewCancelEventArgs e)
        {
            // Top-level nodes can always be toggled.
            if (e.Node.Parent == null)
            {
                return;
            }

            // Under a checked parent, a child can be checked or unchecked freely.
            if (e.Node.Parent.Checked)
            {
                return;
            }

            // Cancels only an attempt to check a child whose parent is unchecked. For example,
            // with the parent and child both unchecked, clicking the child is cancelled, while a
            // child that is already checked may still be unchecked.
            if (!e.Node.Checked)
            {
                e.Cancel = true;
            }
        }
        
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(FormReportSettings));
            this.tableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
            this.panelButtons = new System.Windows.Forms.Panel();
            this.buttonRestoreConfigDefaults = new System.Windows.Forms.Button();
            this.buttonPreview = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonOk = new System.Windows.Forms.Button();
            this.tableLayoutPanelTreeView = new System.Windows.Forms.TableLayoutPanel();
            this.treeView1 = new System.Windows.Forms.TreeView();
            this.tableLayoutPanelMain.SuspendLayout();
            this.panelButtons.SuspendLayout();
            this.tableLayoutPanelTreeView.SuspendLayout();
            this.SuspendLayout();

            //
            // tableLayoutPanelMain
            //
            this.tableLayoutPanelMain.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.tableLayoutPanelMain, "tableLayoutPanelMain");
            this.tableLayoutPanelMain.Controls.Add(this.panelButtons, 0, 1);
            this.tableLayoutPanelMain.Controls.Add(this.tableLayoutPanelTreeView, 0, 0);
            this.tableLayoutPanelMain.Name = "tableLayoutPanelMain";

            //
            // panelButtons
            //
            this.panelButtons.Controls.Add(this.buttonRestoreConfigDefaults);
            this.panelButtons.Controls.Add(this.buttonPreview);
            this.panelButtons.Controls.Add(this.buttonCancel);
            this.panelButtons.Controls.Add(this.buttonOk);
            resources.ApplyResources(this.panelButtons, "panelButtons");
            this.panelButtons.Name = "panelButtons";

            //
            // buttonRestoreConfigDefaults
            //
            resources.ApplyResources(this.buttonRestoreConfigDefaults, "buttonRestoreConfigDefaults");
            this.buttonRestoreConfigDefaults.Name = "buttonRestoreConfigDefaults";
            this.buttonRestoreConfigDefaults.UseVisualStyleBackColor = true;
            this.buttonRestoreConfigDefaults.Click += new System.EventHandler(this.ButtonRestoreConfigDefaultsClick);

            //
            // buttonPreview
            //
            resources.ApplyResources(this.buttonPreview, "buttonPreview");
            this.buttonPreview.Name = "buttonPreview";
            this.buttonPreview.UseVisualStyleBackColor = true;
            this.buttonPreview.Click += new System.EventHandler(this.ButtonpreviewClick);

            //
            // buttonCancel
            //
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            
            //
            // buttonOk
            //
            resources.ApplyResources(this.buttonOk, "buttonOk");
            this.buttonOk.Name = "buttonOk";
            this.buttonOk.UseVisualStyleBackColor = true;
            this.buttonOk.Click += new System.EventHandler(this.Button1Click);
            
            //
            // tableLayoutPanelTreeView
            //
            resources.ApplyResources(this.tableLayoutPanelTreeView, "tableLayoutPanelTreeView");
            this.tableLayoutPanelTreeView.Controls.Add(this.treeView1, 1, 0);
            this.tableLayoutPanelTreeView.Name = "tableLayoutPanelTreeView";

            //
            // treeView1
            //
            this.treeView1.CheckBoxes = true;
            resources.ApplyResources(this.treeView1, "treeView1");
            this.treeView1.ItemHeight = 18;
            this.treeView1.Name = "treeView1";
            this.treeView1.BeforeCheck += new System.Windows.Forms.TreeViewCancelEventHandler(this.TreeView1BeforeCheck);
            this.treeView1.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.TreeView1AfterCheck);

            //
            // FormReportSettings
            //
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.tableLayoutPanelMain);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "FormReportSettings";
            this.tableLayoutPanelMain.ResumeLayout(false);
            this.panelButtons.ResumeLayout(false);
            this.tableLayoutPanelTreeView.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
