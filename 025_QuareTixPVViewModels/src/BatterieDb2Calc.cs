/*
 * Holds one battery record as a mutable object whose constructor fills in a complete default
 * entry. Static Guid properties provide fixed identifiers for construction, grid, type and
 * application. The constructor assigns the type, grid and construction Guids to the matching
 * instance properties. RatedVoltageCalculated is the only derived member and reads RatedVoltage
 * and NumberOfCellsSerie each time it is accessed.
 */
namespace QuareTix.PV.ViewModels
{
    using System;
    using System.Collections.Generic;

    using QuareTix.Common;

    public class BatterieDb2Calc
    {
        /// <summary>
        /// Each access parses the literal again and returns a new Guid. Compare these values with
        /// == or Equals, which compare by value.
        /// </summary>
        public static Guid ConstructionIdGeschlossen { get { return new Guid("{63473954-F956-4AE1-AF09-11E8F30DE9F1}"); } }

        public static Guid ConstructionIdVerschlossenGel { get { return new Guid("{B8ED3A5C-5251-48BD-A5A4-061B50AB60F0}"); } }

        public static Guid ConstructionIdVerschlossenAgm { get { return new Guid("{A0C4A5C2-E410-46e2-9AE3-4BC0E3183AA9}"); } }

        public static Guid GridIdPanzer { get { return new Guid("{0C619B83-3A7B-47B6-90DD-2C56693F7ED0}"); } }

        public static Guid GridIdGitter { get { return new Guid("{32D5651B-53A6-46FC-A6BC-6F4401856259}"); } }

        public static Guid TypeIdBlei { get { return new Guid("{D49B913F-D343-4E61-9333-AD45A82E1F5A}"); } }
        
        /// <summary>
        /// No instance property takes an application Guid. The record only carries the Anwendung
        /// string, so these identifiers are not assigned anywhere in this class.
        /// </summary>
        public static Guid ApplicationIdSolar { get { return new Guid("{854622D0-713A-4914-A275-DD66D1E819D7}"); } }

        public static Guid ApplicationIdAuto { get { return new Guid("{52C0122C-4020-4de0-A80E-7791039C3DF4}"); } }

        public static Guid ApplicationIdNotstrom { get { return new Guid("{A8235723-2FD7-4d84-9DB9-F06A64F05FF2}"); } }

        /// <summary>
        /// Produces a usable default of one cell in series with 2.0 V, 0.93 charge and discharge
        /// efficiency and 3700 life cycles. Callers can overwrite every value afterwards.
        /// </summary>
        public BatterieDb2Calc()
        {
            ID = DBQuareTixDefaults.Bat;
            Units = new List<TupelViewModel<string, string>>();
            Name = "New";
            CompanyName = "CompanyX";
            BatteryTypeId = TypeIdBlei;
            GridId = GridIdPanzer;
            ConstructionId = ConstructionIdVerschlossenGel;
            ChargeEfficiency = 0.93;
            DischargeEfficiency = 0.93;
            Selfdischarge = 0.03;
            RatedVoltage = 2.0;
            InternalResistance = 0.001;
            LifeCycles = 3700.0;
            NumberOfCellsSerie = 1.0;
            Width = 0.21;
            Height = 0.71;
            Length = 0.38;
            Weight = 65;
            // Six pairs are added in ascending order of Value1, from 0.1667 to 100, and Value2
            // rises with them, from 171 to 1070. Code that interpolates over this list depends on
            // that ordering.
            CapacityCurrentCurve1 = new List<TupelViewModel<double, double>>();
            CapacityCurrentCurve1.Add(new TupelViewModel<double, double> { Value1 = 0.16666666667, Value2 = 171 });
            CapacityCurrentCurve1.Add(new TupelViewModel<double, double> { Value1 = 0.5, Value2 = 361 });
            CapacityCurrentCurve1.Add(new TupelViewModel<double, double> { Value1 = 1.0, Value2 = 497 });
            CapacityCurrentCurve1.Add(new TupelViewModel<double, double> { Value1 = 5.0, Value2 = 760 });
            CapacityCurrentCurve1.Add(new TupelViewModel<double, double> { Value1 = 10.0, Value2 = 860 });
            CapacityCurrentCurve1.Add(new TupelViewModel<double, double> { Value1 = 100, Value2 = 1070 });
        }

        /// <summary>
        /// Starts as DBQuareTixDefaults.Bat for every new instance, so entries built with the
        /// constructor share one ID until it is reassigned.
        /// </summary>
        public Guid ID { get; set; }

        public bool IsUserdefined { get; set; }

        public string Name { get; set; }

        public string CompanyName { get; set; }

        public Guid CompanyId { get; set; }

        public Guid ConstructionId { get; set; }

        public Guid GridId { get; set; }

        public double ChargeEfficiency { get; set; }

        public List<TupelViewModel<double, double>> CapacityCurrentCurve1 { get; set; }

        public double DischargeEfficiency { get; set; }

        public double Selfdischarge { get; set; }

        public double RatedVoltage { get; set; }

        /// <summary>
        /// Not stored, so it follows later changes to either factor. With the defaults it gives 2.0
        /// * 1.0 = 2.0; with NumberOfCellsSerie set to 6 it gives 12.0.
        /// </summary>
        public double RatedVoltageCalculated
        {
            get { return this.RatedVoltage * this.NumberOfCellsSerie; }
        }

        public double InternalResistance { get; set; }

        public double LifeCycles { get; set; }

        public double Length { get; set; }

        public double Width { get; set; }

        public double Height { get; set; }

        public double Weight { get; set; }

        public double NumberOfCellsSerie { get; set; }

        public Guid BatteryTypeId { get; set; }

        public bool Discontinued { get; set; }

        /// <summary>
        /// The constructor does not set these four description strings, so they stay null until
        /// assigned.
        /// </summary>
        public string Anwendung { get; set; }

        public string Batterietyp { get; set; }

        public string Construction { get; set; }

        public string Gitterbauart { get; set; }

        public List<TupelViewModel<string, string>> Units { get; set; }
    }
}
