/*
 * Runs a dialog that shows a tree of listable items beside a grid of items, both fed from a
 * ListableItemViewModel. Initialize must be called after ViewModel is set: it binds the grid to
 * ItemsTable, builds the tree recursively from TreeViewModel.Childs, restores the tree and grid
 * selections and reads the view model's enabled and visible flags into the controls. Toolbar
 * buttons, context menus, check boxes and the quick-search box each write a property on the view
 * model, execute one of its commands, then rebuild or reselect and re-read the flags. The
 * __initialize flag makes the tree's AfterSelect handler ignore selections made by code. OK and a
 * grid double-click copy the grid's visible columns into VisibleColumnsDict before the Ok command
 * runs.
 */
using QuareTix.Common.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.ViewModels;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTree;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Implements IDbEditView so callers can drive it through ViewModel, Initialize and the Select
    /// and Update methods. The view model decides what is enabled or visible, and the form only
    /// copies those flags onto controls.
    /// </summary>
    public class FormListableItem : Form, IDbEditView<ListableItemViewModel>
    {
        /// <summary>
        /// Called with this form by both the help button and the HelpRequested event. While it is
        /// null, both do nothing.
        /// </summary>
        public AlsavexShowHelp OnShowHelp
        {
            get;
            set;
        }

        /// <summary>
        /// Every method and handler reads this without a null check, so it must be assigned before
        /// Initialize or any user interaction.
        /// </summary>
        public ListableItemViewModel ViewModel
        {
            get;
            set;
        }

        /// <summary>
        /// Only false has an effect: the help button moves to sit 6 pixels left of the cancel
        /// button, OK is hidden and cancel is relabelled. For example, with Cancel.Left 400 and a
        /// help width of 80, Help.Left becomes 314. Assigning true later does not restore the
        /// layout.
        /// </summary>
        public bool WithProductSelection
        {
            set
            {
                if (!value)
                {
                    this.btnHilfe.Left = btnAbbrechen.Left - btnHilfe.Width - 6;
                    this.btnOk.Visible = false;
                    btnAbbrechen.Text = Properties.Resources.RS_Schliessen;
                }
            }
        }

        #region constructor

        public FormListableItem()
        {
            InitializeComponent();
            // nameof keeps the tag string equal to the view-model property name if that property
            // is renamed.
            this.cbCrc.Tag = nameof(ListableItemViewModel.OnlyCrcDataSets);
            QuareTix.Common.Forms.GuiConfig.Instance.ConfigureControls(this);
        }

        #endregion

        #region properties

        /// <summary>
        /// While true, treeListableItems_AfterSelect returns at once, so tree selections made by
        /// code do not run the view model's selection commands. SelectListableItem sets it back to
        /// false when it ends, so during Initialize it is false from that call onward.
        /// </summary>
        bool __initialize = false;

        #endregion

        #region public methodes


        /// <summary>
        /// Discards every node and builds the tree again, so the selected node is lost. Callers
        /// that need it follow this with SelectListableItem. ExpandAll opens every level, however
        /// deep.
        /// </summary>
        public void FillTreeView()
        {
            treeListableItems.BeginUpdate();
            treeListableItems.Nodes.Clear();

            foreach (ITreeViewItemViewModel model in ViewModel.TreeViewModel.Childs)
            {
                typeWriteTreeViewItem(null, model);
            }

            treeListableItems.ExpandAll();
            treeListableItems.EndUpdate();
        }

        /// <summary>
        /// The order matters: the grid is bound first, so that its columns exist. The tree is
        /// filled before SelectListableItem, which indexes Nodes[1]. Both selections are made
        /// before the button flags are read, because the flags depend on what is selected.
        /// </summary>
        public void Initialize()
        {
            __initialize = true;
            System.Windows.Forms.Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
            Text = ViewModel.FormCaption;
            fillGrid();
            treeListableItems.ViewStyle = Infragistics.Win.UltraWinTree.ViewStyle.Standard;
            configureTreeView();
            configureGrid();
            FillTreeView();
            SelectListableItem();
            SelectItem();
            setVisibleState();
            setButtonStatus();
            setListableItemFavoritesButtonStatus();
            setFavoritesButtonStatus();
            SetCheckBoxValues();
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            __initialize = false;
        }

        /// <summary>
        /// Compares each row's ID column, read through the bound DataRowView and parsed as a Guid,
        /// with ViewModel.SelectedItem. The matching row is activated, selected and focused, and
        /// the button states are refreshed. If no row matches, nothing changes and the buttons are
        /// not refreshed. An ID that is not Guid text throws FormatException.
        /// </summary>
        public void SelectItem()
        {
            foreach (UltraGridRow row in gridItems.Rows)
            {
                Guid itemId = new Guid((row.ListObject as DataRowView).Row[nameof(IDbItem.ID)].ToString());
                if (itemId.Equals(ViewModel.SelectedItem))
                {
                    gridItems.ActiveRow = row;
                    gridItems.ActiveRow.Selected = true;
                    gridItems.Focus();
                    setButtonStatus();
                    setFavoritesButtonStatus();
                    setListableItemFavoritesButtonStatus();
                }
            }
        }

        /// <summary>
        /// An empty SelectedListableItem chooses the second root node itself. Otherwise only the
        /// direct children of that root are searched, matching Id by string. Deeper nodes and other
        /// roots are never matched, and with no match the current selection stays. The tree must
        /// have at least two root nodes, or the index throws.
        /// </summary>
        public void SelectListableItem()
        {
            __initialize = true;
            Guid selectedItem = ViewModel.SelectedListableItem;
            UltraTreeNode selectNode = null;
            if (selectedItem.Equals(Guid.Empty))
            {
                selectNode = treeListableItems.Nodes[1];
            }
            foreach (UltraTreeNode node in treeListableItems.Nodes[1].Nodes)
            {
                ITreeViewItemViewModel model = node.Tag as ITreeViewItemViewModel;
                if ((model.Id).ToString().Equals(selectedItem.ToString()))
                {
                    selectNode = node;
                    break;
                }
            }

            if (selectNode != null)
            {
                selectNode.Selected = true;
                treeListableItems.ActiveNode = selectNode;
                // TopNode scrolls the chosen node to the top of the visible area.
                treeListableItems.TopNode = selectNode;
            }
            __initialize = false;
        }

        /// <summary>
        /// cbCrc is not set here. Its handlers, like these two, are wired to Click, and setting
        /// Checked from code does not raise Click, so these assignments do not re-run the
        /// view-model commands.
        /// </summary>
        public void SetCheckBoxValues()
        {
            cbNurEigene.Checked = ViewModel.OnlyUserDefinedDataSets;
            cbNichtVerfuegbare.Checked = ViewModel.WithNotAvailableDatSets;
        }

        /// <summary>
        /// Turns editing on for the whole grid, overriding the designer's RowSelect click action
        /// and AllowUpdate False, then activates only the given column of band 0. A later
        /// InitializeLayout sets every visible column back to Disabled and PlainText.
        /// </summary>
        public void SetGridColumnEditor(int columnIndex)
        {
            gridItems.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            gridItems.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True;
            gridItems.DisplayLayout.Bands[0].Columns[columnIndex].CellActivation = Activation.AllowEdit;

            gridItems.DisplayLayout.Bands[0].Columns[columnIndex].CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.Default;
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
        /// After the command the whole tree is rebuilt from the view model, then the grid-item
        /// button flags are re-read.
        /// </summary>
        private void addItemToFavorites()
        {
            ViewModel.AddItemToFavorites.Execute(null);
            FillTreeView();
            setButtonStatus();
            setFavoritesButtonStatus();
        }

        /// <summary>
        /// FillTreeView clears the tree, so SelectListableItem has to follow it to restore the node
        /// held in SelectedListableItem.
        /// </summary>
        private void addListableItemToFavorites()
        {
            ViewModel.AddListableItemToFavorites.Execute(null);
            setListableItemFavoritesButtonStatus();
            FillTreeView();
            SelectListableItem();
        }

        /// <summary>
        /// After the command the tree is rebuilt, its node reselected, and then the grid row
        /// matching ViewModel.SelectedItem is selected. All of this runs while both controls are
        /// between BeginUpdate and EndUpdate.
        /// </summary>
        private void copyItem()
        {
            gridItems.BeginUpdate();
            treeListableItems.BeginUpdate();
            ViewModel.CopyItem.Execute(null);
            FillTreeView();
            SelectListableItem();
            SelectItem();
            treeListableItems.EndUpdate();
            gridItems.EndUpdate();
        }

        private void deleteItem()
        {
            // Only an OK answer continues. Cancel or closing the box returns before anything
            // changes.
            if (System.Windows.Forms.MessageBox.Show(Properties.Resources.WollenSieDieAuswahlLoeschen,
                Properties.Resources.rs_Bestaetigung, MessageBoxButtons.OKCancel) != DialogResult.OK)
            {
                return;
            }
            try
            {
                Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
                gridItems.BeginUpdate();
                // When the command cannot execute, nothing is deleted, but the grid is still
                // refreshed and the buttons re-read.
                if (ViewModel.DeleteItem.CanExecute(null))
                {
                    ViewModel.DeleteItem.Execute(null);
                }
                gridItems.EndUpdate();
                SelectItem();
                setButtonStatus();
                setFavoritesButtonStatus();
            }
            finally
            {
                // The finally restores the normal cursor even if the delete command throws.
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            }
        }

        private void btnLoeschen_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Only the tree is rebuilt and reselected here. The grid selection and the button flags
        /// are left as they were.
        /// </summary>
        private void editItem()
        {
            ViewModel.EditItem.Execute(null);
            gridItems.BeginUpdate();
            treeListableItems.BeginUpdate();
            FillTreeView();
            SelectListableItem();
            treeListableItems.EndUpdate();
            gridItems.EndUpdate();
        }

        /// <summary>
        /// Depth-first and recursive: each node is added to its parent, or to the tree root when
        /// parentNode is null, before its children are added. Keys are fresh Guids, so they never
        /// collide across rebuilds. The model is found again through Tag, not through the key. For
        /// example, a root with two children, one of which has a child, produces four nodes.
        /// </summary>
        private void typeWriteTreeViewItem(UltraTreeNode parentNode, ITreeViewItemViewModel viewModel)
        {
            UltraTreeNode childNode = new UltraTreeNode(Guid.NewGuid().ToString(), viewModel.Caption);
            childNode.Tag = viewModel;
            childNode.LeftImages.Add(viewModel.Picture);

            if (parentNode == null)
            {
                treeListableItems.Nodes.Add(childNode);
            }
            else
            {
                parentNode.Nodes.Add(childNode);
            }
            if (viewModel.Childs.Count == 0)
            {
                return;
            }
            else
            {
                foreach (ITreeViewItemViewModel childModel in viewModel.Childs)
                {
                    typeWriteTreeViewItem(childNode, childModel);
                }
            }
        }

        /// <summary>
        /// Pressing F1 reaches the same help callback as the help button.
        /// </summary>
        private void FormSelectOrCopyItem_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            if (OnShowHelp != null)
            {
                OnShowHelp(this);
            }
        }

        /// <summary>
        /// Same refresh sequence as copyItem, with the grid button and favourite flags re-read as
        /// well.
        /// </summary>
        private void newItem()
        {
            gridItems.BeginUpdate();
            treeListableItems.BeginUpdate();
            ViewModel.NewItem.Execute(null);
            FillTreeView();
            SelectListableItem();
            SelectItem();
            setButtonStatus();
            setFavoritesButtonStatus();
            treeListableItems.EndUpdate();
            gridItems.EndUpdate();
        }

        private void requirements()
        {
        }

        /// <summary>
        /// The tree is not rebuilt here. Only the grid row is reselected and the favourite buttons
        /// are refreshed.
        /// </summary>
        private void removeItemFromFavorites()
        {
            ViewModel.RemoveItemFromFavorites.Execute(null);
            SelectItem();
            setFavoritesButtonStatus();
        }

        /// <summary>
        /// Mirrors addListableItemToFavorites: after the command the tree is rebuilt and the node
        /// is reselected.
        /// </summary>
        private void removeListableItemFromFavorites()
        {
            ViewModel.RemoveListableItemFromFavorites.Execute(null);
            setListableItemFavoritesButtonStatus();
            FillTreeView();
            SelectListableItem();
        }

        private void btnAuswahlHinzufuegen_Click(object sender, EventArgs e)
        {
        }

        #endregion

        #region private methodes

        private void configureGrid()
        {
        }

        /// <summary>
        /// Assigning DataSource makes the grid raise InitializeLayout, which shows and hides
        /// columns from VisibleColumnsDict. That dictionary must therefore be filled before
        /// Initialize runs.
        /// </summary>
        private void fillGrid()
        {
            gridItems.BeginUpdate();
            gridItems.DataSource = ViewModel.ItemsTable;
            gridItems.EndUpdate();
        }

        /// <summary>
        /// Copies the view model's flags only; nothing is computed here. menuItemNew is not
        /// touched, so it keeps its designer state.
        /// </summary>
        private void setButtonStatus()
        {
            toolBtnDelete.Enabled = ViewModel.DeleteItemEnabled;
            menuItemDelete.Enabled = ViewModel.DeleteItemEnabled;

            btnOk.Enabled = ViewModel.OkEnabled;

            toolBtnCopy.Enabled = ViewModel.CopyItemEnabled;
            menuItemCopy.Enabled = ViewModel.CopyItemEnabled;

            menuItemDelete.Enabled = ViewModel.DeleteItemEnabled;
            toolBtnDelete.Enabled = ViewModel.DeleteItemEnabled;

            menuItemEdit.Enabled = ViewModel.EditItemEnabled;
            toolBtnEdit.Enabled = ViewModel.EditItemEnabled;

            toolBtnNew.Enabled = ViewModel.NewItemEnabled;
        }

        /// <summary>
        /// Visibility comes only from the view model; this does not change the controls' enabled
        /// state.
        /// </summary>
        private void setVisibleState()
        {
            cbCrc.Visible = ViewModel.CrcVisible;
            btnAuswahlHinzufuegen.Visible = ViewModel.SelectAllVisible;
            btnAuswahlLoeschen.Visible = ViewModel.UnSelectAllVisible;
        }

        /// <summary>
        /// Keeps the toolbar button and the context-menu entry for each favourite action in step.
        /// </summary>
        private void setFavoritesButtonStatus()
        {
            toolBtnRemoveFromFavorites.Enabled = ViewModel.RemoveItemFromFavoritesEnabled;
            toolBtnAddToFavorites.Enabled = ViewModel.AddItemToFavoritesEnabled;
            menuItemAddToFavorites.Enabled = ViewModel.AddItemToFavoritesEnabled;
            menuItemRemoveFromFavorites.Enabled = ViewModel.RemoveItemFromFavoritesEnabled;
        }

        /// <summary>
        /// Same pairing as setFavoritesButtonStatus, but for the favourite actions on tree nodes.
        /// </summary>
        private void setListableItemFavoritesButtonStatus()
        {
            toolBtnAddListableItemToFavorites.Enabled = ViewModel.AddListableItemToFavoritesEnabled;
            menuItemAddListableItemToFavorites.Enabled = ViewModel.AddListableItemToFavoritesEnabled;
            toolBtnRemoveListableItemFromFavorites.Enabled = ViewModel.RemoveListableItemFromFavoritesEnabled;
            menuItemRemoveListableItemFromFavorites.Enabled = ViewModel.RemoveListableItemFromFavoritesEnabled;
        }

        private void configureTreeView()
        {
        }

        #endregion

        #region events

        /// <summary>
        /// Same help forwarding as the F1 handler.
        /// </summary>
        private void btn_Hilfe_Click(object sender, EventArgs e)
        {
            if (OnShowHelp != null)
            {
                OnShowHelp(this);
            }
        }

        private void toolBtnDelete_Click(object sender, EventArgs e)
        {
            deleteItem();
        }

        private void toolBtnEdit_Click(object sender, EventArgs e)
        {
            editItem();
        }

        private void toolBtnNew_Click(object sender, EventArgs e)
        {
            newItem();
        }

        /// <summary>
        /// btnOk has DialogResult OK, so the form closes after this handler returns.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            typeWriteTreeViewItem();
        }

        /// <summary>
        /// Collects the keys of the unhidden columns in band 0, then refills VisibleColumnsDict
        /// with the AllVisibleColumnsDict entries whose value is one of those keys, in
        /// AllVisibleColumnsDict's order. For example, with All {A:"Name", B:"Date", C:"Size"} and
        /// Date hidden, the result is {A:"Name", C:"Size"}. The Ok command then runs.
        /// </summary>
        private void typeWriteTreeViewItem()
        {
            List<string> columns = new List<string>();
            foreach (var item in gridItems.DisplayLayout.Bands[0].Columns)
            {
                if (!item.Hidden)
                {
                    columns.Add(item.Key);
                }
            }
            ViewModel.VisibleColumnsDict.Clear();
            foreach (var item in ViewModel.AllVisibleColumnsDict)
            {
                if (columns.Contains(item.Value)){
                    ViewModel.VisibleColumnsDict.Add(item.Key, item.Value);
                }
            }
            ViewModel.Ok.Execute(null);
        }

        /// <summary>
        /// This runs on Click, when Checked already holds the new state, so it is passed straight
        /// to the view model.
        /// </summary>
        private void cbCrc_Click(object sender, EventArgs e)
        {
            treeListableItems.BeginUpdate();
            ViewModel.OnlyCrcDataSets = cbCrc.Checked;
            ViewModel.OnCrcChecked.Execute(null);
            treeListableItems.EndUpdate();
        }

        /// <summary>
        /// Wired to Click, not CheckedChanged. After the filter command the grid row is reselected
        /// and the buttons re-read.
        /// </summary>
        private void cbNurEigene_CheckedChanged(object sender, EventArgs e)
        {
            treeListableItems.BeginUpdate();
            ViewModel.OnlyUserDefinedDataSets = cbNurEigene.Checked;
            ViewModel.OnOnlyUserDefinedChecked.Execute(null);
            SelectItem();
            setButtonStatus();
            treeListableItems.EndUpdate();
        }

        /// <summary>
        /// Like cbNurEigene, but the button flags are not re-read afterwards.
        /// </summary>
        private void cbNichtVerfuegbare_CheckedChanged(object sender, EventArgs e)
        {
            treeListableItems.BeginUpdate();
            ViewModel.WithNotAvailableDatSets = cbNichtVerfuegbare.Checked;
            ViewModel.OnWithNotAvailableChecked.Execute(null);
            SelectItem();
            treeListableItems.EndUpdate();
        }

        private void toolStripButton9_Click(object sender, EventArgs e)
        {
            treeListableItems.BeginUpdate();
            treeListableItems.EndUpdate();
        }

        private void toolStripButton10_Click(object sender, EventArgs e)
        {
            treeListableItems.BeginUpdate();
            treeListableItems.EndUpdate();
        }

        /// <summary>
        /// The chooser lists only the columns that InitializeLayout left out of the exclusion list.
        /// </summary>
        private void toolBtnSelectColumns_Click(object sender, EventArgs e)
        {
            this.gridItems.ShowColumnChooser(Properties.Resources.Spaltenauswahl);
        }

        private void toolBtnAddListableItemToFavorites_Click(object sender, EventArgs e)
        {
            addListableItemToFavorites();
        }

        private void toolBtnCopy_Click(object sender, EventArgs e)
        {
            copyItem();
        }

        private void toolBtnRemoveListableItemFromFavorites_Click(object sender, EventArgs e)
        {
            removeListableItemFromFavorites();
        }

        private void toolBtnRemoveFromFavorites_Click(object sender, EventArgs e)
        {
            removeItemFromFavorites();
        }

        private void toolBtnAddToFavorites_Click(object sender, EventArgs e)
        {
            addItemToFavorites();
        }

        private void menuItemAddListableItemToFavorites_Click(object sender, EventArgs e)
        {
            addListableItemToFavorites();
        }

        private void toolStripButton1_Click(object sender, EventArgs e)
        {
        }

        private void menuItemAddToFavorites_Click(object sender, EventArgs e)
        {
            addItemToFavorites();
        }

        private void menuItemEdit_Click(object sender, EventArgs e)
        {
            editItem();
        }

        private void menuItemCopy_Click(object sender, EventArgs e)
        {
            copyItem();
        }

        private void menuItemDelete_Click(object sender, EventArgs e)
        {
            deleteItem();
        }

        private void menuItemNew_Click(object sender, EventArgs e)
        {
            newItem();
        }

        private void menuItemRemoveListableItemFromFavorites_Click(object sender, EventArgs e)
        {
            removeListableItemFromFavorites();
        }

        private void menuItemRemoveFromFavorites_Click(object sender, EventArgs e)
        {
            removeItemFromFavorites();
        }

        /// <summary>
        /// Wired to the search box's Leave event. The text change this causes only searches if the
        /// box still has focus.
        /// </summary>
        private void pcikTextClear(object sender, EventArgs e)
        {
            tbSchnellsuche.Text = string.Empty;
        }

        private void tbSchnellsuche_TextChanged(object sender, EventArgs e)
        {
            // Searches only while the user is typing in the box, so text set by code never runs
            // the search command. Each keystroke runs one search.
            if (!tbSchnellsuche.Focused)
            {
                return;
            }
            gridItems.BeginUpdate();
            ViewModel.SearchText = tbSchnellsuche.Text;
            ViewModel.OnSearchItemsFromText.Execute(null);
            gridItems.EndUpdate();
        }

        /// <summary>
        /// Requires an active row. Only SelectedItem is updated here; the selection-changed command
        /// is not executed.
        /// </summary>
        private void gridItems_AfterCellActivate(object sender, EventArgs e)
        {
            // get active row
            UltraGridRow activeRow = gridItems.ActiveRow;
            ViewModel.SelectedItem = new Guid((activeRow.ListObject as DataRowView).Row[nameof(IDbItem.ID)].ToString());
        }

        private void gridItems_AfterSelectChange(object sender, AfterSelectChangeEventArgs e)
        {
            // Selection changes while the grid lacks focus are ignored, so rows selected by code
            // do not execute commands here.
            if (!(sender as Control).Focused)
            {
                return;
            }
            // get active row
            var activeRow = gridItems.ActiveRow;
            if (activeRow != null)
            {
                ViewModel.SelectedItem = new Guid((activeRow.ListObject as DataRowView).Row[nameof(IDbItem.ID)].ToString());
                ViewModel.SelectedItemChanched.Execute(null);
                setButtonStatus();
                setFavoritesButtonStatus();
                ViewModel.SelectedItem = new Guid((activeRow.ListObject as DataRowView).Row[nameof(IDbItem.ID)].ToString());

                ViewModel.SelectedItemChanched.Execute(null);
                setFavoritesButtonStatus();
            }
        }

        /// <summary>
        /// Styles the column chooser as a 300 by 400 checkbox list, centred on screen, in the
        /// application's font and background colour.
        /// </summary>
        private void gridItems_BeforeColumnChooserDisplayed(object sender, BeforeColumnChooserDisplayedEventArgs e)
        {
            e.Dialog.ColumnChooserControl.DisplayLayout.Appearance.BackColor = ColorsPV.Instance.BackGround;
            e.Dialog.ColumnChooserControl.Font = QuareTix.Common.Forms.GuiConfig.Instance.AlsavexFont;
            e.Dialog.ColumnChooserControl.Style = ColumnChooserStyle.AllColumnsWithCheckBoxes;
            e.Dialog.Width = 300;
            e.Dialog.Height = 400;
            e.Dialog.StartPosition = FormStartPosition.CenterScreen;
        }

        /// <summary>
        /// Same sequence as AfterSelectChange, without the focus check, and done between
        /// BeginUpdate and EndUpdate on the tree.
        /// </summary>
        private void gridItems_CellChange(object sender, CellEventArgs e)
        {
            treeListableItems.BeginUpdate();
            var activeRow = gridItems.ActiveRow;
            ViewModel.SelectedItem = new Guid((activeRow.ListObject as DataRowView).Row[nameof(IDbItem.ID)].ToString());
            ViewModel.SelectedItemChanched.Execute(null);
            setFavoritesButtonStatus();
            setButtonStatus();
            treeListableItems.EndUpdate();
        }

        /// <summary>
        /// Saves the visible columns and executes Ok, then setting DialogResult closes the modal
        /// form with OK.
        /// </summary>
        private void gridItems_DoubleClickCell(object sender, DoubleClickCellEventArgs e)
        {
            typeWriteTreeViewItem();
            DialogResult = DialogResult.OK;
        }

        private void fillGridViewMenu()
        {
            var fieldList = gridItems.DisplayLayout.Bands[0].Columns
                .Cast<UltraGridColumn>()
                .Where(column => !column.Hidden)
                .Select(column => column.Key)
                .ToList();
        }

        /// <summary>
        /// Runs when the grid is bound. First every column is hidden, and only columns named in
        /// AllVisibleColumnsDict may appear in the chooser. Then each VisibleColumnsDict entry is
        /// shown in the dictionary's order, read-only and plain text. For example, {x:"Name",
        /// y:"Size"} puts Name at position 0 and Size at position 1.
        /// </summary>
        private void gridItems_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            var visibleDict = ViewModel.VisibleColumnsDict;
            foreach (UltraGridColumn column in gridItems.DisplayLayout.Bands[0].Columns)
            {
                column.Hidden = true;
                if (ViewModel.AllVisibleColumnsDict.ContainsValue(column.Key))
                {
                    column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.False;
                }
                else
                {
                    column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                }
            }

            int ii = 0;
            foreach (var item in visibleDict)
            {
                string columnName = item.Value;
                // A band with no columns yet is skipped, so the column-name lookups below are
                // never made against an empty band.
                if (gridItems.DisplayLayout.Bands[0].Columns.Count == 0)
                {
                    continue;
                }
                gridItems.DisplayLayout.Bands[0].Columns[columnName].CellActivation = Activation.Disabled;
                gridItems.DisplayLayout.Bands[0].Columns[columnName].CellDisplayStyle = CellDisplayStyle.PlainText;
                gridItems.DisplayLayout.Bands[0].Columns[columnName].Hidden = false;
                gridItems.DisplayLayout.Bands[0].Columns[columnName].Header.VisiblePosition = ii++;
                gridItems.DisplayLayout.Bands[0].Columns[columnName].Layout.Override.RowSelectorAppearance.BackColor = ColorsPV.Instance.Selection;
                gridItems.DisplayLayout.Bands[0].Columns[columnName].Layout.Override.SelectedCellAppearance.BackColor = ColorsPV.Instance.Selection;
                gridItems.DisplayLayout.Bands[0].Columns[columnName].Layout.Override.SelectedRowAppearance.BackColor = ColorsPV.Instance.Selection;
                gridItems.DisplayLayout.Bands[0].Columns[columnName].Layout.Override.RowEditTemplateUIType = RowEditTemplateUIType.None;
            }
        }

        /// <summary>
        /// The cast needs every node's Tag to be a TreeViewItemViewModel whose Id and Tag hold Guid
        /// values, or it throws. The order is: store the ids, run OnSelectTreeViewItem and then
        /// SelectedItemChanched, refresh the favourite buttons, and reselect the grid row.
        /// </summary>
        private void treeListableItems_AfterSelect(object sender, SelectEventArgs e)
        {
            try
            {
                if (__initialize) { return; }
                Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
                if (e.NewSelections.Count == 0)
                {
                    // This return comes before BeginUpdate, so no EndUpdate is owed. The finally
                    // still restores the cursor.
                    return;
                }
                gridItems.BeginUpdate();
                TreeViewItemViewModel viewModel = (TreeViewItemViewModel)e.NewSelections[0].Tag;
                ViewModel.SelectedListableItem = (Guid)viewModel.Id;
                ViewModel.CategorySelectedListableItem = (Guid)viewModel.Tag;
                ViewModel.OnSelectTreeViewItem.Execute(null);

                ViewModel.SelectedItemChanched.Execute(null);
                setListableItemFavoritesButtonStatus();
                SelectItem();

                gridItems.EndUpdate();
            }
            finally
            {
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            }
        }

        private void requirementsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            requirements();
        }

        #endregion

        /// <summary>
        /// components owns the two context menus, which are created with it, so disposing the
        /// container disposes them.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region designer

        /// <summary>
        /// Designer layout. The three check boxes and the OK button raise Click handlers. Cancel
        /// and OK close the form through their DialogResult. The grid is read-only with single-row
        /// selection. The search box clears itself on Leave. The form opens maximised as a fixed
        /// dialog.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormListableItem));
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
            this.splitContainer = new System.Windows.Forms.SplitContainer();
            this.tableLayoutPanelTree = new System.Windows.Forms.TableLayoutPanel();
            this.toolStripTree = new System.Windows.Forms.ToolStrip();
            this.toolBtnAddListableItemToFavorites = new System.Windows.Forms.ToolStripButton();
            this.toolBtnRemoveListableItemFromFavorites = new System.Windows.Forms.ToolStripButton();
            this.treeListableItems = new Infragistics.Win.UltraWinTree.UltraTree();
            this.contextMenuTree = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.menuItemAddListableItemToFavorites = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemRemoveListableItemFromFavorites = new System.Windows.Forms.ToolStripMenuItem();
            this.tableLayoutPanelGrid = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanelCheckBoxes = new System.Windows.Forms.TableLayoutPanel();
            this.cbNichtVerfuegbare = new System.Windows.Forms.CheckBox();
            this.cbNurEigene = new System.Windows.Forms.CheckBox();
            this.cbCrc = new System.Windows.Forms.CheckBox();
            this.gridItems = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.contextMenuGrid = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.menuItemNew = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemCopy = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemAddToFavorites = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemRemoveFromFavorites = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripGrid = new System.Windows.Forms.ToolStrip();
            this.toolBtnNew = new System.Windows.Forms.ToolStripButton();
            this.toolBtnEdit = new System.Windows.Forms.ToolStripButton();
            this.toolBtnCopy = new System.Windows.Forms.ToolStripButton();
            this.toolBtnDelete = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolBtnSelectColumns = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.toolBtnAddToFavorites = new System.Windows.Forms.ToolStripButton();
            this.toolBtnRemoveFromFavorites = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton1 = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.labelSchnellsuche = new System.Windows.Forms.ToolStripLabel();
            this.tbSchnellsuche = new System.Windows.Forms.ToolStripTextBox();
            this.toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            this.tableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
            this.panelBottom = new System.Windows.Forms.Panel();
            this.tableLayoutPanelButtons = new System.Windows.Forms.TableLayoutPanel();
            this.btnHilfe = new System.Windows.Forms.Button();
            this.btnAbbrechen = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.btnAuswahlLoeschen = new System.Windows.Forms.Button();
            this.btnAuswahlHinzufuegen = new System.Windows.Forms.Button();
            this.panelButtons = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer)).BeginInit();
            this.splitContainer.Panel1.SuspendLayout();
            this.splitContainer.Panel2.SuspendLayout();
            this.splitContainer.SuspendLayout();
            this.tableLayoutPanelTree.SuspendLayout();
            this.toolStripTree.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.treeListableItems)).BeginInit();
            this.contextMenuTree.SuspendLayout();
            this.tableLayoutPanelGrid.SuspendLayout();
            this.tableLayoutPanelCheckBoxes.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridItems)).BeginInit();
            this.contextMenuGrid.SuspendLayout();
            this.toolStripGrid.SuspendLayout();
            this.tableLayoutPanelMain.SuspendLayout();
            this.panelBottom.SuspendLayout();
            this.tableLayoutPanelButtons.SuspendLayout();
            this.panelButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer
            // 
            resources.ApplyResources(this.splitContainer, "splitContainer");
            this.splitContainer.Name = "splitContainer";
            this.splitContainer.Panel1.Controls.Add(this.tableLayoutPanelTree);
            this.splitContainer.Panel2.Controls.Add(this.tableLayoutPanelGrid);
            // 
            // tableLayoutPanelTree
            // 
            resources.ApplyResources(this.tableLayoutPanelTree, "tableLayoutPanelTree");
            this.tableLayoutPanelTree.Controls.Add(this.toolStripTree, 0, 0);
            this.tableLayoutPanelTree.Controls.Add(this.treeListableItems, 0, 1);
            this.tableLayoutPanelTree.Name = "tableLayoutPanelTree";
            // 
            // toolStripTree
            // 
            this.toolStripTree.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.toolStripTree, "toolStripTree");
            this.toolStripTree.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolBtnAddListableItemToFavorites,
            this.toolBtnRemoveListableItemFromFavorites});
            this.toolStripTree.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
            this.toolStripTree.Name = "toolStripTree";
            this.toolStripTree.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            // 
            // toolBtnAddListableItemToFavorites
            // 
            this.toolBtnAddListableItemToFavorites.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnAddListableItemToFavorites.Image = Images.favoriten_hinzufuegen;
            resources.ApplyResources(this.toolBtnAddListableItemToFavorites, "toolBtnAddListableItemToFavorites");
            this.toolBtnAddListableItemToFavorites.Name = "toolBtnAddListableItemToFavorites";
            this.toolBtnAddListableItemToFavorites.Click += new System.EventHandler(this.toolBtnAddListableItemToFavorites_Click);
            // 
            // toolBtnRemoveListableItemFromFavorites
            // 
            this.toolBtnRemoveListableItemFromFavorites.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnRemoveListableItemFromFavorites.Image = Images.favoriten_loeschen;
            resources.ApplyResources(this.toolBtnRemoveListableItemFromFavorites, "toolBtnRemoveListableItemFromFavorites");
            this.toolBtnRemoveListableItemFromFavorites.Name = "toolBtnRemoveListableItemFromFavorites";
            this.toolBtnRemoveListableItemFromFavorites.Click += new System.EventHandler(this.toolBtnRemoveListableItemFromFavorites_Click);
            // 
            // treeListableItems
            // 
            this.treeListableItems.ContextMenuStrip = this.contextMenuTree;
            resources.ApplyResources(this.treeListableItems, "treeListableItems");
            this.treeListableItems.HideSelection = false;
            this.treeListableItems.Name = "treeListableItems";
            this.treeListableItems.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.treeListableItems_AfterSelect);
            // 
            // contextMenuTree
            // 
            this.contextMenuTree.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuItemAddListableItemToFavorites,
            this.menuItemRemoveListableItemFromFavorites});
            this.contextMenuTree.Name = "contextMenuTree";
            resources.ApplyResources(this.contextMenuTree, "contextMenuTree");
            // 
            // menuItemAddListableItemToFavorites
            // 
            this.menuItemAddListableItemToFavorites.Image = Images.favoriten_hinzufuegen;
            this.menuItemAddListableItemToFavorites.Name = "menuItemAddListableItemToFavorites";
            resources.ApplyResources(this.menuItemAddListableItemToFavorites, "menuItemAddListableItemToFavorites");
            this.menuItemAddListableItemToFavorites.Click += new System.EventHandler(this.menuItemAddListableItemToFavorites_Click);
            // 
            // menuItemRemoveListableItemFromFavorites
            // 
            this.menuItemRemoveListableItemFromFavorites.Image = Images.favoriten_loeschen;
            this.menuItemRemoveListableItemFromFavorites.Name = "menuItemRemoveListableItemFromFavorites";
            resources.ApplyResources(this.menuItemRemoveListableItemFromFavorites, "menuItemRemoveListableItemFromFavorites");
            this.menuItemRemoveListableItemFromFavorites.Click += new System.EventHandler(this.menuItemRemoveListableItemFromFavorites_Click);
            // 
            // tableLayoutPanelGrid
            // 
            resources.ApplyResources(this.tableLayoutPanelGrid, "tableLayoutPanelGrid");
            this.tableLayoutPanelGrid.Controls.Add(this.tableLayoutPanelCheckBoxes, 0, 2);
            this.tableLayoutPanelGrid.Controls.Add(this.gridItems, 0, 1);
            this.tableLayoutPanelGrid.Controls.Add(this.toolStripGrid, 0, 0);
            this.tableLayoutPanelGrid.Name = "tableLayoutPanelGrid";
            // 
            // tableLayoutPanelCheckBoxes
            // 
            resources.ApplyResources(this.tableLayoutPanelCheckBoxes, "tableLayoutPanelCheckBoxes");
            this.tableLayoutPanelCheckBoxes.Controls.Add(this.cbNichtVerfuegbare, 1, 0);
            this.tableLayoutPanelCheckBoxes.Controls.Add(this.cbNurEigene, 0, 0);
            this.tableLayoutPanelCheckBoxes.Controls.Add(this.cbCrc, 0, 1);
            this.tableLayoutPanelCheckBoxes.Name = "tableLayoutPanelCheckBoxes";
            // 
            // cbNichtVerfuegbare
            // 
            resources.ApplyResources(this.cbNichtVerfuegbare, "cbNichtVerfuegbare");
            this.cbNichtVerfuegbare.Name = "cbNichtVerfuegbare";
            this.cbNichtVerfuegbare.UseVisualStyleBackColor = true;
            this.cbNichtVerfuegbare.Click += new System.EventHandler(this.cbNichtVerfuegbare_CheckedChanged);
            // 
            // cbNurEigene
            // 
            resources.ApplyResources(this.cbNurEigene, "cbNurEigene");
            this.cbNurEigene.Name = "cbNurEigene";
            this.cbNurEigene.UseVisualStyleBackColor = true;
            this.cbNurEigene.Click += new System.EventHandler(this.cbNurEigene_CheckedChanged);
            // 
            // cbCrc
            // 
            resources.ApplyResources(this.cbCrc, "cbCrc");
            this.tableLayoutPanelCheckBoxes.SetColumnSpan(this.cbCrc, 3);
            this.cbCrc.Name = "cbCrc";
            this.cbCrc.UseVisualStyleBackColor = true;
            this.cbCrc.Click += new System.EventHandler(this.cbCrc_Click);
            // 
            // gridItems
            // 
            this.gridItems.ContextMenuStrip = this.contextMenuGrid;
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.gridItems.DisplayLayout.Appearance = appearance1;
            this.gridItems.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            this.gridItems.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.gridItems.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.gridItems.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gridItems.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.gridItems.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gridItems.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.gridItems.DisplayLayout.MaxColScrollRegions = 1;
            this.gridItems.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.gridItems.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.GradientActiveCaption;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.gridItems.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.gridItems.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.gridItems.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.gridItems.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.gridItems.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None;
            this.gridItems.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.gridItems.DisplayLayout.Override.BorderStyleTemplateAddRow = Infragistics.Win.UIElementBorderStyle.None;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.gridItems.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.LightGray;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.gridItems.DisplayLayout.Override.CellAppearance = appearance8;
            this.gridItems.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            this.gridItems.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.gridItems.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            this.gridItems.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.gridItems.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista;
            appearance10.BackColor = System.Drawing.SystemColors.Window;
            appearance10.BorderColor = System.Drawing.Color.Silver;
            resources.ApplyResources(appearance10, "appearance10");
            appearance10.ForceApplyResources = "";
            this.gridItems.DisplayLayout.Override.RowAppearance = appearance10;
            this.gridItems.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.gridItems.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.gridItems.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.gridItems.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            appearance11.BackColor = System.Drawing.SystemColors.ControlLight;
            this.gridItems.DisplayLayout.Override.TemplateAddRowAppearance = appearance11;
            this.gridItems.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.gridItems.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            resources.ApplyResources(this.gridItems, "gridItems");
            this.gridItems.Name = "gridItems";
            this.gridItems.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.gridItems.AfterCellActivate += new System.EventHandler(this.gridItems_AfterCellActivate);
            this.gridItems.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.gridItems_InitializeLayout);
            this.gridItems.CellChange += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gridItems_CellChange);
            this.gridItems.AfterSelectChange += new Infragistics.Win.UltraWinGrid.AfterSelectChangeEventHandler(this.gridItems_AfterSelectChange);
            this.gridItems.DoubleClickCell += new Infragistics.Win.UltraWinGrid.DoubleClickCellEventHandler(this.gridItems_DoubleClickCell);
            this.gridItems.BeforeColumnChooserDisplayed += new Infragistics.Win.UltraWinGrid.BeforeColumnChooserDisplayedEventHandler(this.gridItems_BeforeColumnChooserDisplayed);
            // 
            // contextMenuGrid
            // 
            this.contextMenuGrid.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuItemNew,
            this.menuItemEdit,
            this.menuItemCopy,
            this.menuItemDelete,
            this.menuItemAddToFavorites,
            this.menuItemRemoveFromFavorites});
            this.contextMenuGrid.Name = "contextMenuGrid";
            resources.ApplyResources(this.contextMenuGrid, "contextMenuGrid");
            // 
            // menuItemNew
            // 
            this.menuItemNew.Image = Images.neu;
            this.menuItemNew.Name = "menuItemNew";
            resources.ApplyResources(this.menuItemNew, "menuItemNew");
            this.menuItemNew.Click += new System.EventHandler(this.menuItemNew_Click);
            // 
            // menuItemEdit
            // 
            this.menuItemEdit.Image = Images.bearbeiten;
            this.menuItemEdit.Name = "menuItemEdit";
            resources.ApplyResources(this.menuItemEdit, "menuItemEdit");
            this.menuItemEdit.Click += new System.EventHandler(this.menuItemEdit_Click);
            // 
            // menuItemCopy
            // 
            this.menuItemCopy.Image = Images.kopieren;
            this.menuItemCopy.Name = "menuItemCopy";
            resources.ApplyResources(this.menuItemCopy, "menuItemCopy");
            this.menuItemCopy.Click += new System.EventHandler(this.menuItemCopy_Click);
            // 
            // menuItemDelete
            // 
            this.menuItemDelete.Image = Images.loeschen;
            this.menuItemDelete.Name = "menuItemDelete";
            resources.ApplyResources(this.menuItemDelete, "menuItemDelete");
            this.menuItemDelete.Click += new System.EventHandler(this.menuItemDelete_Click);
            // 
            // menuItemAddToFavorites
            // 
            this.menuItemAddToFavorites.Image = Images.favoriten_hinzufuegen;
            this.menuItemAddToFavorites.Name = "menuItemAddToFavorites";
            resources.ApplyResources(this.menuItemAddToFavorites, "menuItemAddToFavorites");
            this.menuItemAddToFavorites.Click += new System.EventHandler(this.menuItemAddToFavorites_Click);
            // 
            // menuItemRemoveFromFavorites
            // 
            this.menuItemRemoveFromFavorites.Image = Images.favoriten_loeschen;
            this.menuItemRemoveFromFavorites.Name = "menuItemRemoveFromFavorites";
            resources.ApplyResources(this.menuItemRemoveFromFavorites, "menuItemRemoveFromFavorites");
            this.menuItemRemoveFromFavorites.Click += new System.EventHandler(this.menuItemRemoveFromFavorites_Click);
            // 
            // toolStripGrid
            // 
            this.toolStripGrid.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.toolStripGrid, "toolStripGrid");
            this.toolStripGrid.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolBtnNew,
            this.toolBtnEdit,
            this.toolBtnCopy,
            this.toolBtnDelete,
            this.toolStripSeparator1,
            this.toolBtnSelectColumns,
            this.toolStripSeparator2,
            this.toolBtnAddToFavorites,
            this.toolBtnRemoveFromFavorites,
            this.toolStripButton1,
            this.toolStripSeparator3,
            this.labelSchnellsuche,
            this.tbSchnellsuche,
            this.toolStripLabel1});
            this.toolStripGrid.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
            this.toolStripGrid.Name = "toolStripGrid";
            this.toolStripGrid.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            // 
            // toolBtnNew
            // 
            this.toolBtnNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnNew.Image = Images.neu;
            resources.ApplyResources(this.toolBtnNew, "toolBtnNew");
            this.toolBtnNew.Name = "toolBtnNew";
            this.toolBtnNew.Click += new System.EventHandler(this.toolBtnNew_Click);
            // 
            // toolBtnEdit
            // 
            this.toolBtnEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnEdit.Image = Images.bearbeiten;
            resources.ApplyResources(this.toolBtnEdit, "toolBtnEdit");
            this.toolBtnEdit.Name = "toolBtnEdit";
            this.toolBtnEdit.Click += new System.EventHandler(this.toolBtnEdit_Click);
            // 
            // toolBtnCopy
            // 
            this.toolBtnCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnCopy.Image = Images.kopieren;
            resources.ApplyResources(this.toolBtnCopy, "toolBtnCopy");
            this.toolBtnCopy.Name = "toolBtnCopy";
            this.toolBtnCopy.Click += new System.EventHandler(this.toolBtnCopy_Click);
            // 
            // toolBtnDelete
            // 
            this.toolBtnDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnDelete.Image = Images.loeschen;
            resources.ApplyResources(this.toolBtnDelete, "toolBtnDelete");
            this.toolBtnDelete.Name = "toolBtnDelete";
            this.toolBtnDelete.Click += new System.EventHandler(this.toolBtnDelete_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // toolBtnSelectColumns
            // 
            this.toolBtnSelectColumns.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnSelectColumns.Image = Images.spalten_auswaehlen;
            resources.ApplyResources(this.toolBtnSelectColumns, "toolBtnSelectColumns");
            this.toolBtnSelectColumns.Name = "toolBtnSelectColumns";
            this.toolBtnSelectColumns.Click += new System.EventHandler(this.toolBtnSelectColumns_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            // 
            // toolBtnAddToFavorites
            // 
            this.toolBtnAddToFavorites.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnAddToFavorites.Image = Images.favoriten_hinzufuegen;
            resources.ApplyResources(this.toolBtnAddToFavorites, "toolBtnAddToFavorites");
            this.toolBtnAddToFavorites.Name = "toolBtnAddToFavorites";
            this.toolBtnAddToFavorites.Click += new System.EventHandler(this.toolBtnAddToFavorites_Click);
            // 
            // toolBtnRemoveFromFavorites
            // 
            this.toolBtnRemoveFromFavorites.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnRemoveFromFavorites.Image = Images.favoriten_loeschen;
            resources.ApplyResources(this.toolBtnRemoveFromFavorites, "toolBtnRemoveFromFavorites");
            this.toolBtnRemoveFromFavorites.Name = "toolBtnRemoveFromFavorites";
            this.toolBtnRemoveFromFavorites.Click += new System.EventHandler(this.toolBtnRemoveFromFavorites_Click);
            // 
            // toolStripButton1
            // 
            this.toolStripButton1.Name = "toolStripButton1";
            resources.ApplyResources(this.toolStripButton1, "toolStripButton1");
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
            // 
            // labelSchnellsuche
            // 
            this.labelSchnellsuche.Margin = new System.Windows.Forms.Padding(10, 1, 0, 2);
            this.labelSchnellsuche.Name = "labelSchnellsuche";
            resources.ApplyResources(this.labelSchnellsuche, "labelSchnellsuche");
            // 
            // tbSchnellsuche
            // 
            this.tbSchnellsuche.Name = "tbSchnellsuche";
            resources.ApplyResources(this.tbSchnellsuche, "tbSchnellsuche");
            this.tbSchnellsuche.Leave += new System.EventHandler(this.pcikTextClear);
            this.tbSchnellsuche.TextChanged += new System.EventHandler(this.tbSchnellsuche_TextChanged);
            // 
            // toolStripLabel1
            // 
            this.toolStripLabel1.Name = "toolStripLabel1";
            resources.ApplyResources(this.toolStripLabel1, "toolStripLabel1");
            // 
            // tableLayoutPanelMain
            // 
            resources.ApplyResources(this.tableLayoutPanelMain, "tableLayoutPanelMain");
            this.tableLayoutPanelMain.Controls.Add(this.panelBottom, 0, 1);
            this.tableLayoutPanelMain.Controls.Add(this.splitContainer, 0, 0);
            this.tableLayoutPanelMain.Name = "tableLayoutPanelMain";
            // 
            // panelBottom
            // 
            this.panelBottom.Controls.Add(this.tableLayoutPanelButtons);
            resources.ApplyResources(this.panelBottom, "panelBottom");
            this.panelBottom.Name = "panelBottom";
            // 
            // tableLayoutPanelButtons
            // 
            resources.ApplyResources(this.tableLayoutPanelButtons, "tableLayoutPanelButtons");
            this.tableLayoutPanelButtons.Controls.Add(this.btnAuswahlLoeschen, 4, 0);
            this.tableLayoutPanelButtons.Controls.Add(this.btnAuswahlHinzufuegen, 3, 0);
            this.tableLayoutPanelButtons.Controls.Add(this.panelButtons, 6, 0);
            this.tableLayoutPanelButtons.Name = "tableLayoutPanelButtons";
            // 
            // btnHilfe
            // 
            resources.ApplyResources(this.btnHilfe, "btnHilfe");
            this.btnHilfe.Image = Images.help;
            this.btnHilfe.Name = "btnHilfe";
            this.btnHilfe.UseVisualStyleBackColor = true;
            this.btnHilfe.Click += new System.EventHandler(this.btn_Hilfe_Click);
            // 
            // btnAbbrechen
            // 
            resources.ApplyResources(this.btnAbbrechen, "btnAbbrechen");
            this.btnAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnAbbrechen.Name = "btnAbbrechen";
            this.btnAbbrechen.UseVisualStyleBackColor = true;
            // 
            // btnOk
            // 
            resources.ApplyResources(this.btnOk, "btnOk");
            this.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOk.Name = "btnOk";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // btnAuswahlLoeschen
            // 
            resources.ApplyResources(this.btnAuswahlLoeschen, "btnAuswahlLoeschen");
            this.btnAuswahlLoeschen.Image = Images.auswahl_loeschen;
            this.btnAuswahlLoeschen.Name = "btnAuswahlLoeschen";
            this.btnAuswahlLoeschen.UseVisualStyleBackColor = true;
            this.btnAuswahlLoeschen.Click += new System.EventHandler(this.btnLoeschen_Click);
            // 
            // btnAuswahlHinzufuegen
            // 
            resources.ApplyResources(this.btnAuswahlHinzufuegen, "btnAuswahlHinzufuegen");
            this.btnAuswahlHinzufuegen.Image = Images.auswahl_hinzufuegen;
            this.btnAuswahlHinzufuegen.Name = "btnAuswahlHinzufuegen";
            this.btnAuswahlHinzufuegen.UseVisualStyleBackColor = true;
            this.btnAuswahlHinzufuegen.Click += new System.EventHandler(this.btnAuswahlHinzufuegen_Click);
            // 
            // panelButtons
            // 
            this.tableLayoutPanelButtons.SetColumnSpan(this.panelButtons, 3);
            this.panelButtons.Controls.Add(this.btnHilfe);
            this.panelButtons.Controls.Add(this.btnAbbrechen);
            this.panelButtons.Controls.Add(this.btnOk);
            resources.ApplyResources(this.panelButtons, "panelButtons");
            this.panelButtons.Name = "panelButtons";
            // 
            // FormListableItem
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.tableLayoutPanelMain);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "FormListableItem";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.FormSelectOrCopyItem_HelpRequested);
            this.splitContainer.Panel1.ResumeLayout(false);
            this.splitContainer.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer)).EndInit();
            this.splitContainer.ResumeLayout(false);
            this.tableLayoutPanelTree.ResumeLayout(false);
            this.tableLayoutPanelTree.PerformLayout();
            this.toolStripTree.ResumeLayout(false);
            this.toolStripTree.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.treeListableItems)).EndInit();
            this.contextMenuTree.ResumeLayout(false);
            this.tableLayoutPanelGrid.ResumeLayout(false);
            this.tableLayoutPanelGrid.PerformLayout();
            this.tableLayoutPanelCheckBoxes.ResumeLayout(false);
            this.tableLayoutPanelCheckBoxes.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridItems)).EndInit();
            this.contextMenuGrid.ResumeLayout(false);
            this.toolStripGrid.ResumeLayout(false);
            this.toolStripGrid.PerformLayout();
            this.tableLayoutPanelMain.ResumeLayout(false);
            this.panelBottom.ResumeLayout(false);
            this.tableLayoutPanelButtons.ResumeLayout(false);
            this.panelButtons.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Container for components that need disposal; here it holds the tree and grid context
        /// menus.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelMain;
        private System.Windows.Forms.Panel panelBottom;
        private System.Windows.Forms.SplitContainer splitContainer;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelTree;
        private System.Windows.Forms.ToolStrip toolStripTree;
        private System.Windows.Forms.ToolStripButton toolBtnAddListableItemToFavorites;
        private System.Windows.Forms.ToolStripButton toolBtnRemoveListableItemFromFavorites;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelGrid;
        private System.Windows.Forms.ToolStrip toolStripGrid;
        private System.Windows.Forms.ToolStripButton toolBtnNew;
        private System.Windows.Forms.ToolStripButton toolBtnEdit;
        private System.Windows.Forms.ToolStripButton toolBtnDelete;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton toolBtnSelectColumns;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton toolBtnAddToFavorites;
        private System.Windows.Forms.ToolStripButton toolBtnRemoveFromFavorites;
        private System.Windows.Forms.ToolStripButton toolStripButton1;
        private Infragistics.Win.UltraWinGrid.UltraGrid gridItems;
        private Infragistics.Win.UltraWinTree.UltraTree treeListableItems;
        private System.Windows.Forms.ToolStripButton toolBtnCopy;
        private System.Windows.Forms.ContextMenuStrip contextMenuGrid;
        private System.Windows.Forms.ToolStripMenuItem menuItemNew;
        private System.Windows.Forms.ToolStripMenuItem menuItemEdit;
        private System.Windows.Forms.ToolStripMenuItem menuItemCopy;
        private System.Windows.Forms.ToolStripMenuItem menuItemAddToFavorites;
        private System.Windows.Forms.ToolStripMenuItem menuItemRemoveFromFavorites;
        private System.Windows.Forms.ToolStripMenuItem menuItemDelete;
        private System.Windows.Forms.ContextMenuStrip contextMenuTree;
        private System.Windows.Forms.ToolStripMenuItem menuItemAddListableItemToFavorites;
        private System.Windows.Forms.ToolStripMenuItem menuItemRemoveListableItemFromFavorites;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripLabel labelSchnellsuche;
        private System.Windows.Forms.ToolStripTextBox tbSchnellsuche;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelButtons;
        private System.Windows.Forms.Button btnAbbrechen;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelCheckBoxes;
        private System.Windows.Forms.CheckBox cbNichtVerfuegbare;
        private System.Windows.Forms.CheckBox cbNurEigene;
        private System.Windows.Forms.ToolStripLabel toolStripLabel1;
        private System.Windows.Forms.Button btnHilfe;
        private System.Windows.Forms.Button btnAuswahlLoeschen;
        private System.Windows.Forms.Button btnAuswahlHinzufuegen;
        private System.Windows.Forms.CheckBox cbCrc;
        private System.Windows.Forms.Panel panelButtons;

        #endregion
    }
}
