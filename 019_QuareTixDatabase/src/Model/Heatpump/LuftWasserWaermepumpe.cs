/*
 * Extends the heat pump model with two nullable fan fields and fixes its type to LuftWasserWP.
 * Equality and hashing start from Waermepumpe and then fold in the two fan fields, so two
 * instances match only when every base field and both fan fields agree.
 */
using System;
using System.Runtime.InteropServices;
using System.Xml.Serialization;

namespace QuareTix.Database.Model.Heatpump
{
    [Serializable, ComVisible(true)]
    public class LuftWasserWaermepumpe : Waermepumpe, IEquatable<LuftWasserWaermepumpe>
    {
        /// <summary>
        /// Gets or sets bool VentilatorEingebaut
        /// </summary>
        public virtual bool? VentilatorEingebaut { get; set; }

        /// <summary>
        /// Gets or sets double VentilatorElLeistung
        /// </summary>
        public virtual double? VentilatorElLeistung { get; set; }

        /// <summary>
        /// Computed from the class rather than stored, so it is kept out of XML.
        /// </summary>
        [XmlIgnore]
        public override WaermepumpenTyp WaermepumpenTyp
        {
            get { return WaermepumpenTyp.LuftWasserWP; }
        }

        public virtual bool Equals(LuftWasserWaermepumpe other)
        {
            if (ReferenceEquals(null, other)) return false;
            if (ReferenceEquals(this, other)) return true;
            return base.Equals(other) && other.VentilatorEingebaut.Equals(VentilatorEingebaut) && other.VentilatorElLeistung.Equals(VentilatorElLeistung);
        }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            // An object that is not a LuftWasserWaermepumpe becomes null through the as cast and
            // so compares unequal.
            return Equals(obj as LuftWasserWaermepumpe);
        }

        public override int GetHashCode()
        {
            unchecked
            {
                int result = base.GetHashCode();
                result = (result * 397) ^ VentilatorEingebaut.GetHashCode();
                result = (result * 397) ^ VentilatorElLeistung.GetHashCode();
                return result;
            }
        }
    }
}
