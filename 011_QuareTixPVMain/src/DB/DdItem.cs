using System;

namespace QuareTix.PV.Main.DB
{
    /// <summary>
    /// Entry of a drop-down list (company or inverter): its database id and shown name, used as
    /// ValueMember "Id" and DisplayMember "Name" of the combo cells.
    /// </summary>
    public class DdItem
    {
        public Guid Id { get; set; }

        public string Name { get; set; }

        public override string ToString()
        {
            return Name;
        }
    }
}
