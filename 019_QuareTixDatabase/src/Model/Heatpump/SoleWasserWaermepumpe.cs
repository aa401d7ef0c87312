/*
 * Marks a Waermepumpe as the brine-to-water kind by fixing WaermepumpenTyp to SoleWasserWP; the
 * property has no setter.
 */
using System;
using System.Runtime.InteropServices;
using System.Xml.Serialization;

namespace QuareTix.Database.Model.Heatpump
{
    /// <summary>
    /// Brine-to-water heat pump (table Heatpump_SoleWasserWaermepumpen).
    /// </summary>
    [Serializable, ComVisible(true)]
    public class SoleWasserWaermepumpe : Waermepumpe
    {
        [XmlIgnore]
        public override WaermepumpenTyp WaermepumpenTyp
        {
            get { return WaermepumpenTyp.SoleWasserWP; }
        }
    }
}
