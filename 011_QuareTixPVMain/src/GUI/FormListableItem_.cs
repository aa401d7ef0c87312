/*
 * Shows a dialog with a tree of listable items on the left and an Infragistics grid of items on
 * the right, and passes data operations to a ListableItemViewModel through its commands. Once
 * ViewModel is set, Initialize binds the view model's items table to the grid, builds the tree
 * from the view model's tree items, restores the selected tree node and grid row, and sets the
 * enabled states of buttons and menu items. Each user action writes a selection Guid or flag into
 * the view model, runs a command, and then rebuilds or reselects the tree or grid and re-reads the
 * enabled flags. The IsUpdating flag is shared by Initialize, SelectListableItem and the tree's
 * AfterSelect handler, so that selecting a tree node from code does not run the selection
 * commands. On OK, the grid's visible columns are written back into the view model before its Ok
 * command runs.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.ViewModels;

using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinGrid;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Holds no item data of its own: every list, selection and enabled state is read from, or
    /// written to, the ViewModel property.
    /// </summary>
    public class FormListableItem_ : Form, IDbEditView<ListableItemViewModel>
    {
        /// <summary>
        /// Holds the two context menus, which are created with this container, so that Dispose
        /// releases them with it.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.TableLayoutPanel ultTableLayoutPanelRightMainBG;
        private System.Windows.Forms.Panel ultPanelBottomButtons;
        private System.Windows.Forms.SplitContainer ultSplitContainerLeftRight;
        private System.Windows.Forms.TableLayoutPanel ultTableLayoutPanelLeft;
        private System.Windows.Forms.ToolStrip ultToolStripTree;
        private System.Windows.Forms.ToolStripButton ultToolBtnTreeFavoritesAdd;
        private System.Windows.Forms.ToolStripButton ultToolBtnTreeFavoritesDelete;
        private System.Windows.Forms.ToolStrip ultToolStrip_Grid;
        private System.Windows.Forms.ToolStripButton ultToolBtnDataNew;
        private System.Windows.Forms.ToolStripButton ultToolBtnDataEdit;
        private System.Windows.Forms.ToolStripButton ultToolBtnDataDelete;
        private System.Windows.Forms.ToolStripSeparator ultToolBtnDataSpace1;
        private System.Windows.Forms.ToolStripButton ultToolBtnDataSelect;
        private System.Windows.Forms.ToolStripSeparator ultToolBtnDataSpace2;
        private System.Windows.Forms.ToolStripButton ultToolBtnDataFavoritesAdd;
        private System.Windows.Forms.ToolStripButton ultToolBtnDataFavoritesDelete;
        private System.Windows.Forms.ToolStripButton ultToolBtnDataPrintPdf;
        /// <summary>
        /// Bound to ViewModel.ItemsTable. Every row is expected to be backed by a DataRowView whose
        /// "Id" column holds a Guid string.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGridProperties;
        /// <summary>
        /// Each node's Tag holds the ITreeViewItemViewModel it was built from, and the selection
        /// handlers read the Id from it.
        /// </summary>
        private Infragistics.Win.UltraWinTree.UltraTree ultraTreeProperties;
        private System.Windows.Forms.ToolStripButton ultToolBtnDataCopy;
        private System.Windows.Forms.ContextMenuStrip menuSGridRowView;
        private System.Windows.Forms.ToolStripMenuItem cMAddDataFav;
        private System.Windows.Forms.ToolStripMenuItem cMEditData;
        private System.Windows.Forms.ToolStripMenuItem cMCopyData;
        private System.Windows.Forms.ToolStripMenuItem cMDeleteDataFav;
        private System.Windows.Forms.ToolStripMenuItem cMAddProductFav;
        private System.Windows.Forms.ToolStripMenuItem cMDeleteData;
        private System.Windows.Forms.ContextMenuStrip menuSTreeView;
        private System.Windows.Forms.ToolStripMenuItem cMAddFavoritesFolder;
        private System.Windows.Forms.ToolStripMenuItem cMRemoveTreeFolder;
        private System.Windows.Forms.ToolStripSeparator ultToolBtnDataSpace3;
        private System.Windows.Forms.TableLayoutPanel ultTableLayoutPanelBottomButtons;
        /// <summary>
        /// Closes the dialog with DialogResult.Cancel. WithProductSelection(false) relabels it as a
        /// close button.
        /// </summary>
        private System.Windows.Forms.Button ultDollButton;
        /// <summary>
        /// Closes the dialog with DialogResult.OK after ultOkButton_Click has stored the visible
        /// columns.
        /// </summary>
        private System.Windows.Forms.Button ultOkButton;
        private System.Windows.Forms.TableLayoutPanel ultPanelTreeCheckBoxesBackground;
        private System.Windows.Forms.CheckBox ultCheckBoxWithNotAvailable;
        private System.Windows.Forms.CheckBox ultCheckBoxOnlyUserData;
        private System.Windows.Forms.Button help_Button;
        private System.Windows.Forms.Button ult1Clear;
        private System.Windows.Forms.Button ult1All;
        private System.Windows.Forms.ToolStrip ultToolStrip_TableFilter;
        private System.Windows.Forms.ToolStripLabel toolStripLabel1;
        private System.Windows.Forms.ToolStripComboBox toolStripComboBox1;
        private System.Windows.Forms.ToolStripComboBox toolStripComboBox2;
        private System.Windows.Forms.ToolStripSeparator ultToolBtnFilterSpace1;
        private System.Windows.Forms.ToolStripTextBox ultToolBtnFilterSearchbox;
        private System.Windows.Forms.ToolStripLabel toolStripLabel2;
        private System.Windows.Forms.ToolStripComboBox toolStripComboBox3;
        private System.Windows.Forms.ToolStripComboBox toolStripComboBox4;
        private System.Windows.Forms.ToolStripTextBox ultToolBtnFilterSearchEinstellungen;
        private System.Windows.Forms.TableLayoutPanel ultTableLayoutPanelRightMainSubBG;
        private System.Windows.Forms.TableLayoutPanel ultTableLayoutPanelRightTop;

        /// <summary>
        /// Called with this form as its argument by the help button and by the form's HelpRequested
        /// event (F1). When it is null, help requests do nothing.
        /// </summary>
        private AlsavexShowHelp onShowHelp;

        private ListableItemViewModel viewModel;

        /// <summary>
        /// When true, ultraTreeProperties_AfterSelect returns at once, so tree selections made from
        /// code do not reach the view model.
        /// </summary>
        private Boolean isUpdating;

        /// <summary>
        /// Builds the controls only. ViewModel must be assigned before Initialize or any handler
        /// runs, because they all dereference it.
        /// </summary>
        public FormListableItem_()
        {
            InitializeComponent();
        }

        public AlsavexShowHelp OnShowHelp
        {
            get { return onShowHelp; }
            set { onShowHelp = value; }
        }

        public ListableItemViewModel ViewModel
        {
            get { return viewModel; }
            set { viewModel = value; }
        }

        /// <summary>
        /// Write-only. Passing false hides the OK button and gives the cancel button the close
        /// text. Passing true changes nothing, so the designer layout stays as it is.
        /// </summary>
        public Boolean WithProductSelection
        {
            set
            {
                if (!value)
                {
                    ultOkButton.Visible = false;
                    ultDollButton.Text = Properties.Resources.RS_Schliessen;
                }
            }
        }

        private Boolean IsUpdating
        {
            get { return isUpdating; }
            set { isUpdating = value; }
        }

        /// <summary>
        /// Rebuilds the whole tree from ViewModel.TreeViewModel.Childs. Clearing the nodes drops
        /// the current selection, so callers that need it follow this with SelectListableItem.
        /// </summary>
        public void FillTreeView()
        {
            ultraTreeProperties.BeginUpdate();
            ultraTreeProperties.Nodes.Clear();
            foreach (ITreeViewItemViewModel childItem in ViewModel.TreeViewModel.Childs)
            {
                AddTreeNode(null, childItem);
            }

            // Every level is expanded, so SelectListableItem can reach nodes under the second root
            // without expanding them first.
            ultraTreeProperties.ExpandAll();
            ultraTreeProperties.EndUpdate();
        }

        /// <summary>
        /// The order matters: binding the table raises the grid's InitializeLayout, which reads the
        /// view model's column dictionaries; the tree must be filled before SelectListableItem
        /// indexes its nodes; and the button states are read only after both selections are
        /// restored.
        /// </summary>
        public void Initialize()
        {
            // Set first so that node selections made while the tree is filled do not run the
            // tree's selection commands.
            IsUpdating = true;
            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;

            Text = ViewModel.FormCaption;

            BindItemsTable();

            ultraTreeProperties.ViewStyle = Infragistics.Win.UltraWinTree.ViewStyle.Standard;

            InitializeTreeLayout();

            InitializeGridLayout();

            FillTreeView();

            SelectListableItem();

            SelectItem();

            UpdateSelectionButtons();

            UpdateDataButtons();

            UpdateListableItemFavoriteButtons();

            UpdateItemFavoriteButtons();

            // Setting Checked from code does not raise the checkboxes' Click handlers, so no
            // filter commands run here.
            SetCheckBoxValues();

            Cursor.Current = Cursors.Default;
            IsUpdating = false;
        }

        /// <summary>
        /// Scans every grid row and marks the one whose Id equals ViewModel.SelectedItem. The loop
        /// does not stop at a match. If no row matches, the selection and the button states are
        /// left as they were.
        /// </summary>
        public void SelectItem()
        {
            foreach (UltraGridRow row in ultraGridProperties.Rows)
            {
                // Throws if a row is not backed by a DataRowView or if its Id text is not in Guid
                // format.
                Guid selectedItemGuid = new Guid((row.ListObject as System.Data.DataRowView).Row["Id"].ToString());

                if (selectedItemGuid.Equals(ViewModel.SelectedItem))
                {
                    ultraGridProperties.ActiveRow = row;
                    ultraGridProperties.ActiveRow.Selected = true;
                    // Focus is given after the row is selected. AfterSelectChange ignores changes
                    // while the grid lacks focus, so the view model is refreshed explicitly below.
                    ultraGridProperties.Focus();

                    UpdateDataButtons();
                    UpdateItemFavoriteButtons();
                    UpdateListableItemFavoriteButtons();
                }
            }
        }


        /// <summary>
        /// Expects the tree to have at least two root nodes, because it indexes Nodes[1] directly.
        /// It searches only the direct children of that second root. It clears IsUpdating on exit
        /// whatever its earlier value, so the rest of Initialize runs with the flag off.
        /// </summary>
        public void SelectListableItem()
        {
            IsUpdating = true;
            Guid selRow = ViewModel.SelectedListableItem;

            UltraTreeNode node = null;

            // An empty selection falls back to the second root node itself. A child whose Id
            // matches in the loop below still replaces it.
            if (selRow.Equals(System.Guid.Empty))
            {
                node = ultraTreeProperties.Nodes[1];
            }

            foreach (UltraTreeNode treeNode in ultraTreeProperties.Nodes[1].Nodes)
            {
                // Compares the two Guids through their string forms. Each Tag must be an
                // ITreeViewItemViewModel, or the cast yields null and the Id access throws.
                if (((treeNode.Tag) as ITreeViewItemViewModel).Id.ToString().Equals(selRow.ToString()))
                {
                    node = treeNode;
                    break;

                }

            }

            if (node != null)
            {
                node.Selected = true;
                ultraTreeProperties.ActiveNode = node;
                // TopNode scrolls the tree so that the selected node is the first one visible.
                ultraTreeProperties.TopNode = node;
            }
            IsUpdating = false;
        }

        /// <summary>
        /// Copies the view model's two filter flags into the checkboxes without running any
        /// commands.
        /// </summary>
        public void SetCheckBoxValues()
        {
            ultCheckBoxOnlyUserData.Checked = ViewModel.OnlyUserDefinedDataSets;

            ultCheckBoxWithNotAvailable.Checked = ViewModel.WithNotAvailableDatSets;
        }

        /// <summary>
        /// Turns on editing for the whole grid. The edit activation and the display style are
        /// set on columnIndex.
        /// </summary>
        public void SetGridColumnEditor(int columnIndex)
        {
            // Replaces the designer's RowSelect click action, so that a click starts editing the
            // cell instead of only selecting the row.
            ultraGridProperties.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            ultraGridProperties.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True;
            // The column at columnIndex gets AllowEdit.
            ultraGridProperties.DisplayLayout.Bands[0].Columns[columnIndex].CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit;
            // Overrides the NoEdit and FormattedText settings that InitializeLayout gives visible
            // columns. Called after the layout is built, it enables editing for this one column
            // only.
            ultraGridProperties.DisplayLayout.Bands[0].Columns[columnIndex].CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.Default;
        }

        public void UdateCopyProductBtnStatus()
        {
        }

        public void UpdateButtonStatus()
        {
        }

        public void UpdateSelectBtnStatus()
        {
        }

        /// <summary>
        /// Rebuilds the tree after the command so that it matches the view model, but does not
        /// reselect a tree node afterward.
        /// </summary>
        private void AddSelectedItemToFavorites()
        {
            ViewModel.AddItemToFavorites.Execute(null);

            FillTreeView();

            UpdateDataButtons();

            UpdateItemFavoriteButtons();

        }

        /// <summary>
        /// Reads the enabled flags before the rebuild. It then reselects the view model's listable
        /// item, because FillTreeView cleared the selection.
        /// </summary>
        private void AddSelectedListableItemToFavorites()
        {
            ViewModel.AddListableItemToFavorites.Execute(null);
            UpdateListableItemFavoriteButtons();

            FillTreeView();

            SelectListableItem();
        }

        /// <summary>
        /// Both controls are held in update mode while the copy runs and the tree is rebuilt, so
        /// neither repaints between steps.
        /// </summary>
        private void CopySelectedItem()
        {
            ultraGridProperties.BeginUpdate();
            ultraTreeProperties.BeginUpdate();

            ViewModel.CopyItem.Execute(null);

            FillTreeView();

            SelectListableItem();

            ultraTreeProperties.EndUpdate();
            ultraGridProperties.EndUpdate();
        }

        /// <summary>
        /// Continues only when the user answers OK in the confirmation box. Any other answer
        /// returns without changes.
        /// </summary>
        private void DeleteSelectedItem()
        {
            if (MessageBox.Show(Properties.Resources.WollenSieDieAuswahlLoeschen,
                Properties.Resources.rs_Bestaetigung, MessageBoxButtons.OKCancel) != DialogResult.OK)
            {
                return;
            }

            try
            {
                Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;

                ultraGridProperties.BeginUpdate();

                // The command runs only when it reports it can. In both cases the grid leaves
                // update mode and the selection and buttons are refreshed.
                if (ViewModel.DeleteItem.CanExecute(null))
                {
                    ViewModel.DeleteItem.Execute(null);
                }

                ultraGridProperties.EndUpdate();

                // Reselects ViewModel.SelectedItem if a row with that Id is still in the table.
                // Otherwise no row is marked.
                SelectItem();
                UpdateDataButtons();
                UpdateItemFavoriteButtons();
            }
            finally
            {
                // Restores the default cursor even if the command or the refresh throws.
                Cursor.Current = Cursors.Default;
            }
        }

        private void ult1Clear_Click(Object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Runs the edit command before entering update mode, then rebuilds the tree and reselects
        /// its node, as the copy and new paths do.
        /// </summary>
        private void EditSelectedItem()
        {
            ViewModel.EditItem.Execute(null);
            ultraGridProperties.BeginUpdate();
            ultraTreeProperties.BeginUpdate();
            FillTreeView();
            SelectListableItem();
            ultraTreeProperties.EndUpdate();
            ultraGridProperties.EndUpdate();
        }

        /// <summary>
        /// Adds the item under parentNode, or as a root when parentNode is null, and then recurses
        /// depth-first so that children keep the order of item.Childs.
        /// </summary>
        private void AddTreeNode(UltraTreeNode parentNode, ITreeViewItemViewModel item)
        {
            // The node key is a fresh Guid, so keys stay unique even when two items share a
            // caption or an Id.
            UltraTreeNode node = new UltraTreeNode(Guid.NewGuid().ToString(), item.Caption);
            node.Tag = item;
            node.LeftImages.Add(item.Picture);

            if (parentNode == null)
            {
                ultraTreeProperties.Nodes.Add(node);
            }
            else
            {
                parentNode.Nodes.Add(node);
            }

            if (item.Childs.Count == 0)
            {
                return;
            }

            foreach (ITreeViewItemViewModel childItem in item.Childs)
            {
                AddTreeNode(node, childItem);
            }
        }

        private void FormNewSystem_HelpRequested(Object sender, HelpEventArgs e)
        {
            if (OnShowHelp != null)
            {
                OnShowHelp(this);
            }
        }

        /// <summary>
        /// The same rebuild sequence as copy, plus a refresh of the data and favorite button states
        /// after the new item exists.
        /// </summary>
        private void CreateNewItem()
        {
            ultraGridProperties.BeginUpdate();
            ultraTreeProperties.BeginUpdate();
            ViewModel.NewItem.Execute(null);

            FillTreeView();
            SelectListableItem();
            UpdateDataButtons();
            UpdateItemFavoriteButtons();
            ultraTreeProperties.EndUpdate();
            ultraGridProperties.EndUpdate();
        }

        private void ResetFilter()
        {
        }

        /// <summary>
        /// Reselects the grid row and refreshes the item favorite buttons, but leaves the tree as
        /// it is.
        /// </summary>
        private void RemoveSelectedItemFromFavorites()
        {
            ViewModel.RemoveItemFromFavorites.Execute(null);

            SelectItem();

            UpdateItemFavoriteButtons();
        }

        /// <summary>
        /// Mirrors AddSelectedListableItemToFavorites: command, button flags, tree rebuild, then
        /// reselection of the listable item.
        /// </summary>
        private void RemoveSelectedListableItemFromFavorites()
        {
            ViewModel.RemoveListableItemFromFavorites.Execute(null);

            UpdateListableItemFavoriteButtons();

            FillTreeView();

            SelectListableItem();
        }

        private void ult1All_Click(Object sender, EventArgs e)
        {

        }

        private void InitializeGridLayout()
        {

        }

        /// <summary>
        /// Setting DataSource makes the grid build its layout, which raises
        /// ultraGridProperties_InitializeLayout.
        /// </summary>
        private void BindItemsTable()
        {
            ultraGridProperties.BeginUpdate();

            ultraGridProperties.DataSource = ViewModel.ItemsTable;

            ultraGridProperties.EndUpdate();
        }

        /// <summary>
        /// The toolbar buttons and the context-menu items are enabled from the same view-model
        /// flags, so both entry points to an action agree.
        /// </summary>
        private void UpdateDataButtons()
        {
            //delete
            ultToolBtnDataDelete.Enabled = ViewModel.DeleteItemEnabled;
            cMDeleteData.Enabled = ViewModel.DeleteItemEnabled;

            //okButton
            ultOkButton.Enabled = ViewModel.OkEnabled;

            // copy
            ultToolBtnDataCopy.Enabled = ViewModel.CopyItemEnabled;
            cMCopyData.Enabled = ViewModel.CopyItemEnabled;

            // delete
            cMDeleteData.Enabled = ViewModel.DeleteItemEnabled;
            ultToolBtnDataDelete.Enabled = ViewModel.DeleteItemEnabled;

            //edit
            cMEditData.Enabled = ViewModel.EditItemEnabled;
            ultToolBtnDataEdit.Enabled = ViewModel.EditItemEnabled;

            // new
            ultToolBtnDataNew.Enabled = ViewModel.NewItemEnabled;
        }

        private void UpdateSelectionButtons()
        {
            ult1All.Visible = ViewModel.SelectAllVisible;
            ult1Clear.Visible = ViewModel.UnSelectAllVisible;
        }

        /// <summary>
        /// Follows the click wiring: cMDeleteDataFav runs the add path, so it follows
        /// AddItemToFavoritesEnabled, and cMAddProductFav runs the remove path, so it follows
        /// RemoveItemFromFavoritesEnabled.
        /// </summary>
        private void UpdateItemFavoriteButtons()
        {
            ultToolBtnDataFavoritesDelete.Enabled = ViewModel.RemoveItemFromFavoritesEnabled;
            ultToolBtnDataFavoritesAdd.Enabled = ViewModel.AddItemToFavoritesEnabled;
            cMDeleteDataFav.Enabled = ViewModel.AddItemToFavoritesEnabled;
            cMAddProductFav.Enabled = ViewModel.RemoveItemFromFavoritesEnabled;
        }

        /// <summary>
        /// The tree toolbar buttons and the tree context-menu items share the add and remove flags
        /// for listable-item favorites.
        /// </summary>
        private void UpdateListableItemFavoriteButtons()
        {
            ultToolBtnTreeFavoritesAdd.Enabled = ViewModel.AddListableItemToFavoritesEnabled;
            cMAddFavoritesFolder.Enabled = ViewModel.AddListableItemToFavoritesEnabled;


            ultToolBtnTreeFavoritesDelete.Enabled = ViewModel.RemoveListableItemFromFavoritesEnabled;
            cMRemoveTreeFolder.Enabled = ViewModel.RemoveListableItemFromFavoritesEnabled;
        }

        private void InitializeTreeLayout()
        {

        }

        /// <summary>
        /// Does nothing when no OnShowHelp delegate has been assigned.
        /// </summary>
        private void help_Button_Click(Object sender, EventArgs e)
        {
            if (OnShowHelp != null)
            {
                OnShowHelp(this);
            }
        }

        private void deleteButton_Click(Object sender, EventArgs e)
        {
            DeleteSelectedItem();
        }

        private void editButton_Click(Object sender, EventArgs e)
        {
            EditSelectedItem();
        }

        private void newButton_Click(Object sender, EventArgs e)
        {
            CreateNewItem();
        }

        /// <summary>
        /// Gathers the keys of all non-hidden columns in the first band, including columns the user
        /// showed through the column chooser.
        /// </summary>
        private void ultOkButton_Click(Object sender, EventArgs e)
        {
            List<String> visColumnNamesInUGrid = new List<string>();

            foreach (UltraGridColumn column in ultraGridProperties.DisplayLayout.Bands[0].Columns)
            {
                if (!column.Hidden)
                {
                    visColumnNamesInUGrid.Add(column.Key);
                }
            }

            // Cleared before refilling, because Dictionary.Add throws on a key that is already
            // present.
            ViewModel.VisibleColumnsDict.Clear();

            // Keeps only the entries of AllVisibleColumnsDict whose value is a visible column key.
            // For example, with {A:"Name", B:"Power", C:"Price"} and visible columns Name and
            // Price, VisibleColumnsDict becomes {A:"Name", C:"Price"}.
            foreach (KeyValuePair<Guid, String> columnEntry in ViewModel.AllVisibleColumnsDict)
            {
                if (visColumnNamesInUGrid.Contains(columnEntry.Value))
                {
                    ViewModel.VisibleColumnsDict.Add(columnEntry.Key, columnEntry.Value);
                }
            }

            // Runs after the dictionary is updated, so the Ok command sees the column set the user
            // chose. The button's DialogResult then closes a modal dialog.
            ViewModel.Ok.Execute(null);

        }

        /// <summary>
        /// Runs the view model's OnCrcChecked command while the tree is held in update mode.
        /// </summary>
        private void checkBoxCRC_CheckedChanged(Object sender, EventArgs e)
        {
            ultraTreeProperties.BeginUpdate();

            ViewModel.OnCrcChecked.Execute(null);

            ultraTreeProperties.EndUpdate();
        }

        /// <summary>
        /// By the time Click is raised, the checkbox has already toggled, so Checked holds the new
        /// state. Using Click rather than CheckedChanged keeps SetCheckBoxValues from running the
        /// command.
        /// </summary>
        private void ultCheckBoxOnlyUserData_Click(Object sender, EventArgs e)
        {
            ultraTreeProperties.BeginUpdate();

            ViewModel.OnlyUserDefinedDataSets = ultCheckBoxOnlyUserData.Checked;

            ViewModel.OnOnlyUserDefinedChecked.Execute(null);

            SelectItem();

            UpdateDataButtons();

            ultraTreeProperties.EndUpdate();
        }

        /// <summary>
        /// Same pattern as the user-data checkbox: store the new flag, run the filter command, then
        /// reselect the stored item.
        /// </summary>
        private void ultCheckBoxWithNotAvailable_Click(Object sender, EventArgs e)
        {
            ultraTreeProperties.BeginUpdate();

            ViewModel.WithNotAvailableDatSets = ultCheckBoxWithNotAvailable.Checked;

            ViewModel.OnWithNotAvailableChecked.Execute(null);

            SelectItem();

            ultraTreeProperties.EndUpdate();

        }

        private void kompTypComboBox_SelectionChanged(Object sender, EventArgs e)
        {
            ultraTreeProperties.BeginUpdate();

            ultraTreeProperties.EndUpdate();
        }

        private void kompComboBox_SelectionChanged(Object sender, EventArgs e)
        {
            ultraTreeProperties.BeginUpdate();

            ultraTreeProperties.EndUpdate();
        }

        /// <summary>
        /// Opens the grid's column chooser. Its dialog is styled in
        /// ultraGridProperties_BeforeColumnChooserDisplayed.
        /// </summary>
        private void ultToolBtnDataSelect_Click(Object sender, EventArgs e)
        {
            ultraGridProperties.ShowColumnChooser(Properties.Resources.Spaltenauswahl);
        }

        private void ultToolBtnTreeFavoritesAdd_Click(Object sender, EventArgs e)
        {
            AddSelectedListableItemToFavorites();
        }

        private void copyButton_Click(Object sender, EventArgs e)
        {
            CopySelectedItem();
        }

        private void ultToolBtnTreeFavoritesDelete_Click(Object sender, EventArgs e)
        {
            RemoveSelectedListableItemFromFavorites();
        }

        private void ultToolBtnDataFavoritesDelete_Click(Object sender, EventArgs e)
        {
            RemoveSelectedItemFromFavorites();
        }

        private void ultToolBtnDataFavoritesAdd_Click(Object sender, EventArgs e)
        {
            AddSelectedItemToFavorites();
        }

        private void cMAddFavoritesFolder_Click(Object sender, EventArgs e)
        {
            AddSelectedListableItemToFavorites();
        }

        private void filterButton_Click(Object sender, EventArgs e)
        {

        }

        /// <summary>
        /// This menu item runs the add-to-favorites path, matching the flag that
        /// UpdateItemFavoriteButtons gives it.
        /// </summary>
        private void cMDeleteDataFav_Click(Object sender, EventArgs e)
        {
            AddSelectedItemToFavorites();
        }

        private void cMEditData_Click(Object sender, EventArgs e)
        {
            EditSelectedItem();
        }

        private void cMCopyData_Click(Object sender, EventArgs e)
        {
            CopySelectedItem();
        }

        private void cMDeleteData_Click(Object sender, EventArgs e)
        {
            DeleteSelectedItem();
        }

        /// <summary>
        /// This menu item creates a new item through the same path as the toolbar's new button.
        /// </summary>
        private void cMAddDataFav_Click(Object sender, EventArgs e)
        {
            CreateNewItem();
        }

        private void cMRemoveTreeFolder_Click(Object sender, EventArgs e)
        {
            RemoveSelectedListableItemFromFavorites();
        }

        /// <summary>
        /// This menu item runs the remove-from-favorites path.
        /// </summary>
        private void cMAddProductFav_Click(Object sender, EventArgs e)
        {
            RemoveSelectedItemFromFavorites();
        }

        private void cancelButton_Click(Object sender, EventArgs e)
        {
        }

        private void printPdfButton_Click(Object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Records the active row's Id in the view model without running SelectedItemChanched or
        /// refreshing the buttons. It assumes an active row exists whenever a cell activates.
        /// </summary>
        private void ultraGridProperties_AfterCellActivate(Object sender, EventArgs e)
        {
            UltraGridRow aktZeile = ultraGridProperties.ActiveRow;
            ViewModel.SelectedItem = new Guid((aktZeile.ListObject as System.Data.DataRowView).Row["Id"].ToString());
        }

        private void ultraGridProperties_AfterSelectChange(Object sender, AfterSelectChangeEventArgs e)
        {
            // Ignores selection changes while the grid lacks focus, so selections made from code
            // before focus is given do not reach the view model.
            if (!(sender as Control).Focused)
            {
                return;
            }

            UltraGridRow aktZeile = ultraGridProperties.ActiveRow;

            if (aktZeile != null)
            {
                // Pushes the newly selected row's Id into the view model and lets it recompute its
                // state before the buttons read the enabled flags.
                ViewModel.SelectedItem = new Guid((aktZeile.ListObject as System.Data.DataRowView).Row["Id"].ToString());
                ViewModel.SelectedItemChanched.Execute(null);
                UpdateDataButtons();
                UpdateItemFavoriteButtons();

                ViewModel.SelectedItem = new Guid((aktZeile.ListObject as System.Data.DataRowView).Row["Id"].ToString());
                ViewModel.SelectedItemChanched.Execute(null);
                UpdateItemFavoriteButtons();
            }
        }

        private void ultraGridProperties_BeforeColumnChooserDisplayed(Object sender, BeforeColumnChooserDisplayedEventArgs e)
        {
            e.Dialog.ColumnChooserControl.DisplayLayout.Appearance.BackColor = ColorsPV.Instance.BackGround;
            e.Dialog.ColumnChooserControl.Font = GuiConfig.Instance.AlsavexFont;
            // HiddenColumnsOnly lists only hidden columns. InitializeLayout excludes every column
            // that is missing from AllVisibleColumnsDict, so only those dictionary columns can be
            // offered.
            e.Dialog.ColumnChooserControl.Style = ColumnChooserStyle.HiddenColumnsOnly;
            e.Dialog.Width = 300;
            e.Dialog.Height = 400;
            e.Dialog.StartPosition = FormStartPosition.CenterScreen;
        }

        /// <summary>
        /// Handles cell edits. Editing is off in the designer layout and is turned on by
        /// SetGridColumnEditor. The edited row becomes the selected item, and the button states are
        /// re-read.
        /// </summary>
        private void ultraGridProperties_CellChange(Object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            ultraTreeProperties.BeginUpdate();
            UltraGridRow aktZeile = ultraGridProperties.ActiveRow;

            ViewModel.SelectedItem = new Guid((aktZeile.ListObject as System.Data.DataRowView).Row["Id"].ToString());

            ViewModel.SelectedItemChanched.Execute(null);

            UpdateItemFavoriteButtons();

            UpdateDataButtons();

            ultraTreeProperties.EndUpdate();
        }

        private void ultraGridProperties_DoubleClickCell(Object sender, Infragistics.Win.UltraWinGrid.DoubleClickCellEventArgs e)
        {
        }

        /// <summary>
        /// Runs when the grid builds its layout. It hides every column, then shows the columns
        /// named in VisibleColumnsDict in its enumeration order.
        /// </summary>
        private void ultraGridProperties_InitializeLayout(Object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
        {
            // Refers to the same dictionary instance as the view model's property, so the loop
            // below sees its current contents.
            Dictionary<Guid, String> visibleKeyValues = ViewModel.VisibleColumnsDict;

            foreach (UltraGridColumn column in ultraGridProperties.DisplayLayout.Bands[0].Columns)
            {
                column.Hidden = true;

                // Columns outside AllVisibleColumnsDict are kept out of the column chooser, so the
                // user can never show them.
                if (ViewModel.AllVisibleColumnsDict.ContainsValue(column.Key))
                {
                    column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.False;
                }
                else
                {
                    column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                }
            }

            Int32 visPos = 0;
            foreach (KeyValuePair<Guid, String> keyValuePair in visibleKeyValues)
            {
                String columnKey = keyValuePair.Value;

                // When the band has no columns, every entry is skipped and nothing is shown.
                // Otherwise each value must name an existing column key.
                if (ultraGridProperties.DisplayLayout.Bands[0].Columns.Count == 0)
                {
                    continue;
                }

                ultraGridProperties.DisplayLayout.Bands[0].Columns[columnKey].CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
                ultraGridProperties.DisplayLayout.Bands[0].Columns[columnKey].CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;

                ultraGridProperties.DisplayLayout.Bands[0].Columns[columnKey].Hidden = false;

                // Positions follow dictionary order. For example, {g1:"Name", g2:"Power"} gives
                // Name position 0 and Power position 1.
                ultraGridProperties.DisplayLayout.Bands[0].Columns[columnKey].Header.VisiblePosition = visPos++;

                // Layout here is the grid's whole layout, so each pass sets the same layout-wide
                // selection colors and turns off the row edit template.
                ultraGridProperties.DisplayLayout.Bands[0].Columns[columnKey].Layout.Override.RowSelectorAppearance.BackColor = ColorsPV.Instance.Selection;
                ultraGridProperties.DisplayLayout.Bands[0].Columns[columnKey].Layout.Override.SelectedCellAppearance.BackColor = ColorsPV.Instance.Selection;
                ultraGridProperties.DisplayLayout.Bands[0].Columns[columnKey].Layout.Override.SelectedRowAppearance.BackColor = ColorsPV.Instance.Selection;
                ultraGridProperties.DisplayLayout.Bands[0].Columns[columnKey].Layout.Override.RowEditTemplateUIType = RowEditTemplateUIType.None;
            }
        }

        /// <summary>
        /// Copies the selected tree item's Id and category into the view model, runs the tree
        /// selection and item-changed commands, and then re-marks the selected grid row.
        /// </summary>
        private void ultraTreeProperties_AfterSelect(Object sender, SelectEventArgs e)
        {
            try
            {
                // Skips selections made from code while IsUpdating is set. The finally block still
                // restores the cursor.
                if (IsUpdating)
                {
                    return;
                }

                Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;

                if (e.NewSelections.Count == 0)
                {
                    return;
                }

                ultraGridProperties.BeginUpdate();

                // Expects the node's Tag to be a TreeViewItemViewModel whose Tag holds a boxed
                // Guid. Otherwise the casts throw.
                TreeViewItemViewModel selectedTreeItem = (TreeViewItemViewModel)e.NewSelections[0].Tag;

                ViewModel.SelectedListableItem = (System.Guid)selectedTreeItem.Id;

                ViewModel.CategorySelectedListableItem = (System.Guid)selectedTreeItem.Tag;
                ViewModel.OnSelectTreeViewItem.Execute(null);

                ViewModel.SelectedItemChanched.Execute(null);

                UpdateListableItemFavoriteButtons();

                // The grid content may have changed after the command, so the stored SelectedItem
                // is looked up again among the rows.
                SelectItem();

                ultraGridProperties.EndUpdate();
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }

        private void resetFilterButton_Click(Object sender, EventArgs e)
        {
            ResetFilter();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Releases the components container, which owns the context menus, only when called
            // from Dispose and not from a finalizer.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Windows Form-Designer generierter Code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormListableItem_));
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
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            ultSplitContainerLeftRight = new System.Windows.Forms.SplitContainer();
            ultTableLayoutPanelLeft = new System.Windows.Forms.TableLayoutPanel();
            ultToolStripTree = new System.Windows.Forms.ToolStrip();
            ultToolBtnTreeFavoritesAdd = new System.Windows.Forms.ToolStripButton();
            ultToolBtnTreeFavoritesDelete = new System.Windows.Forms.ToolStripButton();
            ultraTreeProperties = new Infragistics.Win.UltraWinTree.UltraTree();
            menuSTreeView = new System.Windows.Forms.ContextMenuStrip(components);
            cMAddFavoritesFolder = new System.Windows.Forms.ToolStripMenuItem();
            cMRemoveTreeFolder = new System.Windows.Forms.ToolStripMenuItem();
            ultPanelTreeCheckBoxesBackground = new System.Windows.Forms.TableLayoutPanel();
            ultCheckBoxWithNotAvailable = new System.Windows.Forms.CheckBox();
            ultCheckBoxOnlyUserData = new System.Windows.Forms.CheckBox();
            ultraGridProperties = new Infragistics.Win.UltraWinGrid.UltraGrid();
            menuSGridRowView = new System.Windows.Forms.ContextMenuStrip(components);
            cMAddDataFav = new System.Windows.Forms.ToolStripMenuItem();
            cMEditData = new System.Windows.Forms.ToolStripMenuItem();
            cMCopyData = new System.Windows.Forms.ToolStripMenuItem();
            cMDeleteData = new System.Windows.Forms.ToolStripMenuItem();
            cMDeleteDataFav = new System.Windows.Forms.ToolStripMenuItem();
            cMAddProductFav = new System.Windows.Forms.ToolStripMenuItem();
            ultToolStrip_Grid = new System.Windows.Forms.ToolStrip();
            ultToolBtnDataNew = new System.Windows.Forms.ToolStripButton();
            ultToolBtnDataEdit = new System.Windows.Forms.ToolStripButton();
            ultToolBtnDataCopy = new System.Windows.Forms.ToolStripButton();
            ultToolBtnDataDelete = new System.Windows.Forms.ToolStripButton();
            ultToolBtnDataSpace1 = new System.Windows.Forms.ToolStripSeparator();
            ultToolBtnDataSelect = new System.Windows.Forms.ToolStripButton();
            ultToolBtnDataSpace2 = new System.Windows.Forms.ToolStripSeparator();
            ultToolBtnDataFavoritesAdd = new System.Windows.Forms.ToolStripButton();
            ultToolBtnDataFavoritesDelete = new System.Windows.Forms.ToolStripButton();
            ultToolBtnDataPrintPdf = new System.Windows.Forms.ToolStripButton();
            ultToolBtnDataSpace3 = new System.Windows.Forms.ToolStripSeparator();
            ultTableLayoutPanelRightMainBG = new System.Windows.Forms.TableLayoutPanel();
            ultPanelBottomButtons = new System.Windows.Forms.Panel();
            ultTableLayoutPanelBottomButtons = new System.Windows.Forms.TableLayoutPanel();
            help_Button = new System.Windows.Forms.Button();
            ultDollButton = new System.Windows.Forms.Button();
            ultOkButton = new System.Windows.Forms.Button();
            ult1Clear = new System.Windows.Forms.Button();
            ult1All = new System.Windows.Forms.Button();
            ultToolStrip_TableFilter = new System.Windows.Forms.ToolStrip();
            ultToolBtnFilterSpace1 = new System.Windows.Forms.ToolStripSeparator();
            toolStripLabel2 = new System.Windows.Forms.ToolStripLabel();
            toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            toolStripComboBox1 = new System.Windows.Forms.ToolStripComboBox();
            toolStripComboBox2 = new System.Windows.Forms.ToolStripComboBox();
            ultToolBtnFilterSearchbox = new System.Windows.Forms.ToolStripTextBox();
            toolStripComboBox3 = new System.Windows.Forms.ToolStripComboBox();
            toolStripComboBox4 = new System.Windows.Forms.ToolStripComboBox();
            ultToolBtnFilterSearchEinstellungen = new System.Windows.Forms.ToolStripTextBox();
            ultTableLayoutPanelRightMainSubBG = new System.Windows.Forms.TableLayoutPanel();
            ultTableLayoutPanelRightTop = new System.Windows.Forms.TableLayoutPanel();
            ((System.ComponentModel.ISupportInitialize)(ultSplitContainerLeftRight)).BeginInit();
            ultSplitContainerLeftRight.Panel1.SuspendLayout();
            ultSplitContainerLeftRight.Panel2.SuspendLayout();
            ultSplitContainerLeftRight.SuspendLayout();
            ultTableLayoutPanelLeft.SuspendLayout();
            ultToolStripTree.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(ultraTreeProperties)).BeginInit();
            menuSTreeView.SuspendLayout();
            ultPanelTreeCheckBoxesBackground.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(ultraGridProperties)).BeginInit();
            menuSGridRowView.SuspendLayout();
            ultToolStrip_Grid.SuspendLayout();
            ultTableLayoutPanelRightMainBG.SuspendLayout();
            ultPanelBottomButtons.SuspendLayout();
            ultTableLayoutPanelBottomButtons.SuspendLayout();
            ultToolStrip_TableFilter.SuspendLayout();
            ultTableLayoutPanelRightMainSubBG.SuspendLayout();
            ultTableLayoutPanelRightTop.SuspendLayout();
            SuspendLayout();
            // 
            // ultSplitContainerLeftRight
            // 
            resources.ApplyResources(ultSplitContainerLeftRight, "ultSplitContainerLeftRight");
            ultSplitContainerLeftRight.Name = "ultSplitContainerLeftRight";
            // 
            // ultSplitContainerLeftRight.Panel1
            // 
            ultSplitContainerLeftRight.Panel1.Controls.Add(ultTableLayoutPanelLeft);
            // 
            // ultSplitContainerLeftRight.Panel2
            // 
            ultSplitContainerLeftRight.Panel2.Controls.Add(ultraGridProperties);
            // 
            // ultTableLayoutPanelLeft
            // 
            resources.ApplyResources(ultTableLayoutPanelLeft, "ultTableLayoutPanelLeft");
            ultTableLayoutPanelLeft.Controls.Add(ultraTreeProperties, 0, 0);
            ultTableLayoutPanelLeft.Name = "ultTableLayoutPanelLeft";
            // 
            // ultToolStripTree
            // 
            ultToolStripTree.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(ultToolStripTree, "ultToolStripTree");
            ultToolStripTree.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            ultToolBtnTreeFavoritesAdd,
            ultToolBtnTreeFavoritesDelete});
            ultToolStripTree.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
            ultToolStripTree.Name = "ultToolStripTree";
            ultToolStripTree.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            // 
            // ultToolBtnTreeFavoritesAdd
            // 
            ultToolBtnTreeFavoritesAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ultToolBtnTreeFavoritesAdd.Image = global::QuareTix.PV.Main.Images.favoriten_hinzufuegen;
            resources.ApplyResources(ultToolBtnTreeFavoritesAdd, "ultToolBtnTreeFavoritesAdd");
            ultToolBtnTreeFavoritesAdd.Name = "ultToolBtnTreeFavoritesAdd";
            ultToolBtnTreeFavoritesAdd.Click += new System.EventHandler(ultToolBtnTreeFavoritesAdd_Click);
            // 
            // ultToolBtnTreeFavoritesDelete
            // 
            ultToolBtnTreeFavoritesDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ultToolBtnTreeFavoritesDelete.Image = global::QuareTix.PV.Main.Images.favoriten_loeschen;
            resources.ApplyResources(ultToolBtnTreeFavoritesDelete, "ultToolBtnTreeFavoritesDelete");
            ultToolBtnTreeFavoritesDelete.Name = "ultToolBtnTreeFavoritesDelete";
            ultToolBtnTreeFavoritesDelete.Click += new System.EventHandler(ultToolBtnTreeFavoritesDelete_Click);
            // 
            // ultraTreeProperties
            // 
            ultraTreeProperties.ContextMenuStrip = menuSTreeView;
            resources.ApplyResources(ultraTreeProperties, "ultraTreeProperties");
            ultraTreeProperties.HideSelection = false;
            ultraTreeProperties.Name = "ultraTreeProperties";
            ultraTreeProperties.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(ultraTreeProperties_AfterSelect);
            // 
            // menuSTreeView
            // 
            menuSTreeView.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            cMAddFavoritesFolder,
            cMRemoveTreeFolder});
            menuSTreeView.Name = "contextMenuStrip_TreeView";
            resources.ApplyResources(menuSTreeView, "menuSTreeView");
            // 
            // cMAddFavoritesFolder
            // 
            cMAddFavoritesFolder.Image = global::QuareTix.PV.Main.Images.favoriten_hinzufuegen;
            cMAddFavoritesFolder.Name = "cMAddFavoritesFolder";
            resources.ApplyResources(cMAddFavoritesFolder, "cMAddFavoritesFolder");
            cMAddFavoritesFolder.Click += new System.EventHandler(cMAddFavoritesFolder_Click);
            // 
            // cMRemoveTreeFolder
            // 
            cMRemoveTreeFolder.Image = global::QuareTix.PV.Main.Images.favoriten_loeschen;
            cMRemoveTreeFolder.Name = "cMRemoveTreeFolder";
            resources.ApplyResources(cMRemoveTreeFolder, "cMRemoveTreeFolder");
            cMRemoveTreeFolder.Click += new System.EventHandler(cMRemoveTreeFolder_Click);
            // 
            // ultPanelTreeCheckBoxesBackground
            // 
            resources.ApplyResources(ultPanelTreeCheckBoxesBackground, "ultPanelTreeCheckBoxesBackground");
            ultPanelTreeCheckBoxesBackground.Controls.Add(ultCheckBoxWithNotAvailable, 1, 0);
            ultPanelTreeCheckBoxesBackground.Controls.Add(ultCheckBoxOnlyUserData, 0, 0);
            ultPanelTreeCheckBoxesBackground.Name = "ultPanelTreeCheckBoxesBackground";
            // 
            // ultCheckBoxWithNotAvailable
            // 
            resources.ApplyResources(ultCheckBoxWithNotAvailable, "ultCheckBoxWithNotAvailable");
            ultCheckBoxWithNotAvailable.Name = "ultCheckBoxWithNotAvailable";
            ultCheckBoxWithNotAvailable.UseVisualStyleBackColor = true;
            ultCheckBoxWithNotAvailable.Click += new System.EventHandler(ultCheckBoxWithNotAvailable_Click);
            // 
            // ultCheckBoxOnlyUserData
            // 
            resources.ApplyResources(ultCheckBoxOnlyUserData, "ultCheckBoxOnlyUserData");
            ultCheckBoxOnlyUserData.Name = "ultCheckBoxOnlyUserData";
            ultCheckBoxOnlyUserData.UseVisualStyleBackColor = true;
            ultCheckBoxOnlyUserData.Click += new System.EventHandler(ultCheckBoxOnlyUserData_Click);
            // 
            // ultraGridProperties
            // 
            ultraGridProperties.ContextMenuStrip = menuSGridRowView;
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "";
            ultraGridProperties.DisplayLayout.Appearance = appearance1;
            ultraGridProperties.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            ultraGridProperties.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            ultraGridProperties.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "";
            ultraGridProperties.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "";
            ultraGridProperties.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            ultraGridProperties.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            resources.ApplyResources(appearance4, "appearance4");
            appearance4.ForceApplyResources = "";
            ultraGridProperties.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            ultraGridProperties.DisplayLayout.MaxColScrollRegions = 1;
            ultraGridProperties.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            resources.ApplyResources(appearance5, "appearance5");
            appearance5.ForceApplyResources = "";
            ultraGridProperties.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.GradientActiveCaption;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            resources.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "";
            ultraGridProperties.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            ultraGridProperties.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes;
            ultraGridProperties.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            ultraGridProperties.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            ultraGridProperties.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None;
            ultraGridProperties.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            ultraGridProperties.DisplayLayout.Override.BorderStyleTemplateAddRow = Infragistics.Win.UIElementBorderStyle.None;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            resources.ApplyResources(appearance7, "appearance7");
            appearance7.ForceApplyResources = "";
            ultraGridProperties.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.LightGray;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.Word;
            resources.ApplyResources(appearance8.FontData, "appearance8.FontData");
            resources.ApplyResources(appearance8, "appearance8");
            appearance8.ForceApplyResources = "";
            ultraGridProperties.DisplayLayout.Override.CellAppearance = appearance8;
            ultraGridProperties.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            ultraGridProperties.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance9.FontData, "appearance9.FontData");
            resources.ApplyResources(appearance9, "appearance9");
            appearance9.ForceApplyResources = "";
            ultraGridProperties.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            ultraGridProperties.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            ultraGridProperties.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista;
            appearance10.BackColor = System.Drawing.SystemColors.Window;
            appearance10.BorderColor = System.Drawing.Color.Silver;
            resources.ApplyResources(appearance10, "appearance10");
            resources.ApplyResources(appearance10.FontData, "appearance10.FontData");
            appearance10.ForceApplyResources = "";
            ultraGridProperties.DisplayLayout.Override.RowAppearance = appearance10;
            ultraGridProperties.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            ultraGridProperties.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
            ultraGridProperties.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            ultraGridProperties.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            appearance11.BackColor = System.Drawing.SystemColors.ControlLight;
            resources.ApplyResources(appearance11.FontData, "appearance11.FontData");
            resources.ApplyResources(appearance11, "appearance11");
            appearance11.ForceApplyResources = "";
            ultraGridProperties.DisplayLayout.Override.TemplateAddRowAppearance = appearance11;
            ultraGridProperties.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            ultraGridProperties.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            resources.ApplyResources(ultraGridProperties, "ultraGridProperties");
            ultraGridProperties.Name = "ultraGridProperties";
            ultraGridProperties.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
            ultraGridProperties.AfterCellActivate += new System.EventHandler(ultraGridProperties_AfterCellActivate);
            ultraGridProperties.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(ultraGridProperties_InitializeLayout);
            ultraGridProperties.CellChange += new Infragistics.Win.UltraWinGrid.CellEventHandler(ultraGridProperties_CellChange);
            ultraGridProperties.AfterSelectChange += new Infragistics.Win.UltraWinGrid.AfterSelectChangeEventHandler(ultraGridProperties_AfterSelectChange);
            ultraGridProperties.DoubleClickCell += new Infragistics.Win.UltraWinGrid.DoubleClickCellEventHandler(ultraGridProperties_DoubleClickCell);
            ultraGridProperties.BeforeColumnChooserDisplayed += new Infragistics.Win.UltraWinGrid.BeforeColumnChooserDisplayedEventHandler(ultraGridProperties_BeforeColumnChooserDisplayed);
            // 
            // menuSGridRowView
            // 
            menuSGridRowView.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            cMAddDataFav,
            cMEditData,
            cMCopyData,
            cMDeleteData,
            cMDeleteDataFav,
            cMAddProductFav});
            menuSGridRowView.Name = "contextMenuStrip_Grid";
            resources.ApplyResources(menuSGridRowView, "menuSGridRowView");
            // 
            // cMAddDataFav
            // 
            cMAddDataFav.Image = global::QuareTix.PV.Main.Images.neu;
            cMAddDataFav.Name = "cMAddDataFav";
            resources.ApplyResources(cMAddDataFav, "cMAddDataFav");
            cMAddDataFav.Click += new System.EventHandler(cMAddDataFav_Click);
            // 
            // cMEditData
            // 
            cMEditData.Image = global::QuareTix.PV.Main.Images.bearbeiten;
            cMEditData.Name = "cMEditData";
            resources.ApplyResources(cMEditData, "cMEditData");
            cMEditData.Click += new System.EventHandler(cMEditData_Click);
            // 
            // cMCopyData
            // 
            cMCopyData.Image = global::QuareTix.PV.Main.Images.kopieren;
            cMCopyData.Name = "cMCopyData";
            resources.ApplyResources(cMCopyData, "cMCopyData");
            cMCopyData.Click += new System.EventHandler(cMCopyData_Click);
            // 
            // cMDeleteData
            // 
            cMDeleteData.Image = global::QuareTix.PV.Main.Images.loeschen;
            cMDeleteData.Name = "cMDeleteData";
            resources.ApplyResources(cMDeleteData, "cMDeleteData");
            cMDeleteData.Click += new System.EventHandler(cMDeleteData_Click);
            // 
            // cMDeleteDataFav
            // 
            cMDeleteDataFav.Image = global::QuareTix.PV.Main.Images.favoriten_hinzufuegen;
            cMDeleteDataFav.Name = "cMDeleteDataFav";
            resources.ApplyResources(cMDeleteDataFav, "cMDeleteDataFav");
            cMDeleteDataFav.Click += new System.EventHandler(cMDeleteDataFav_Click);
            // 
            // cMAddProductFav
            // 
            cMAddProductFav.Image = global::QuareTix.PV.Main.Images.favoriten_loeschen;
            cMAddProductFav.Name = "cMAddProductFav";
            resources.ApplyResources(cMAddProductFav, "cMAddProductFav");
            cMAddProductFav.Click += new System.EventHandler(cMAddProductFav_Click);
            // 
            // ultToolStrip_Grid
            // 
            ultToolStrip_Grid.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(ultToolStrip_Grid, "ultToolStrip_Grid");
            ultToolStrip_Grid.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            ultToolBtnDataNew,
            ultToolBtnDataEdit,
            ultToolBtnDataCopy,
            ultToolBtnDataDelete,
            ultToolBtnDataSpace1,
            ultToolBtnDataSelect,
            ultToolBtnDataSpace2,
            ultToolBtnDataFavoritesAdd,
            ultToolBtnDataFavoritesDelete,
            ultToolBtnDataPrintPdf,
            ultToolBtnDataSpace3});
            ultToolStrip_Grid.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
            ultToolStrip_Grid.Name = "ultToolStrip_Grid";
            ultToolStrip_Grid.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            // 
            // ultToolBtnDataNew
            // 
            ultToolBtnDataNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ultToolBtnDataNew.Image = global::QuareTix.PV.Main.Images.neu;
            resources.ApplyResources(ultToolBtnDataNew, "ultToolBtnDataNew");
            ultToolBtnDataNew.Name = "ultToolBtnDataNew";
            ultToolBtnDataNew.Tag = "Mikro Wechselrichter";
            ultToolBtnDataNew.Click += new System.EventHandler(newButton_Click);
            // 
            // ultToolBtnDataEdit
            // 
            ultToolBtnDataEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ultToolBtnDataEdit.Image = global::QuareTix.PV.Main.Images.bearbeiten;
            resources.ApplyResources(ultToolBtnDataEdit, "ultToolBtnDataEdit");
            ultToolBtnDataEdit.Name = "ultToolBtnDataEdit";
            ultToolBtnDataEdit.Click += new System.EventHandler(editButton_Click);
            // 
            // ultToolBtnDataCopy
            // 
            ultToolBtnDataCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ultToolBtnDataCopy.Image = global::QuareTix.PV.Main.Images.kopieren;
            resources.ApplyResources(ultToolBtnDataCopy, "ultToolBtnDataCopy");
            ultToolBtnDataCopy.Name = "ultToolBtnDataCopy";
            ultToolBtnDataCopy.Click += new System.EventHandler(copyButton_Click);
            // 
            // ultToolBtnDataDelete
            // 
            ultToolBtnDataDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ultToolBtnDataDelete.Image = global::QuareTix.PV.Main.Images.loeschen;
            resources.ApplyResources(ultToolBtnDataDelete, "ultToolBtnDataDelete");
            ultToolBtnDataDelete.Name = "ultToolBtnDataDelete";
            ultToolBtnDataDelete.Click += new System.EventHandler(deleteButton_Click);
            // 
            // ultToolBtnDataSpace1
            // 
            ultToolBtnDataSpace1.Name = "ultToolBtnDataSpace1";
            resources.ApplyResources(ultToolBtnDataSpace1, "ultToolBtnDataSpace1");
            // 
            // ultToolBtnDataSelect
            // 
            ultToolBtnDataSelect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ultToolBtnDataSelect.Image = global::QuareTix.PV.Main.Images.spalten_auswaehlen;
            resources.ApplyResources(ultToolBtnDataSelect, "ultToolBtnDataSelect");
            ultToolBtnDataSelect.Name = "ultToolBtnDataSelect";
            ultToolBtnDataSelect.Click += new System.EventHandler(ultToolBtnDataSelect_Click);
            // 
            // ultToolBtnDataSpace2
            // 
            ultToolBtnDataSpace2.Name = "ultToolBtnDataSpace2";
            resources.ApplyResources(ultToolBtnDataSpace2, "ultToolBtnDataSpace2");
            // 
            // ultToolBtnDataFavoritesAdd
            // 
            ultToolBtnDataFavoritesAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ultToolBtnDataFavoritesAdd.Image = global::QuareTix.PV.Main.Images.favoriten_hinzufuegen;
            resources.ApplyResources(ultToolBtnDataFavoritesAdd, "ultToolBtnDataFavoritesAdd");
            ultToolBtnDataFavoritesAdd.Name = "ultToolBtnDataFavoritesAdd";
            ultToolBtnDataFavoritesAdd.Click += new System.EventHandler(ultToolBtnDataFavoritesAdd_Click);
            // 
            // ultToolBtnDataFavoritesDelete
            // 
            ultToolBtnDataFavoritesDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ultToolBtnDataFavoritesDelete.Image = global::QuareTix.PV.Main.Images.favoriten_loeschen;
            resources.ApplyResources(ultToolBtnDataFavoritesDelete, "ultToolBtnDataFavoritesDelete");
            ultToolBtnDataFavoritesDelete.Name = "ultToolBtnDataFavoritesDelete";
            ultToolBtnDataFavoritesDelete.Click += new System.EventHandler(ultToolBtnDataFavoritesDelete_Click);
            // 
            // ultToolBtnDataPrintPdf
            // 
            ultToolBtnDataPrintPdf.Name = "ultToolBtnDataPrintPdf";
            resources.ApplyResources(ultToolBtnDataPrintPdf, "ultToolBtnDataPrintPdf");
            // 
            // ultToolBtnDataSpace3
            // 
            ultToolBtnDataSpace3.Name = "ultToolBtnDataSpace3";
            resources.ApplyResources(ultToolBtnDataSpace3, "ultToolBtnDataSpace3");
            // 
            // ultTableLayoutPanelRightMainBG
            // 
            resources.ApplyResources(ultTableLayoutPanelRightMainBG, "ultTableLayoutPanelRightMainBG");
            ultTableLayoutPanelRightMainBG.Controls.Add(ultPanelBottomButtons, 0, 2);
            ultTableLayoutPanelRightMainBG.Controls.Add(ultSplitContainerLeftRight, 0, 1);
            ultTableLayoutPanelRightMainBG.Controls.Add(ultTableLayoutPanelRightMainSubBG, 0, 0);
            ultTableLayoutPanelRightMainBG.Name = "ultTableLayoutPanelRightMainBG";
            // 
            // ultPanelBottomButtons
            // 
            ultPanelBottomButtons.Controls.Add(ultTableLayoutPanelBottomButtons);
            resources.ApplyResources(ultPanelBottomButtons, "ultPanelBottomButtons");
            ultPanelBottomButtons.Name = "ultPanelBottomButtons";
            // 
            // ultTableLayoutPanelBottomButtons
            // 
            resources.ApplyResources(ultTableLayoutPanelBottomButtons, "ultTableLayoutPanelBottomButtons");
            ultTableLayoutPanelBottomButtons.Controls.Add(help_Button, 6, 0);
            ultTableLayoutPanelBottomButtons.Controls.Add(ultDollButton, 8, 0);
            ultTableLayoutPanelBottomButtons.Controls.Add(ultOkButton, 7, 0);
            ultTableLayoutPanelBottomButtons.Controls.Add(ult1Clear, 4, 0);
            ultTableLayoutPanelBottomButtons.Controls.Add(ult1All, 3, 0);
            ultTableLayoutPanelBottomButtons.Name = "ultTableLayoutPanelBottomButtons";
            // 
            // ultDollButton
            // 
            resources.ApplyResources(ultDollButton, "ultDollButton");
            ultDollButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            ultDollButton.Name = "ultDollButton";
            ultDollButton.UseVisualStyleBackColor = true;
            // 
            // ultOkButton
            // 
            resources.ApplyResources(ultOkButton, "ultOkButton");
            ultOkButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            ultOkButton.Name = "ultOkButton";
            ultOkButton.UseVisualStyleBackColor = true;
            ultOkButton.Click += new System.EventHandler(ultOkButton_Click);
            // 
            // ult1Clear
            // 
            resources.ApplyResources(ult1Clear, "ult1Clear");
            ult1Clear.Image = global::QuareTix.PV.Main.Images.auswahl_loeschen;
            ult1Clear.Name = "ult1Clear";
            ult1Clear.UseVisualStyleBackColor = true;
            ult1Clear.Click += new System.EventHandler(ult1Clear_Click);
            // 
            // ult1All
            // 
            resources.ApplyResources(ult1All, "ult1All");
            ult1All.Image = global::QuareTix.PV.Main.Images.auswahl_hinzufuegen;
            ult1All.Name = "ult1All";
            ult1All.UseVisualStyleBackColor = true;
            ult1All.Click += new System.EventHandler(ult1All_Click);
            // 
            // help_Button
            // 
            resources.ApplyResources(help_Button, "help_Button");
            help_Button.Image = global::QuareTix.PV.Main.Images.help;
            help_Button.Name = "help_Button";
            help_Button.UseVisualStyleBackColor = true;
            help_Button.Click += new System.EventHandler(help_Button_Click);
            // 
            // ultToolStrip_TableFilter
            // 
            ultToolStrip_TableFilter.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(ultToolStrip_TableFilter, "ultToolStrip_TableFilter");
            ultToolStrip_TableFilter.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            toolStripLabel1,
            toolStripComboBox1,
            toolStripComboBox2,
            ultToolBtnFilterSpace1,
            ultToolBtnFilterSearchbox,
            toolStripLabel2,
            toolStripComboBox3,
            toolStripComboBox4,
            ultToolBtnFilterSearchEinstellungen});
            ultToolStrip_TableFilter.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
            ultToolStrip_TableFilter.Name = "ultToolStrip_TableFilter";
            ultToolStrip_TableFilter.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            // 
            // ultToolBtnFilterSpace1
            // 
            ultToolBtnFilterSpace1.Name = "ultToolBtnFilterSpace1";
            resources.ApplyResources(ultToolBtnFilterSpace1, "ultToolBtnFilterSpace1");
            // 
            // toolStripLabel2
            // 
            toolStripLabel2.Name = "toolStripLabel2";
            resources.ApplyResources(toolStripLabel2, "toolStripLabel2");
            // 
            // toolStripLabel1
            // 
            toolStripLabel1.Name = "toolStripLabel1";
            resources.ApplyResources(toolStripLabel1, "toolStripLabel1");
            // 
            // toolStripComboBox1
            // 
            toolStripComboBox1.Name = "toolStripComboBox1";
            resources.ApplyResources(toolStripComboBox1, "toolStripComboBox1");
            // 
            // toolStripComboBox2
            // 
            toolStripComboBox2.Name = "toolStripComboBox2";
            resources.ApplyResources(toolStripComboBox2, "toolStripComboBox2");
            // 
            // ultToolBtnFilterSearchbox
            // 
            ultToolBtnFilterSearchbox.Name = "ultToolBtnFilterSearchbox";
            resources.ApplyResources(ultToolBtnFilterSearchbox, "ultToolBtnFilterSearchbox");
            // 
            // toolStripComboBox3
            // 
            toolStripComboBox3.Name = "toolStripComboBox3";
            resources.ApplyResources(toolStripComboBox3, "toolStripComboBox3");
            // 
            // toolStripComboBox4
            // 
            toolStripComboBox4.Name = "toolStripComboBox4";
            resources.ApplyResources(toolStripComboBox4, "toolStripComboBox4");
            // 
            // ultToolBtnFilterSearchEinstellungen
            // 
            ultToolBtnFilterSearchEinstellungen.Name = "ultToolBtnFilterSearchEinstellungen";
            resources.ApplyResources(ultToolBtnFilterSearchEinstellungen, "ultToolBtnFilterSearchEinstellungen");
            // 
            // ultTableLayoutPanelRightMainSubBG
            // 
            resources.ApplyResources(ultTableLayoutPanelRightMainSubBG, "ultTableLayoutPanelRightMainSubBG");
            ultTableLayoutPanelRightMainSubBG.Controls.Add(ultToolStrip_TableFilter, 0, 1);
            ultTableLayoutPanelRightMainSubBG.Controls.Add(ultPanelTreeCheckBoxesBackground, 0, 2);
            ultTableLayoutPanelRightMainSubBG.Controls.Add(ultTableLayoutPanelRightTop, 0, 0);
            ultTableLayoutPanelRightMainSubBG.Name = "ultTableLayoutPanelRightMainSubBG";
            // 
            // ultTableLayoutPanelRightTop
            // 
            resources.ApplyResources(ultTableLayoutPanelRightTop, "ultTableLayoutPanelRightTop");
            ultTableLayoutPanelRightTop.Controls.Add(ultToolStripTree, 0, 0);
            ultTableLayoutPanelRightTop.Controls.Add(ultToolStrip_Grid, 0, 0);
            ultTableLayoutPanelRightTop.Name = "ultTableLayoutPanelRightTop";
            // 
            // FormListableItem_
            // 
            resources.ApplyResources(this, "$this");
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            Controls.Add(ultTableLayoutPanelRightMainBG);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            Name = "FormListableItem_";
            HelpRequested += new System.Windows.Forms.HelpEventHandler(FormNewSystem_HelpRequested);
            ultSplitContainerLeftRight.Panel1.ResumeLayout(false);
            ultSplitContainerLeftRight.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(ultSplitContainerLeftRight)).EndInit();
            ultSplitContainerLeftRight.ResumeLayout(false);
            ultTableLayoutPanelLeft.ResumeLayout(false);
            ultToolStripTree.ResumeLayout(false);
            ultToolStripTree.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(ultraTreeProperties)).EndInit();
            menuSTreeView.ResumeLayout(false);
            ultPanelTreeCheckBoxesBackground.ResumeLayout(false);
            ultPanelTreeCheckBoxesBackground.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(ultraGridProperties)).EndInit();
            menuSGridRowView.ResumeLayout(false);
            ultToolStrip_Grid.ResumeLayout(false);
            ultToolStrip_Grid.PerformLayout();
            ultTableLayoutPanelRightMainBG.ResumeLayout(false);
            ultPanelBottomButtons.ResumeLayout(false);
            ultTableLayoutPanelBottomButtons.ResumeLayout(false);
            ultToolStrip_TableFilter.ResumeLayout(false);
            ultToolStrip_TableFilter.PerformLayout();
            ultTableLayoutPanelRightMainSubBG.ResumeLayout(false);
            ultTableLayoutPanelRightMainSubBG.PerformLayout();
            ultTableLayoutPanelRightTop.ResumeLayout(false);
            ultTableLayoutPanelRightTop.PerformLayout();
            ResumeLayout(false);

        }

        #endregion
    }
}
