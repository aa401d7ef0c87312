/*
 * Holds the settings of a consumption import dialog: a day count, a sampling interval, a number
 * format and a unit, each picked by index from lists filled in the constructor, plus file name,
 * total and collected error messages. NoOfValues and UnitFactor derive the expected number of
 * readings and a scale factor from those indices, and the two command properties are left for
 * callers to assign.
 */
namespace QuareTix.PV.ViewModels
{
    #region using

    using System;
    using System.Windows;
    using System.Windows.Input;
    using System.Collections.Generic;
    using QuareTix.Common;

    using System.Globalization;
    #endregion
    public class ConsumptionImportViewModel 
    {
        public Guid Id;
        public string Name { get; set; }
        public string Description;
        public List<string> ImportErrorMessges;
        
        public List<int> NoOfDays { get; set; }
        public int SelectedNoOfDay { get; set; }
        
        public List<int> Intervalls { get; set; }
        public int SelectedIntervall { get; set; }
        /// <summary>
        /// Both Selected values are indices into their lists, not the day or minute values
        /// themselves, so an index outside the list throws. With the defaults, 365 days at 1 minute
        /// give 365*24*60/1 = 525600 values; at 15 minutes 35040; the 60-minute branch gives
        /// days*24, 8760 for 365 days.
        /// </summary>
        public int NoOfValues {
            get
            {
                return (Intervalls[SelectedIntervall] == 60 ? (NoOfDays[SelectedNoOfDay] * 24) : NoOfDays[SelectedNoOfDay] * 24 * 60 / Intervalls[SelectedIntervall]);
            }
        }

        public double TotalConsumption { get; set; }

        public DateTime UpdatedAt { get; set; }

        public string FileName { get; set; }

        public List<string> NumberFormats { get; set; }
        public int SelectedNumberFormat;

        public List<string> Units { get; set; }

        public int SelectedUnit { get; set; }

        /// <summary>
        /// Looks only at the index into Units: indices 0 and 2 return 1000, every other index
        /// returns 1.
        /// </summary>
        public int UnitFactor
        {
            get
            {
                if (SelectedUnit == 0 || SelectedUnit == 2) { return 1000; }
                else return 1;
            }
        
        }
        public ICommand OnHelp { get; set; }
        public ICommand OnStartImport { get; set; }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
public ConsumptionImportViewModel()
        {
            Id = Guid.NewGuid();
            Description = string.Empty;
            ImportErrorMessges = new List<string>();
            Name = string.Empty;
            Description = string.Empty;
            string sep;
            string sepThousand;
            NoOfDays = new List<int>();
            NoOfDays.Add(365);
            NoOfDays.Add(366);
            Intervalls = new List<int>();
            Intervalls.Add(1);
            Intervalls.Add(5);
            Intervalls.Add(10);
            Intervalls.Add(15);
            Intervalls.Add(30);
            Intervalls.Add(60);
            SelectedIntervall = 0;
            SelectedNoOfDay = 0;
            UpdatedAt = DateTime.Now;

            // Separators come from the culture current at construction, so the second and third
            // samples show that culture's decimal and group marks while the first always uses a
            // dot.
            sep = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator;
            sepThousand = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator;

            NumberFormats = new List<string>();
            NumberFormats.Add("1234999.234");
            NumberFormats.Add(String.Format("1234999{0}234", sep));
            NumberFormats.Add(String.Format("1{0}234999{1}234", sepThousand, sep));
            // Index 1 preselects the sample written with the culture's decimal separator.
            SelectedNumberFormat = 1;

            Units = new List<string>();
            Units.Add("kWh");
            Units.Add("kWh/h");
            Units.Add("Wh");
            Units.Add("Wh/h");
            SelectedUnit = 0;
        }
    }

}
