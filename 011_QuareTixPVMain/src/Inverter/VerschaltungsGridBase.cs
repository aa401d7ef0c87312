using System;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Grid base for the inverter header rows of the wiring table. A row is StatusColumnWidth +
    /// TotalWidth + EndColumnWidth wide; the spacer column takes up what the others leave.
    /// </summary>
    class VerschaltungsGridBase : MpptGrid
    {
        public const int StatusColumnWidth = 25;
        public const int EndColumnWidth = 30;
        public const int TotalWidth = 480;
        private const int MinimumColumnWidth = 5;

        public VerschaltungsGridBase(VerschaltungsListe liste, ModuleAreaList areas)
            : base(liste, areas)
        {
        }

        /// <summary>All module areas of the project.</summary>
        protected ModuleAreaList ModuleAreas
        {
            get { return moduleAeraList; }
        }

        /// <summary>A width below the grid's minimum column width (a spacer sized later) gets that minimum.</summary>
        protected DataGridViewColumn CreateColumn(bool readOnly, int width, bool imageColumn)
        {
            return CreateColumnsDefault(readOnly, Math.Max(width, MinimumColumnWidth), imageColumn);
        }

        protected DataGridViewColumn CreateComboColumn(int width, int dropDownWidth, object list)
        {
            return CreateColumns(width, dropDownWidth, list);
        }

        protected void SetComboCell(DataGridViewCell cell, object value)
        {
            cell.Value = value;
        }

        protected void SetImageCell(DataGridViewCell cell, Image image, object tag, int alignment)
        {
            SetCell(cell, image, tag, alignment);
        }

        /// <summary>Editable cell: the tag marks it for the rounded edit frame.</summary>
        protected void SetEditCell(DataGridViewCell cell, object value, object tag)
        {
            cell.ReadOnly = false;
            SetCellTextModulList(cell, value, tag);
        }

        protected Image GetStatusImage(bool green, bool orange)
        {
            return SetImageCell(green, orange);
        }
    }
}
