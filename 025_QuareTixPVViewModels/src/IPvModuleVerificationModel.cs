/*
 * Lists the coefficients and electrical values used to verify a PV module. All fourteen members
 * are nullable doubles with no defaults or checks, so any one of them may be null on its own.
 */
namespace QuareTix.PV.ViewModels
{
    public interface IPvModuleVerificationModel
    {
        double? VoltageCoefficient { get; set; }
        double? CurrentCoefficient { get; set; }
        double? OpenCircuitVoltage { get; set; }
        double? ShortCircuitCurrent { get; set; }
        double? MPP_Current { get; set; }
        double? MPP_Voltage { get; set; }
        double? MaxSysVoltage { get; set; }
        double? IAM { get; set; }
        double? OutputpowerCoefficient { get; set; }
        double? G2 { get; set; }
        double? Uoc2 { get; set; }
        double? Isc2 { get; set; }
        double? Umpp2 { get; set; }
        double? Impp2 { get; set; }
    }
}
