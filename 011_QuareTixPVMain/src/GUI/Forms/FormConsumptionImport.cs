/*
 * Dialog that lets the user fill in a consumption import view model and start its import. The
 * caller sets ViewModel and then calls Initialize, which builds one row per field from the model's
 * current values; until Import is clicked, the edits live only in the controls. Import copies
 * every text and selected index back to the model, executes the import command and closes with OK
 * when the model reports no error messages. Otherwise the messages are shown and the dialog stays
 * open. Cancel closes without touching the model.
 */
using System;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.GUI.Forms
{
    /// <summary>
    /// Import of a load profile file into the consumption database (profile selection dialog):
    /// name, description, file, days, interval, number format and unit of the view model; Import
    /// runs its OnStartImport command and closes with OK when the file had no errors.
    /// </summary>
    public class FormConsumptionImport : Form
    {
        /// <summary>
        /// Created in Initialize, so they are null until it has run.
        /// </summary>
        private TextBox txtName, txtDescription, txtFile;
        private ComboBox cbDays, cbIntervall, cbNumberFormat, cbUnit;
        /// <summary>
        /// Three columns: caption, control, and a third one that only the browse button of the file
        /// row uses.
        /// </summary>
        private TableLayoutPanel table;

        public ConsumptionImportViewModel ViewModel { get; set; }

        /// <summary>
        /// Only window settings are made here; the controls need the view model and are built in
        /// Initialize.
        /// </summary>
        public FormConsumptionImport()
        {
            Text = Resources.RS_Import;
            StartPosition = FormStartPosition.CenterParent;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = MaximizeBox = false;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
        }

        /// <summary>Must be called after ViewModel is set.</summary>
        public void Initialize()
        {
            table = new TableLayoutPanel { ColumnCount = 3, AutoSize = true, Dock = DockStyle.Fill, Padding = new Padding(8) };
            txtName = AddRow("Name", new TextBox { Text = ViewModel.Name, Width = 250 });
            txtDescription = AddRow("Description", new TextBox { Text = ViewModel.Description, Width = 250 });
            txtFile = AddRow("File", new TextBox { Text = ViewModel.FileName, Width = 250 });
            var btnBrowse = new Button { Text = "...", AutoSize = true };
            btnBrowse.Click += OnBrowse;
            // RowCount - 1 is the row that AddRow just filled with the file box, because AddRow
            // increments RowCount after adding.
            table.Controls.Add(btnBrowse, 2, table.RowCount - 1);
            // Each combo holds one of the model's lists and starts on its selected index; Import
            // reads the indices back, so the item order must match the model's list.
            cbDays = AddRow("Days", NewCombo(ViewModel.NoOfDays, ViewModel.SelectedNoOfDay));
            cbIntervall = AddRow("Interval [min]", NewCombo(ViewModel.Intervalls, ViewModel.SelectedIntervall));
            cbNumberFormat = AddRow("Number format", NewCombo(ViewModel.NumberFormats, ViewModel.SelectedNumberFormat));
            cbUnit = AddRow("Unit", NewCombo(ViewModel.Units, ViewModel.SelectedUnit));

            var buttons = new FlowLayoutPanel { FlowDirection = FlowDirection.RightToLeft, AutoSize = true, Dock = DockStyle.Bottom };
            var btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, AutoSize = true };
            var btnImport = new Button { Text = Resources.RS_Import, AutoSize = true };
            btnImport.Click += OnImport;
            var btnHelp = new Button { Text = Resources.RS_Hilfe, AutoSize = true };
            // Help is optional: the command runs only when the model supplies one.
            btnHelp.Click += (s, e) => { if (ViewModel.OnHelp != null) ViewModel.OnHelp.Execute(null); };
            // RightToLeft flow puts the first control added, Cancel, at the right edge.
            buttons.Controls.AddRange(new Control[] { btnCancel, btnImport, btnHelp });
            CancelButton = btnCancel;
            Controls.Add(table);
            Controls.Add(buttons);
            GuiConfig.Instance.ConfigureControls(this);
        }

        /// <summary>
        /// Puts a caption label and the control into the next free row, then increments RowCount.
        /// Both are added before the increment, so they share a row; on a fresh table the name row
        /// goes to row 0 and RowCount becomes 1.
        /// </summary>
        private T AddRow<T>(string caption, T control) where T : Control
        {
            table.Controls.Add(new Label { Text = caption, AutoSize = true, Anchor = AnchorStyles.Left }, 0, table.RowCount);
            table.Controls.Add(control, 1, table.RowCount);
            table.RowCount++;
            return control;
        }

        private static ComboBox NewCombo(System.Collections.IList items, int selected)
        {
            var combo = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 250 };
            foreach (var item in items)
            {
                combo.Items.Add(item);
            }
            // Clamps the preselection to the last item. With an empty list, Count - 1 is -1, which
            // leaves nothing selected; a selected index past the end picks the last item.
            combo.SelectedIndex = Math.Min(selected, combo.Items.Count - 1);
            return combo;
        }

        private void OnBrowse(object sender, EventArgs e)
        {
            // The file dialog starts on the name already typed in the file box.
            using (var dialog = new OpenFileDialog { FileName = txtFile.Text })
            {
                if (dialog.ShowDialog(this) == DialogResult.OK)
                {
                    txtFile.Text = dialog.FileName;
                }
            }
        }

        private void OnImport(object sender, EventArgs e)
        {
            ViewModel.Name = txtName.Text;
            ViewModel.Description = txtDescription.Text;
            ViewModel.FileName = txtFile.Text;
            // Indices go back to the model, not items; an index is -1 when nothing is selected.
            ViewModel.SelectedNoOfDay = cbDays.SelectedIndex;
            ViewModel.SelectedIntervall = cbIntervall.SelectedIndex;
            ViewModel.SelectedNumberFormat = cbNumberFormat.SelectedIndex;
            ViewModel.SelectedUnit = cbUnit.SelectedIndex;
            // The error list is read right after the command returns.
            ViewModel.OnStartImport.Execute(null);
            if (ViewModel.ImportErrorMessges.Count > 0)
            {
                MessageBox.Show(string.Join(Environment.NewLine, ViewModel.ImportErrorMessges));
                return;
            }
            // Close also ends the form when it is shown modelessly, where setting DialogResult
            // alone would not close it.
            DialogResult = DialogResult.OK;
            Close();
        }
    }
}
