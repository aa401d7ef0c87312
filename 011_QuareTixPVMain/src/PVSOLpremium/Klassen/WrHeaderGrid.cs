/*
 * Builds and runs a one-row DataGridView header for a single WrObj inside a PvSystem. LoadWr must
 * run first: it stores the object, system and container, works out the column layout into a
 * ColumnIndices kept in the grid's Tag, adds the columns, fills the row and attaches the handlers.
 * The handlers read that Tag, plus the row's WrObj and WrRowStyle tags, through GridKonfig to map
 * a changed or clicked cell to an action. Company, inverter and Haeufigkeit edits and the edit,
 * duplicate and delete buttons go to the row style or the system, then are reported to the
 * container.
 */
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.ProgramConfiguration;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace PVSOLpremium.Klassen
{
    class WrHeaderGrid : VerschaltungsGridBase
    {
        /// <summary>
        /// True while LoadWr builds the grid, so both CellValueChanged handlers ignore the value
        /// changes that setup itself causes.
        /// </summary>
        bool isLoading;
        WrObj wr;
        PvSystem pvSystem;
        ModuleAreaList moduleAreas;
        IVerschaltungsContainer container;
        ValidationWr validation;

        public WrHeaderGrid(VerschaltungsListe liste, ModuleAreaList areas)
            : base(liste, areas)
        {
        }

        /// <summary>
        /// Maps each logical column to its position, with -1 for a column that is not shown. For a
        /// non-IsAnlagenWr object in a system of 2 the layout is Status 0, Haeufigkeit 1, Unit 2,
        /// Company 3, Info 4, Inverter 5, Edit 7, Duplicate 8, Delete 9. For an IsAnlagenWr object
        /// it is Status 0, Company 1, Info 2, Inverter 3, Edit 5, with the rest -1.
        /// </summary>
        private ColumnIndices CreateColumnIndices(PvSystem system)
        {
            ColumnIndices indices = new ColumnIndices();
            indices.Status = 0;
            indices.Haeufigkeit = wr.IsAnlagenWr ? -1 : 1;
            indices.Unit = wr.IsAnlagenWr ? -1 : 2;
            indices.Company = wr.IsAnlagenWr ? (indices.Status + 1) : (indices.Unit + 1);
            indices.Info = indices.Company + 1;
            // Company + 3 is skipped on purpose, because that is the filler column whose width
            // LoadWr stretches.
            indices.Inverter = indices.Company + 2;
            indices.Edit = indices.Company + 4;

            // Duplicate is offered only while the system holds fewer than 3 entries. Delete is
            // offered only while more than one remains, so the last entry can't be removed here.
            bool canDuplicate = !wr.IsAnlagenWr && system.Count < 3;
            bool canDelete = !wr.IsAnlagenWr && system.Count > 1;

            indices.Duplicate = canDuplicate ? (indices.Company + 5) : -1;
            // With a count of 1, Duplicate is Company + 5 and Delete is -1. With a count of 3,
            // Duplicate is -1 and Delete moves down to Company + 5.
            indices.Delete = canDelete
                ? (canDuplicate
                    ? (indices.Company + 6)
                    : (indices.Company + 5))
                : -1;

            return indices;
        }

        private void OnCellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (isLoading) return;

            GridKonfig konfig = new GridKonfig(sender, e);
            ColumnIndices indices = konfig.GridTag<ColumnIndices>();

            // The wait cursor covers the database and container work below. It is reset at the end
            // of the method.
            if ((e.ColumnIndex == indices.Inverter) || (e.ColumnIndex == indices.Company))
            {
                this.Cursor = ColorsPV.Instance.GardazoWaitCursor;
            }

            if (e.ColumnIndex == indices.Inverter)
            {
                // An empty inverter value returns early, so no inverter is loaded for it.
                if (konfig.Value == "")
                {
                    return;
                }

                DatabaseWrapper db
                    = new DatabaseWrapper();

                QuareTix.PV.Contracts.Model.Products_PVInvGridConn inverter
                    = db.LoadInverter(new Guid(konfig.Value));

                // The chosen inverter is applied through the row's WrRowStyle. The container then
                // rebuilds its table and is told that the wiring changed.
                konfig.RowStyleTag<WrRowStyle>().ChangeInverter(inverter);

                container.LoadTable();

                container.ChangedVerschaltung();
            }

            // Changing the company swaps the inverter combo's list for that company's names.
            // AddCompany runs first so that NameListForCompany has an entry for companyId.
            if (e.ColumnIndex == indices.Company)
            {
                DataGridViewComboBoxCell inverterCell
                    = konfig.Row.Cells[indices.Inverter]
                        as DataGridViewComboBoxCell;

                Guid companyId = new Guid(konfig.Value);
                container.AddCompany(
                    companyId,
                    moduleAreas);

                inverterCell.DataSource = container.NameListForCompany[companyId];
                if (container.NameListForCompany[companyId].Count != 0)
                {
                    inverterCell.Value = container.NameListForCompany[companyId][0].Id;
                }
                else
                {
                    inverterCell.Value = null;
                }
            }

            this.Cursor = Cursors.Default;
        }

        private void OnCellMouseClick(object sender,
            DataGridViewCellMouseEventArgs e)
        {
            GridKonfig konfig = new GridKonfig(
                sender, e.ColumnIndex, e.RowIndex);
            ColumnIndices indices = konfig.GridTag<ColumnIndices>();

            int column = e.ColumnIndex;
            WrObj wrObj = konfig.RowTag<WrObj>();
            WrRowStyle rowStyle = konfig.RowStyleTag<WrRowStyle>();

            // Each icon column acts on click. A column index of -1 marks an icon that LoadWr did
            // not set for this row.
            if (column == indices.Info)
            {
                wrObj.GetDescription();
            }

            if (column == indices.Edit)
            {
                bool selected
                    = false;

                // The current inverter's Id is passed to the database view, along with a filter
                // built from the connected module areas. The first returned item is taken as the
                // new inverter.
                List<Guid> ids
                    = new List<Guid>()
                    {
                        wrObj.Inverter.Id
                    };

                PVDBViewLoader loader = new PVDBViewLoader();

                QuareTix.PV.Contracts.Model.Products_PVInvGridConn newInverter
                    = loader.LoadInvGridView(
                        true, ids, ref selected,
                        new DatabaseWrapper()
                            .GetFilter(moduleAreas))
                            .First()
                            as QuareTix.PV.Contracts.Model.Products_PVInvGridConn;

                // CompanyList is cleared whether or not the user confirmed. The early return below
                // then skips applying the inverter and reloading the table.
                container.CompanyList = null;

                if (!selected) return;

                rowStyle.ChangeInverter(newInverter);
            }

            if (column == indices.Duplicate)
            {
                rowStyle.DuplicateIn(pvSystem);
            }

            if (column == indices.Delete)
            {
                pvSystem.Remove(wrObj);
            }

            // Edit, Duplicate and Delete all change the system's contents, so the container
            // rebuilds its table and is notified. Info does not change anything.
            if (column == indices.Delete ||
                column == indices.Duplicate ||
                column == indices.Edit)
            {
                container.LoadTable();
                container.ChangedVerschaltung();
            }
        }

        private void OnHaeufigkeitChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (isLoading) return;

            GridKonfig konfig = new GridKonfig(
                sender, e.ColumnIndex, e.RowIndex);

            if (e.ColumnIndex != konfig.GridTag<ColumnIndices>().Haeufigkeit)
            {
                return;
            }

            // If WrRowStyle rejects the typed text, the cell is reset to the Haeufigkeit stored on
            // the cell's WrObj tag. A valid value notifies the container and reruns its check.
            if (!konfig.RowStyleTag<WrRowStyle>()
                .TrySetHaeufigkeit(konfig.Value))
            {
                konfig.Cell.Value
                    = konfig.CellTag<WrObj>().Haeufigkeit;
            }
            else
            {
                container.ChangedVerschaltung();
                container.LoadPruefung();
            }
        }

        /// <summary>
        /// Redraws only the status icon in row 0, column 0 from the current validation. It needs
        /// LoadWr to have created the validation first.
        /// </summary>
        public void UpdateStatus()
        {
            Rows[0].Cells[0].Value = GetStatusImage(
                validation.IsWrGreen(), validation.IsWrOrange());
        }

        public void LoadWr(WrObj wrObj, PvSystem system,
            IVerschaltungsContainer verschaltungsContainer)
        {
            wr = wrObj;
            pvSystem = system;
            container = verschaltungsContainer;

            // The module areas connected to this object feed both the validation and the inverter
            // filters used by AddCompany and the edit dialog.
            moduleAreas = ModuleAreas
                .AreaList(wr.ConnectedModulAreaIDs);

            validation = new ValidationWr(wrObj, moduleAreas);

            isLoading = true;

            ColumnIndices indices = CreateColumnIndices(system);

            // The handlers read this ColumnIndices back through GridKonfig.GridTag, so it must be
            // stored before any cell can raise events.
            this.Tag = indices;

            this.CellValueChanged += OnCellValueChanged;
            this.CellMouseClick += OnCellMouseClick;
            this.CellValueChanged += OnHaeufigkeitChanged;

            // Columns are added in the same order as the positions CreateColumnIndices assigned.
            // The Haeufigkeit and unit pair is added only when the object has those columns.
            Columns.Add(CreateColumn(true,
                VerschaltungsGridBase.StatusColumnWidth, true));

            if (indices.Haeufigkeit != -1)
            {
                DataGridViewColumn column = CreateColumn(false, 30, false);
                column.AutoSizeMode
                    = DataGridViewAutoSizeColumnMode.AllCells;

                Columns.Add(column);
                Columns.Add(CreateColumn(true, 14, false));
            }

            // The inverter's own company is added to the shared CompanyList if it is missing, so
            // the company combo can display the current value.
            if (!container.CompanyList.Any(item
                => item.Id == wr.Inverter.DbInverter.Company.ID))
            {
                container.CompanyList.Add(
                    new DdItem
                    {
                        Id = wr.Inverter.DbInverter.Company.ID,
                        Name = wr.Inverter.DbInverter.Company.Name,
                    });
            }

            DataGridViewColumn comboColumn
                = CreateComboColumn(150, 200, container.CompanyList);

            DataGridViewComboBoxCell comboCell
                = comboColumn.CellTemplate as DataGridViewComboBoxCell;

            comboCell.DisplayMember = "Name";
            comboCell.ValueMember = "Id";

            Columns.Add(comboColumn);
            Columns.Add(CreateColumn(true, 30, true));

            Guid companyId
                = wr.Inverter.DbInverter.Company.ID;

            container.AddCompany(
                    wr.Inverter.DbInverter.Company.ID,
                    moduleAreas);

            List<DdItem> inverterNames
                = container.NameListForCompany[companyId];

            // Likewise, the current database inverter is appended to its company's name list so
            // the combo has an entry for it.
            if (!inverterNames.Any(item
                => item.Id == wr.Inverter.DbInverter.ID))
            {
                inverterNames.Add(new DdItem()
                {
                    Id = wr.Inverter.DbInverter.ID,
                    Name = wr.Inverter.DbInverter.Name,
                });
            }

            comboColumn = CreateComboColumn(150, 200, inverterNames);
            // A cell with no value shows the RS_KeinEintrag text in angle brackets instead of a
            // blank.
            comboColumn.DefaultCellStyle.NullValue = "<" +
                QuareTix.PV.Main.Properties.Resources.RS_KeinEintrag + ">";
            Columns.Add(comboColumn);

            comboCell = comboColumn.CellTemplate as DataGridViewComboBoxCell;
            comboCell.DisplayMember = "Name";
            comboCell.ValueMember = "Id";

            // This width-0 column sits at Inverter + 1 and is resized at the end of LoadWr. The
            // next three columns are the Edit position and the two positions after it.
            Columns.Add(CreateColumn(true, 0, false));
            Columns.Add(CreateColumn(true, 30, true));
            Columns.Add(CreateColumn(true, 30, true));
            Columns.Add(CreateColumn(true, 30, true));

            Rows.Clear();
            // The header always has exactly one row. UpdateStatus and the handlers rely on that
            // row.
            RowCount = 1;

            DataGridViewRow row = Rows[0];

            // The row's Tag holds the WrObj, and its style Tag holds the WrRowStyle. The handlers
            // retrieve them with RowTag and RowStyleTag.
            row.Tag = wr;
            row.DefaultCellStyle.BackColor
                = Color.FromArgb(243, 248, 252);
            row.DefaultCellStyle.ForeColor
                = Color.FromArgb(41, 105, 163);
            row.DefaultCellStyle.Font
                = QuareTix.Common.Forms.GuiConfig.Instance.AlsavexFont;
            // Selection colours equal the normal colours, so selecting the row does not change how
            // it looks.
            row.DefaultCellStyle.SelectionForeColor
                = row.DefaultCellStyle.ForeColor;
            row.DefaultCellStyle.SelectionBackColor
                = row.DefaultCellStyle.BackColor;
            row.DefaultCellStyle.Tag
                = new WrRowStyle(wr);

            SetImageCell(
                row.Cells[indices.Status],
                    GetStatusImage(validation.IsWrGreen(),
                    validation.IsWrOrange()), wr.WrGuid, 1);
            row.Cells[indices.Status].ToolTipText
                = QuareTix.PV.Main.Properties.Resources.RS_Anlage_prüfen;

            if (indices.Haeufigkeit != -1)
            {
                SetEditCell(
                    row.Cells[indices.Haeufigkeit],
                    wr.Haeufigkeit, wr);

                SetCell(
                    row.Cells[indices.Unit],
                    "%", 1);
            }

            SetComboCell(
                row.Cells[indices.Company],
                wr.Inverter.DbInverter.Company.ID);

            SetCell(
                row.Cells[indices.Info],
                QuareTix.PV.Main.Images.meldungen_info, 2);
            row.Cells[indices.Info].ToolTipText
                = QuareTix.PV.Main.Properties.Resources.RS_Wechselrichter_anzeigen;

            // The inverter combo is preset only when its list holds wr.Inverter.Id. Otherwise it
            // keeps the NullValue text.
            if (inverterNames.Any(item
                => item.Id == wr.Inverter.Id))
            {
                SetComboCell(
                    row.Cells[indices.Inverter],
                    wr.Inverter.Id);
            }

            SetCell(
                row.Cells[indices.Edit],
                QuareTix.PV.Main.Images.bearbeiten, 0);
            row.Cells[indices.Edit].ToolTipText
                = QuareTix.PV.Main.Properties.Resources.RS_Wechselrichter_auswählen;

            if (indices.Duplicate != -1)
            {
                SetCell(
                    row.Cells[indices.Duplicate],
                    QuareTix.PV.Main.Images.kopieren, 0);
                row.Cells[indices.Duplicate].ToolTipText
                    = QuareTix.PV.Main.Properties.Resources.RS_Wechselrichter_duplizieren;
            }

            if (indices.Delete != -1)
            {
                SetCell(
                    row.Cells[indices.Delete],
                    QuareTix.PV.Main.Images.loeschen, 0);
                row.Cells[indices.Delete].ToolTipText
                    = QuareTix.PV.Main.Properties.Resources.RS_Wechselrichter_loeschen;
            }

            // The filler column absorbs whatever width is left. It is set so that the other
            // columns, not counting StatusColumnWidth and EndColumnWidth, plus the filler add up
            // to TotalWidth. For example, if TotalWidth is 600 and the counted columns total 450,
            // the filler becomes 150.
            int otherWidth
            = Columns.Cast<DataGridViewColumn>().Sum(a => a.Width)
                - VerschaltungsGridBase.StatusColumnWidth
                - VerschaltungsGridBase.EndColumnWidth
                - Columns[indices.Inverter + 1].Width;

            Columns[indices.Inverter + 1].Width
                = VerschaltungsGridBase.TotalWidth - otherWidth;

            // The height fits the single row. isLoading is cleared last, so user edits reach the
            // handlers from here on.
            this.Height = 22;
            isLoading = false;
        }

        /// <summary>
        /// Column positions for one header grid, where -1 means the column is absent. The grid's
        /// Tag holds one instance.
        /// </summary>
        public class ColumnIndices
        {
            public int Status;
            public int Haeufigkeit;
            public int Unit;
            public int Company;
            public int Info;
            public int Inverter;
            public int Edit;
            public int Duplicate;
            public int Delete;
        }
    }
}
