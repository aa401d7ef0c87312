/*
 * Holds one PV module record as a flat set of public auto-properties with no logic, validation or
 * derived values, so each field is read and written independently.
 */
namespace QuareTix.PV.DB.Version20 {
    using System;

    public class Pvsol20PvModul {
        /// <summary>
        /// Guid properties such as Id and HerstellerId start as Guid.Empty until assigned, because
        /// nothing here generates them.
        /// </summary>
        public Guid Id { get; set; }
        public int AnzahlDioden { get; set; }
        public int AnzahlZellen { get; set; }
        public double ETAstc { get; set; }
        public double ErhoehunLeerlaufProzent { get; set; }
        public Guid HerstellerId { get; set; }
        /// <summary>
        /// HerstellerName is stored apart from HerstellerId, and this class does not keep the two
        /// consistent.
        /// </summary>
        public string HerstellerName { get; set; }
        public double Impp { get; set; }
        public double ShortCircuitCurrent { get; set; }
        public bool IstStandardteillastverhalten { get; set; }
        public bool IstZellverschaltungSenkrecht { get; set; }
        /// <summary>
        /// String properties default to null, while numeric and bool properties default to zero and
        /// false.
        /// </summary>
        public string Kennung { get; set; }
        public double ModKap { get; set; }
        public double ModMasse { get; set; }
        public bool NurTrafoWR { get; set; }
        public double P_Nenn { get; set; }
        public double Rahmenbreite { get; set; }
        public double Tiefe { get; set; }
        public string Typ { get; set; }
        public double UmaxSys { get; set; }
        public double Umpp { get; set; }
        public double OpenCircuitVoltage { get; set; }
        public int VersionDB { get; set; }
        public int VersionDatensatz { get; set; }
        public double Winkelk { get; set; }
        public double alpha { get; set; }
        public double breite { get; set; }
        public double EtaPerDegree { get; set; }
        public double dIscdT { get; set; }
        /// <summary>
        /// This flag and dUocdTinProz are plain bools that the class never reads, so it never uses
        /// them to convert dIscdT or UocTempDelta.
        /// </summary>
        public bool dIscdTinProz { get; set; }
        public double UocTempDelta { get; set; }
        public bool dUocdTinProz { get; set; }
        public double epsilon { get; set; }
        public double hoehe { get; set; }
        public bool lieferbar { get; set; }
        public double toleranznegativ { get; set; }
        public double toleranzpositiv { get; set; }
        public int zelltyp { get; set; }
        /// <summary>
        /// The six TTeillast values are stored exactly as given, with no relation enforced between
        /// them.
        /// </summary>
        public double TTeillast_str { get; set; }
        public double TTeillast_temp { get; set; }
        public double TTeillast_i0 { get; set; }
        public double TTeillast_u0 { get; set; }
        public double TTeillast_impptl { get; set; }
        public double TTeillast_umpptl { get; set; }
    }
}
