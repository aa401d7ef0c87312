/*
 * Holds the charge-control settings of an off-grid battery as GUI-bound values and wraps a private
 * BatteryModel that supplies the rated voltage, the capacity read from its curve and the selected
 * battery type. Assigning BatterieDBParameter rebuilds that model from the chosen type.
 * SetStandardLoadValues fills charge times, voltages and cycle values from fixed sets chosen by
 * battery type and construction when the user asks for standard values. StoreZBatteryModelsParms
 * and RestoreZBatteryModelsParms write these settings as the user's default to an XML file beside
 * the user's default values and read them back by element name.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Calculation;
using QuareTix.Common;
using QuareTix.PV.Main.Battery;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.Cluster
{
    /// <summary>
    /// Diese Klasse enthält alle OffGrid spezifischen Parameter (damit man ein unabhängiges ViewModel hat)
    /// für die Batterieberechnung OHNE Wechselrichter
    /// </summary>
    public class BatterieModelOffGrid
    {
        #region Properties
  
        /// <summary>
        /// Maximale Entlademenge statt SOC (0-100%)
        /// Keine BenutzereingabeaBatterie
        /// </summary>
        public ValueForGui<bool> CalculateLadeMax { get; set; }


        /// <summary>
        /// Reads the current battery model's capacity curve at the x value 10, so the result
        /// follows whichever type was last assigned to BatterieDBParameter.
        /// </summary>
        public double Cnenn
        {
            get
            {
                return BatteryModel.CapacitySpline.GetY(10);
            }
        }
  
        /// <summary>
        /// Maximale Entlademenge statt SOC (0-100%)
        /// Keine BenutzereingabeaBatterie
        /// </summary>
        public ValueForGui<double> LadeMaxProzent { get; set; }
 
          /// <summary>
        /// Batterietyp ausgewählt durch Benutzereingabe
        /// </summary>
        public BatterieDb2Calc BatterieDBParameter
        {
            get
            {
                return BatteryModel.BatteryType;
            }
            set
            {
                // Replaces the whole model instead of changing it, so Cnenn, RatedVoltage and
                // SetCapacityCurrentCurve act on the model built from the last type assigned here.
                BatteryModel = new BatteryModel(value);
            }
        }

        public double RatedVoltage
        {
            get
            {
                return BatteryModel.BatteryVoltage;
            }
        }

        /// <summary>
        /// Forwards to the model held at the time of the call, so call it after BatterieDBParameter
        /// has been set.
        /// </summary>
        public void SetCapacityCurrentCurve(List<TupelViewModel<double, double>> CapacityCurrentCurve)
        {
            BatteryModel.SetCapacityCurrentCurve(CapacityCurrentCurve);
        }

        public ValueForGui<double> Lade1 { get; set; }

        public ValueForGui<double> Lade2 { get; set; }

        public ValueForGui<double> Lade3 { get; set; }

        /// <summary>
        /// Standard-Ladespannung 1
        /// </summary>
        public ValueForGui<double> ULade1 { get; set; }

        /// <summary>
        /// Standard-Ladespannung 2
        /// </summary>
        public ValueForGui<double> ULade2 { get; set; }

        /// <summary>
        /// Standard-Ladespannung 3
        /// </summary>
        public ValueForGui<double> ULade3 { get; set; }

        /// <summary>
        /// Standard-Ladespannung float
        /// </summary>
        public ValueForGui<double> ULadeFloat { get; set; }

        /// <summary>
        /// Do standard battery load rates come from battery dialog or from lead selection of the user
        /// </summary>
        public ValueForGui<bool> UseStandardLoadValues { get; set; }
   
        /// <summary>
        /// Return a string for the battery page
        /// If Standard Load Values are not to applied a empty string is returned
        /// else a string is returned listing the battery used for setting standard load values
        /// </summary>
        /// <param name="setBatterie"></param>
        /// <returns></returns>
        public static string SetStandardLoadValues(BatterieModelOffGrid setBatterie)
        {
            // With the flag off nothing is changed and the caller gets an empty string to show.
            if (!setBatterie.UseStandardLoadValues.Value) return string.Empty;

            // Two separate type checks follow, each against a different id, so at most one block
            // runs; a type matching neither leaves all charge values as they were but still
            // produces the text below.
            if (setBatterie.BatterieDBParameter.BatteryTypeId.Equals(new Guid("997fdbaf-eb2f-4881-ae72-8945d5c9084f")))
            {
                // Within this type the construction id picks between two value sets; any other
                // construction falls to the else branch.
                if (
                    setBatterie.BatterieDBParameter.ConstructionId.Equals(new Guid("638b3ba0-c3f1-4254-8cdc-2eb66a3fd875"))
                    || setBatterie.BatterieDBParameter.ConstructionId.Equals(new Guid("dbca7addf-c536-4f10-9e40-2c8c0fe73877")))
                {
                    // Lade and Zyklus values are written as plain numbers, while the voltages are
                    // given as a tenth of the written figure, e.g. 24.0 / 10 stores 2.4.
                    setBatterie.Lade1.Value = 7200;
                    setBatterie.Lade2.Value = 27000;
                    setBatterie.Lade3.Value = 54000;
                    setBatterie.ULade1.Value = 24.0 / 10;
                    setBatterie.ULade2.Value = 24.0 / 10;
                    setBatterie.ULade3.Value = 24.0 / 10;
                    setBatterie.ULadeFloat.Value = 2.25;
                    setBatterie.Zyklus2.Value = 14;
                    setBatterie.Zyklus3.Value = 180;
                }
                else
                {
                    setBatterie.Lade1.Value = 5400;
                    setBatterie.Lade2.Value = 27000;
                    setBatterie.Lade3.Value = 54000;
                    setBatterie.ULade1.Value = 25.5 / 10;
                    setBatterie.ULade2.Value = 25.0 / 10;
                    setBatterie.ULade3.Value = 25.0 / 10;
                    setBatterie.ULadeFloat.Value = 2.25;
                    setBatterie.Zyklus2.Value = 14;
                    setBatterie.Zyklus3.Value = 180;
                }
            }

            if (setBatterie.BatterieDBParameter.BatteryTypeId.Equals(new Guid("c35a14d9-30b3-4ded-aaea-b463635b1048")))
            {
                setBatterie.Lade1.Value = 18000;
                setBatterie.Lade2.Value = 37800;
                setBatterie.Lade3.Value = 54000;
                setBatterie.ULade1.Value = 16.5 / 10;
                setBatterie.ULade2.Value = 16.5 / 10;
                setBatterie.ULade3.Value = 16.5 / 10;
                // Unlike the first type's sets, the float voltage here is also divided by ten:
                // 15.5 / 10 stores 1.55.
                setBatterie.ULadeFloat.Value = 15.5 / 10;
                setBatterie.Zyklus2.Value = 14;
                setBatterie.Zyklus3.Value = 180;
            }

            // Builds the page text from text resource 5296 with the battery type and construction
            // names as its two format arguments.
            return string.Format(Language.Instance[5296],setBatterie.BatterieDBParameter.Batterietyp,setBatterie.BatterieDBParameter.Construction);      
        }

        public ValueForGui<double> Zyklus2 { get; set; }

        public ValueForGui<double> Zyklus3 { get; set; }
     
        /// <summary>
        /// Private, so other classes reach the model only through Cnenn, RatedVoltage,
        /// BatterieDBParameter and SetCapacityCurrentCurve.
        /// </summary>
        private BatteryModel BatteryModel { get; set; }

        #endregion

        public BatterieModelOffGrid()
        {
            BatterieService srv = new QuareTix.PV.Calculation.BatterieService();
            // Starts from the type returned by the service's NewBatterieDb2Calc, so a model exists
            // before any property reads it.
            BatteryModel = new QuareTix.PV.Main.Battery.BatteryModel(srv.NewBatterieDb2Calc());

            // Each GUI value comes from the factory keyed by its GUIValueIds entry; the store and
            // restore methods handle exactly the twelve created here.
            CalculateLadeMax = ValueForGUIFactory.GenerateValueForGUI<bool>(GUIValueIds.CalculateLadeMax);
            LadeMaxProzent = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.ILadeMaxProzent);
 
            UseStandardLoadValues = ValueForGUIFactory.GenerateValueForGUI<bool>(GUIValueIds.SUseStandardLoadValues);
            Lade1 = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.TLade1);
            Lade2 = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.TLade2);
            Lade3 = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.TLade3);

            ULade1 = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.ULade1);
            ULade2 = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.ULade2);
            ULade3 = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.ULade3);
            ULadeFloat = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.ULadeFloat);

            Zyklus2 = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Zyklus2);
            Zyklus3 = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Zyklus3);
        }

        /// <summary>
        /// The user's default charge control, kept next to the user's default values.
        /// </summary>
        private static string ChargeDefaultsPath
        {
            get
            {
                // GetDirectoryName drops the file name of the defaults path, so Laderegelung.xml
                // lands in the same folder.
                return System.IO.Path.Combine(System.IO.Path.GetDirectoryName(QuareTix.PV.Main.ProgramConfiguration.ConfigInfo.DefaultValuesUserPath), "Laderegelung.xml");
            }
        }

        private Dictionary<string, Func<object>> ChargeValuesToStore()
        {
            // Maps each XML element name to a getter, so values are read when the file is written,
            // not when the dictionary is built.
            return new Dictionary<string, Func<object>>
            {
                { "CalculateLadeMax", () => CalculateLadeMax.Value }, { "LadeMaxProzent", () => LadeMaxProzent.Value },
                { "UseStandardLoadValues", () => UseStandardLoadValues.Value },
                { "Lade1", () => Lade1.Value }, { "Lade2", () => Lade2.Value }, { "Lade3", () => Lade3.Value },
                { "ULade1", () => ULade1.Value }, { "ULade2", () => ULade2.Value }, { "ULade3", () => ULade3.Value },
                { "ULadeFloat", () => ULadeFloat.Value }, { "Zyklus2", () => Zyklus2.Value }, { "Zyklus3", () => Zyklus3.Value }
            };
        }

        /// <summary>
        /// Stores the charge control values of this battery as the user's default.
        /// </summary>
        public void StoreZBatteryModelsParms()
        {
            // Writes one child element per entry, its text formatted with the invariant culture so
            // a decimal point is kept on systems that use a comma; booleans become True or False.
            var root = new System.Xml.Linq.XElement("Laderegelung",
                ChargeValuesToStore().Select(kv => new System.Xml.Linq.XElement(kv.Key,
                    Convert.ToString(kv.Value(), System.Globalization.CultureInfo.InvariantCulture))));
            // Overwrites any earlier defaults file at that path.
            root.Save(ChargeDefaultsPath);
        }

        /// <summary>
        /// Loads the user's default charge control into this battery; values never stored keep
        /// their current value.
        /// </summary>
        public void RestoreZBatteryModelsParms()
        {
            // Without a stored file all values stay unchanged.
            if (!System.IO.File.Exists(ChargeDefaultsPath)) return;
            var root = System.Xml.Linq.XElement.Load(ChargeDefaultsPath);
            // Returns null for a missing element, which the checks below use to skip that value.
            Func<string, string> read = name => root.Element(name) == null ? null : root.Element(name).Value;
            var inv = System.Globalization.CultureInfo.InvariantCulture;
            // The two booleans are handled outside the numeric loop because they are parsed with
            // Convert.ToBoolean.
            if (read("CalculateLadeMax") != null) CalculateLadeMax.Value = Convert.ToBoolean(read("CalculateLadeMax"));
            if (read("UseStandardLoadValues") != null) UseStandardLoadValues.Value = Convert.ToBoolean(read("UseStandardLoadValues"));
            foreach (var value in new[] {
                new KeyValuePair<string, ValueForGui<double>>("LadeMaxProzent", LadeMaxProzent),
                new KeyValuePair<string, ValueForGui<double>>("Lade1", Lade1), new KeyValuePair<string, ValueForGui<double>>("Lade2", Lade2),
                new KeyValuePair<string, ValueForGui<double>>("Lade3", Lade3), new KeyValuePair<string, ValueForGui<double>>("ULade1", ULade1),
                new KeyValuePair<string, ValueForGui<double>>("ULade2", ULade2), new KeyValuePair<string, ValueForGui<double>>("ULade3", ULade3),
                new KeyValuePair<string, ValueForGui<double>>("ULadeFloat", ULadeFloat), new KeyValuePair<string, ValueForGui<double>>("Zyklus2", Zyklus2),
                new KeyValuePair<string, ValueForGui<double>>("Zyklus3", Zyklus3) })
            {
                // Parsed with the invariant culture to match how StoreZBatteryModelsParms wrote
                // it; the text 2.4 restores ULade1 as 2.4 whatever the local decimal separator.
                if (read(value.Key) != null) value.Value.Value = Convert.ToDouble(read(value.Key), inv);
            }
        }
    }
}
