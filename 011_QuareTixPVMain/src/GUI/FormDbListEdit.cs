/*
 * Lets the user edit the view model's Items in a list box. The selection drives
 * ViewModel.SelectedId and the name box. Add, rename and delete change Items directly and then
 * rebind the list through FillList. The caller sets ViewModel and calls Initialize before showing
 * the form. Closing the form in any way runs OnClose, so Items and SelectedId at that moment are
 * the result.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Dialog editing a list of database entries (companies, utility companies): add a new entry,
    /// rename one that is not read-only, delete one that may be deleted. The edited list stays in
    /// the view model's Items; closing runs its OnClose command.
    /// </summary>
    public class FormDbListEdit : Form, IDbEditView<DbListEditViewModel>
    {
        private readonly ListBox listBoxItems = new ListBox();
        private readonly TextBox textBoxName = new TextBox();
        private readonly Button buttonNew = new Button { Text = "+" };
        private readonly Button buttonRename = new Button { Text = "Rename" };
        private readonly Button buttonDelete = new Button { Text = "-" };

        public FormDbListEdit()
        {
            var buttonOk = new Button { Text = "OK", DialogResult = DialogResult.OK };
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true };
            buttons.Controls.AddRange(new Control[] { textBoxName, buttonNew, buttonRename, buttonDelete, buttonOk });
            listBoxItems.Dock = DockStyle.Fill;
            listBoxItems.DisplayMember = "Name";
            listBoxItems.SelectedIndexChanged += (s, e) => UpdateButtons();
            buttonNew.Click += (s, e) => AddItem();
            buttonRename.Click += (s, e) => RenameItem();
            buttonDelete.Click += (s, e) => DeleteItem();
            Controls.Add(listBoxItems);
            Controls.Add(buttons);
            AcceptButton = buttonOk;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(480, 360);
            // The null-conditional calls make closing do nothing when no view model or no OnClose
            // command is set.
            FormClosed += (s, e) => ViewModel?.OnClose?.Execute(null);
        }

        public DbListEditViewModel ViewModel { get; set; }

        public void Initialize()
        {
            Text = ViewModel.Text;
            FillList();
            // Preselects the entry whose Id equals SelectedId; UpdateButtons then sets the buttons
            // for whatever ends up selected.
            listBoxItems.SelectedItem = ViewModel.Items.FirstOrDefault(i => i.Id.Equals(ViewModel.SelectedId));
            UpdateButtons();
        }

        private DbListEditViewModelItem SelectedItem
        {
            get { return listBoxItems.SelectedItem as DbListEditViewModelItem; }
        }

        private void FillList()
        {
            // Rebinds to a fresh copy of Items so that added, renamed and removed entries show.
            // DisplayMember is set again after the rebinding.
            listBoxItems.DataSource = null;
            listBoxItems.DataSource = ViewModel.Items.ToList();
            listBoxItems.DisplayMember = "Name";
        }

        private void UpdateButtons()
        {
            var item = SelectedItem;
            buttonRename.Enabled = item != null && !item.IsReadOnly;
            // Read-only entries can be neither renamed nor deleted, and deleting also needs
            // CanDelete.
            buttonDelete.Enabled = item != null && item.CanDelete && !item.IsReadOnly;
            if (item != null)
            {
                // The selection writes through to the view model and copies the name into the box.
                // The box therefore holds the selected name until the user types over it.
                ViewModel.SelectedId = item.Id;
                textBoxName.Text = item.Name;
            }
        }

        private void AddItem()
        {
            if (string.IsNullOrWhiteSpace(textBoxName.Text))
            {
                return;
            }
            // A new entry gets a fresh Guid and may be deleted. Its name is trimmed, and an empty
            // or whitespace-only name adds nothing. A name already in the list is added again as a
            // separate entry.
            var item = new DbListEditViewModelItem { Id = Guid.NewGuid(), Name = textBoxName.Text.Trim(), CanDelete = true };
            ViewModel.Items.Add(item);
            FillList();
            listBoxItems.SelectedItem = item;
        }

        private void RenameItem()
        {
            var item = SelectedItem;
            if (item == null || item.IsReadOnly || string.IsNullOrWhiteSpace(textBoxName.Text))
            {
                return;
            }
            // Renames the object inside Items itself; FillList then rebinds so that the list shows
            // the new name.
            item.Name = textBoxName.Text.Trim();
            FillList();
            listBoxItems.SelectedItem = item;
        }

        private void DeleteItem()
        {
            var item = SelectedItem;
            // Checks the same rules as UpdateButtons again before removing the entry from Items.
            if (item == null || !item.CanDelete || item.IsReadOnly)
            {
                return;
            }
            ViewModel.Items.Remove(item);
            FillList();
        }
    }
}
