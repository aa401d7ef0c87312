namespace QuareTix.PV.Main.GUI
{
    using Infragistics.Win.UltraWinEditors;
    using Infragistics.Win.UltraWinTabControl;
    using Infragistics.Win.UltraWinTree;
    using ViewModels;
    using System.Windows.Forms;
    using System.Collections.Generic;
    using QuareTix.Common.Forms;
    using System.Linq;
    using QuareTix.PV.Contracts;
    using QuareTix.PV.Main.Properties;
    using Infragistics.Win;
    using System;

    /// <summary>
    /// Form ProductEdit
    /// </summary>
    public partial class FormProductEdit : Form, IDbEditView<DBProductEditViewModel>
    {
        private IEnumerable<Control> allControls;

        private UltraTreeNode lastSelectedNode;

        /// <summary>
        /// Initializes a new instance of the <see cref="FormProductEdit"/> class.
        /// </summary>
        public FormProductEdit()
        {
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);

            // Read after ConfigureControls so the colour comes from the shared GUI configuration.
            this.errorColor = GuiConfig.Instance.ErrorColor;
        }

        /// <summary>
        /// Gets the view model.
        /// </summary>
        /// <value>The view model.</value>
        public DBProductEditViewModel ViewModel { get; set; }

        /// <summary>
        /// Gets or sets the on show help command
        /// </summary>
        public AlsavexShowHelp OnShowHelp { get; set; }

        /// <summary>
        /// Adds the product user control.
        /// </summary>
        /// <param name="productUC">The product uc.</param>
        public void AddProductUserControl(UserControl productUC)
        {
            // Placed in column 1 of row 0, beside the tree in column 0.
            this.mainTableLayoutPanel.Controls.Add(productUC, 1, 0);
            productUC.Dock = DockStyle.Fill;
        }

        /// <summary>
        /// Fill Tree with root
        /// </summary>
        /// <param name="treeViewItemViewModel">The root tree view item view model.</param>
        public void FillTreeView(ITreeViewItemViewModel treeViewItemViewModel)
        {
            // BeginUpdate and EndUpdate bracket the whole build and expand so the tree redraws
            // once.
            this.ultraTree1.BeginUpdate();

            this.CreateTreeViewItem(null, treeViewItemViewModel);

            this.ultraTree1.ExpandAll();

            this.ultraTree1.EndUpdate();
        }

        /// <summary>
        /// Gets the control for tag.
        /// </summary>
        /// <param name="controlTag">The control tag.</param>
        /// <returns></returns>
        public Control GetControlForTag(string controlTag)
        {
            foreach (Control ctrl in this.allControls)
            {
                // Labels share tags with the editors they describe, so they are skipped to return
                // the input control.
                if (ctrl.Tag != null && ctrl.Tag.Equals(controlTag) && !(ctrl is Infragistics.Win.Misc.UltraLabel))
                {
                    return ctrl;
                }
            }

            return null;
        }

        /// <summary>
        /// Shows the error.
        /// </summary>
        /// <param name="errorList">The error list.</param>
        public void ShowError(Dictionary<string, string> errorList)
        {
            // Only the first entry of the dictionary is shown; an empty dictionary makes First()
            // throw.
            MessageBox.Show(errorList.First().Value, Properties.Resources.RS_Fehler, MessageBoxButtons.OK, MessageBoxIcon.Error);
            // The key is a control tag; lookup needs Initialize to have filled allControls,
            // otherwise the loop fails on null.
            var control = this.GetControlForTag(errorList.First().Key);
            if (control != null)
            {
                // Switches the first tab control found to the tab holding the failing control, so
                // the highlight is visible. With no tab control on the form this dereferences
                // null.
                this.GetActiveTab().SelectedTab = this.GetTab(control);
                if (control is UltraNumericEditor)
                {
                    (control as UltraNumericEditor).Appearance.BackColor = this.errorColor;
                }

                control.Focus();
            }
        }

        /// <summary>
        /// Initialisiert die Steuerelemente
        /// </summary>
        public void Initialize()
        {
            this.FillTreeView(this.ViewModel.iTreeViewItemViewModel);
            this.Text = this.ViewModel.ViewCaption;

            // Read-only shows only the single Cancel button; edit mode shows OK and the
            // cancel-edit button.
            buttonOK.Visible = !this.ViewModel.ReadOnly;
            buttonCancelEdit.Visible = !this.ViewModel.ReadOnly;
            buttonCancel.Visible = this.ViewModel.ReadOnly;
            if (this.ViewModel.ReadOnly)
            {
                // Centre Cancel and move Help to the right edge, 10 pixels in. Example: panel 400,
                // button 80 gives Left 160.
                buttonCancel.Left = BottomPanel.Width / 2 - buttonCancel.Width / 2;
                buttonHelp.Left = BottomPanel.Width - buttonHelp.Width - 10;
            }

            // Collected after the tree is filled and the product panel added, so later tag lookups
            // see every control present at this point; controls added afterwards are not found.
            this.allControls = GuiConfig.GetAllControls(this);

        }

        /// <summary>
        /// Creates the tree view item.
        /// </summary>
        /// <param name="parentNode">The parent node.</param>
        /// <param name="viewModel">The tree view item view model.</param>
        private void CreateTreeViewItem(UltraTreeNode parentNode, ITreeViewItemViewModel viewModel)
        {
            var node = new UltraTreeNode(viewModel.Caption);
            node.Tag = viewModel.Id;
            if (parentNode == null)
            {
                this.ultraTree1.Nodes.Add(node);
                // The root node starts selected, which raises AfterSelect and loads its section.
                node.Selected = true;
            }
            else
            {
                parentNode.Nodes.Add(node);
            }

            // Leaves with no children end the recursion; a null child list counts as empty.
            if (viewModel.Childs == null || viewModel.Childs.Count() == 0)
            {
                return;
            }

            foreach (var vm in viewModel.Childs)
            {
                this.CreateTreeViewItem(node, vm);
            }
        }

        /// <summary>
        /// Called when [form product edit help requested].
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="hlpevent">The <see cref="System.Windows.Forms.HelpEventArgs"/> instance containing the event data.</param>
        private void OnFormProductEditHelpRequested(object sender, HelpEventArgs hlpevent)
        {
            // F1 runs the same path as the help button; arguments are unused.
            this.OnButtonShowHelpClick(null, null);
        }

        /// <summary>
        /// Gets the active tab.
        /// </summary>
        /// <returns></returns>
        private UltraTabControl GetActiveTab()
        {
            foreach (Control ctrl in this.allControls)
            {
                if (ctrl is UltraTabControl)
                {
                    return ctrl as UltraTabControl;
                }
            }

            return null;
        }

        /// <summary>
        /// Gets the tab.
        /// </summary>
        /// <param name="ctrl">The ctrl.</param>
        /// <returns></returns>
        private UltraTab GetTab(Control ctrl)
        {
            var tabControl = this.GetActiveTab();
            var activeTab = tabControl.SelectedTab;

            var allTabs = tabControl.Tabs;
            foreach (var tab in allTabs)
            {
                var controls = GuiConfig.GetAllControls(tab.TabPage);
                foreach (var control in controls)
                {
                    if (control.Equals(ctrl))
                    {
                        return tab;
                    }
                }
            }

            // If no tab contains the control, the current tab stays selected.
            return activeTab;
        }

        /// <summary>
        /// Called when [show help click].
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void OnButtonShowHelpClick(object sender, System.EventArgs e)
        {
            // No help is shown unless a handler has been assigned.
            if (this.OnShowHelp != null)
            {
                this.OnShowHelp(this);
            }
        }

        /// <summary>
        /// Checks the error control.
        /// </summary>
        /// <returns></returns>
        private bool CheckErrorControl()
        {
            var errorControls = GuiConfig.GetAllControlsFromType(this, typeof(UltraNumericEditor));
            foreach (var ctrl in errorControls)
            {
                if ((ctrl as UltraNumericEditor).Value == null)
                {
                    // One empty editor is enough; the rest are not checked.
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Called when [OK click].
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void OnOKClick(object sender, System.EventArgs e)
        {
            // Reset first so the dialog stays open on every early return; only a successful OK
            // command sets DialogResult.OK and closes.
            this.DialogResult = DialogResult.None;
            var errorControls = GuiConfig.GetAllControlsFromType(this, typeof(UltraNumericEditor));
            // An empty numeric editor blocks saving before the view model is asked; focus moves to
            // the first empty one found and no message is shown.
            foreach (var ctrl in errorControls)
            {
                if ((ctrl as UltraNumericEditor).Value == null)
                {
                    (ctrl as UltraNumericEditor).Focus();
                    return;
                }
            }

            // Without an OK command the click does nothing and the dialog stays open.
            if (this.ViewModel.OKCommand == null)
            {
                return;
            }

            if (this.ViewModel.OKCommand.CanExecute(null))
            {
                this.ViewModel.OKCommand.Execute(null);
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
            else
            {
                // When the command refuses, the view model's error dictionary drives the message
                // box and the highlighted control.
                this.ShowError(this.ViewModel.ErrorDictionary);
            }

        }
        /// <summary>
        /// Called when [def cat tree view node select].
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="Infragistics.Win.UltraWinTree.SelectEventArgs"/> instance containing the event data.</param>
        private void OnTreeViewNodeSelect(object sender, Infragistics.Win.UltraWinTree.SelectEventArgs e)
        {
            // Clearing the selection raises the event with no new nodes; nothing to show then.
            if (e.NewSelections.Count == 0)
            {
                return;
            }

            // Any empty numeric editor puts the selection back on the current section, so the
            // user cannot leave a panel with a blank number.
            if (this.CheckErrorControl())
            {
                if (this.lastSelectedNode != null && this.lastSelectedNode != e.NewSelections[0])
                {
                    this.lastSelectedNode.Selected = true;
                }

                return;
            }

            this.lastSelectedNode = e.NewSelections[0];

            // The node tag holds the Id set in CreateTreeViewItem; only the first selected node is
            // used.
            this.ViewModel.TreeViewSelectCommand.Execute(e.NewSelections[0].Tag);
        }

        /// <summary>
        /// Called when [bottom panel resize].
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void OnBottomPanelResize(object sender, System.EventArgs e)
        {
            // Keeps Cancel centred on every resize, so the centring above holds after the window
            // changes size.
            this.buttonCancel.Left = this.BottomPanel.Width / 2 - this.buttonCancel.Width / 2;
        }
    }
}
