using System.Drawing;
using System.Windows.Forms;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Grid base for the hand-edited MPP tracker rows: the column and cell helpers of
    /// <see cref="MpptGrid"/> under the names the MPP rows use.
    /// </summary>
    class InverterVSGrid : MpptGrid
    {
        public const int IconColumnWidth = 25;

        public InverterVSGrid(VerschaltungsListe verschaltungsListe, ModuleAreaList anlagenFelder)
            : base(verschaltungsListe, anlagenFelder)
        {
        }

        /// <summary>Text or image column of fixed width.</summary>
        protected DataGridViewColumn GridColumn(bool readOnly, int width, bool imageColumn)
        {
            return CreateColumnsDefault(readOnly, width, imageColumn);
        }

        protected DataGridViewColumn GridColumn(bool readOnly, int width)
        {
            return CreateColumnsDefault(readOnly, width, false);
        }

        /// <summary>Combo box column whose items come from list.</summary>
        protected DataGridViewColumn GridColumn(int width, int dropDownWidth, object list)
        {
            return CreateColumns(width, dropDownWidth, list);
        }

        /// <param name="alignment">0 = left, 1 = centre, otherwise right</param>
        protected void SetCellEx(DataGridViewCell cell, object value, object tag, int alignment)
        {
            SetCell(cell, value, tag, alignment);
        }

        protected void SetCellEx(DataGridViewCell cell, object value, int alignment)
        {
            SetCell(cell, value, alignment);
        }

        protected void SetCellEx(DataGridViewCell cell, object value, object tag)
        {
            SetCellTextModulList(cell, value, tag);
        }

        protected void SetCellEx(DataGridViewCell cell, object value)
        {
            SetCellTextUniversalModulList(cell, value);
        }

        /// <summary>Green tick, else orange tick, else red cross.</summary>
        protected Image Icon(bool green, bool orange)
        {
            return SetImageCell(green, orange);
        }
    }
}
