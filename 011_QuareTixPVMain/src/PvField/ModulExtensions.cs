/*
 * Extension methods that turn a module record's raw fields into doubles, derived sizes and label
 * texts. Values read through Convert come out as 0 or false when the field is null. Millimetre
 * dimensions and power values are divided by 1000 to get metres and kilowatts.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Common;
using QuareTix.PV.Contracts.Model;

namespace QuareTix.PV.Main.PvField {
    public static class ModulExtensions {
        /// <summary>
        /// Rounded to two decimals, e.g. 20 modules at 285 give 20 × 0.285 = 5.7.
        /// </summary>
        public static double CalcGeneratorleistung(this Products_PVModule aModul, int anzahl) {
            return (anzahl * aModul.NennleistungInKw()).Round(2);
        }

        public static double CalcGeneratorleistungUI(this Products_PVModule aModul, int anzahl) {
            // Computes the same quantity from MPP voltage times MPP current instead of the rated
            // power, and does not round it. For example, 20 × 31.5 V × 9.05 A / 1000 = 5.7015.
            return anzahl * aModul.SpannungImMpp() * aModul.StromImMpp() / 1000;
        }

        public static double ErhoehungU0(this Products_PVModule aModul) {
            return Convert.ToDouble(aModul.IncreaseU0); 
        }

        public static double Flaeche(this Products_PVModule aModul) {
            // Converts both millimetre sides to metres before multiplying, e.g. 1650 × 992 gives
            // 1.65 × 0.992 = 1.6368.
            return Convert.ToDouble(aModul.Height) / 1000 * Convert.ToDouble(aModul.Width) / 1000;
        }

        /// <summary>
        /// Label text built from the field metadata on the record's type, e.g.
        /// "&lt;description&gt;: 285 &lt;unit&gt;"; the type must carry AlsavexProduct3Attribute with a
        /// "SpecifiedOutputPower" entry or this call throws.
        /// </summary>
        public static string LeistungsText(this Products_PVModule aModul) {
            Type type = aModul.GetObject().GetType();
            QuareTix.PV.Contracts.AlsavexProduct3Attribute attribute = (QuareTix.PV.Contracts.AlsavexProduct3Attribute)Attribute.GetCustomAttribute(type, typeof(QuareTix.PV.Contracts.AlsavexProduct3Attribute));
            List<QuareTix.PV.Contracts.ProductFieldInfo> list = attribute.GetFieldInfo();
            IEnumerable<QuareTix.PV.Contracts.ProductFieldInfo> attributeValue = list.Where(a => a.FieldName.Equals("SpecifiedOutputPower"));
            // Only the first entry named "SpecifiedOutputPower" is used. The power is shown with
            // one decimal, while its description and unit come from the attribute.
            return attributeValue.ElementAt(0).FieldDescription + ": " + aModul.SpecifiedOutputPower.ToDouble().Round(1) + " " + attributeValue.ElementAt(0).FieldUnit;
        }

        public static double MaxSystemspannung(this Products_PVModule aModul) {
            return Convert.ToDouble(aModul.MaxSysVoltage);
        }

        public static bool NeedsTrafoWr(this Products_PVModule aModul) {
            // A null field converts to false here, so such a module is treated as not needing a
            // transformer inverter.
            return Convert.ToBoolean(aModul.OnlyTransformerInverter);
        }

        public static double NennleistungInKw(this Products_PVModule aModul) {
            // Divides by 1000, so 285 becomes 0.285. CalcGeneratorleistung builds on this value.
            return (aModul.SpecifiedOutputPower.Value) / 1000;
        }

        /// <summary>
        /// Gibt die Höhe in der Einheit von PVSOL zurück
        /// </summary>
        public static double HoeheInMetern(this Products_PVModule aModul) {
            return aModul.Height.Value / 1000;
        }

        /// <summary>
        /// Gibt die Breite in der Einehit von PVSOL zurück
        /// </summary>
        public static double BreiteInMetern(this Products_PVModule aModul) {
            return (aModul.Width.Value) / 1000;
        }

        public static double SpannungImMpp(this Products_PVModule aModul) {
            return Convert.ToDouble(aModul.MPP_Voltage);
        }

        public static double StromImMpp(this Products_PVModule aModul) {
            return Convert.ToDouble(aModul.MPP_Current);
        }

        public static string TypenText(this Products_PVModule aModul) {
            // Uses the same attribute lookup as LeistungsText but reads the "Name" entry. The call
            // throws if the attribute or that entry is missing.
            Type type = aModul.GetObject().GetType();
            QuareTix.PV.Contracts.AlsavexProduct3Attribute attribute = (QuareTix.PV.Contracts.AlsavexProduct3Attribute)Attribute.GetCustomAttribute(type, typeof(QuareTix.PV.Contracts.AlsavexProduct3Attribute));
            List<QuareTix.PV.Contracts.ProductFieldInfo> list = attribute.GetFieldInfo();
            IEnumerable<QuareTix.PV.Contracts.ProductFieldInfo> attributeValue = list.Where(a => a.FieldName.Equals("Name"));
            return attributeValue.ElementAt(0).FieldDescription + ": " + aModul.Name;
        }
    }
}
