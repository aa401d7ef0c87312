/*
 * Adds a Name, which ToString returns, that is read from a PVCellTypNames lookup keyed by ID but
 * written to CellType.
 */
using System.Data.Objects.DataClasses;
using System.Runtime.CompilerServices;
using System.Xml.Serialization;

namespace QuareTix.PV.Contracts.Model
{
    public partial class PV_CellType : ICellType
    {
        public override string ToString()
        {
            return Name;
        }


        public string Name
        {
            get
            {
                PVCellTypNames names = new PVCellTypNames();
                return names[this.ID];
            }
            set
            {
                // The getter never reads CellType, so reading Name back may not return the value
                // set here.
                this.CellType = value;
            }
        }
    }
}
