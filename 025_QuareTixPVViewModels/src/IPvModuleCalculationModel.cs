/*
 * Holds module size, cell type, electrical operating values and further coefficients for
 * calculation. Every member except PV_CellTypeID is a nullable double, so a calculation must
 * handle null for any of them separately.
 */
using System;
namespace QuareTix.PV.ViewModels
{
    public interface IPvModuleCalculationModel
    {
        double? Width { get; set; }
        double? Height { get; set; }
        Guid PV_CellTypeID { get; set; }
        double? OpenCircuitVoltage { get; set; }
        double? ShortCircuitCurrent { get; set; }
        double? MPP_Voltage { get; set; }
        double? MPP_Current { get; set; }
        double? G2 { get; set; }
        double? Uoc2 { get; set; }
        double? Isc2 { get; set; }
        double? Umpp2 { get; set; }
        double? Impp2 { get; set; }
        double? Egap { get; set; }
        double? M1 { get; set; }
        double? M2 { get; set; }
        double? C1 { get; set; }
        double? C2 { get; set; }
        double? CS1 { get; set; }
        double? CS2 { get; set; }
        double? Rs { get; set; }
        double? Rp { get; set; }
        double? Iph { get; set; }
        /// <summary>
        /// The cell and string counts are nullable doubles, not ints, so they can hold fractions
        /// unless callers round them.
        /// </summary>
        double? NrOfCellsPerString { get; set; }
        double? NrOfStrings { get; set; }
    }
}
