/*
 * Stores simulation outputs as SimulationResult values: a yearly total, twelve monthly values and
 * an hourly list, all in SI units. Each value is tagged with a Quantity that drives conversion to
 * the user's unit system and text formatting. Grouping classes for the wiring energy balance, the
 * PV field, meteorology and consumption each create their results in the constructor with a fixed
 * Quantity. Static helpers combine two results month by month into sums, differences and ratios.
 * Conversion and formatting go through extension methods on double, so display calls only read the
 * stored SI values.
 */
using System;
using System.Collections.Generic;

using QuareTix.Common;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.Units;

namespace QuareTix.PV.Main.Simulation
{
#region Simulation

/// <summary>
/// Energy balance along the DC and AC chain, in which every step is an Energie quantity. Fields are
/// declared in alphabetical order, but the constructor assigns them in numbered step order.
/// </summary>
public class EnergiebilanzResultsVerschaltung
{
    public SimulationResult EB_PV0_PVGlobalstrahlung;
    public SimulationResult EB_PV10_VerkabelungDC;
    public SimulationResult EB_PV11_MöglichePVEnergie;
    public SimulationResult EB_PV12_AbregelungU;
    public SimulationResult EB_PV13_AbregelungI;
    public SimulationResult EB_PV14_AbregelungPDC;
    public SimulationResult EB_PV15_AbregelungPAC;
    public SimulationResult EB_PV16_MPPAnpassung;
    public SimulationResult EB_PV17_ErzeugtePVEnergie;
    public SimulationResult EB_PV1_Verschmutzung;
    public SimulationResult EB_PV2_STCKonversion;
    public SimulationResult EB_PV3_PVNennenergie;
    public SimulationResult EB_PV4_3D_Modulabschattung;
    public SimulationResult EB_PV4_Teillast;
    public SimulationResult EB_PV5_Temperatur;
    public SimulationResult EB_PV6_DiodenVerluste;
    public SimulationResult EB_PV7_MismatchUser;
    public SimulationResult EB_PV8_MismatchVerschaltung;
    public SimulationResult EB_PV9_Stringverkabelung;

    public EnergiebilanzResultsVerschaltung()
    {
        EB_PV0_PVGlobalstrahlung = new SimulationResult(Quantity.Energie);
        EB_PV1_Verschmutzung = new SimulationResult(Quantity.Energie);
        EB_PV2_STCKonversion = new SimulationResult(Quantity.Energie);
        EB_PV3_PVNennenergie = new SimulationResult(Quantity.Energie);
        EB_PV4_Teillast = new SimulationResult(Quantity.Energie);
        EB_PV4_3D_Modulabschattung = new SimulationResult(Quantity.Energie);
        EB_PV5_Temperatur = new SimulationResult(Quantity.Energie);
        EB_PV6_DiodenVerluste = new SimulationResult(Quantity.Energie);
        EB_PV7_MismatchUser = new SimulationResult(Quantity.Energie);
        EB_PV8_MismatchVerschaltung = new SimulationResult(Quantity.Energie);
        EB_PV9_Stringverkabelung = new SimulationResult(Quantity.Energie);
        EB_PV10_VerkabelungDC = new SimulationResult(Quantity.Energie);
        EB_PV11_MöglichePVEnergie = new SimulationResult(Quantity.Energie);
        EB_PV12_AbregelungU = new SimulationResult(Quantity.Energie);
        EB_PV13_AbregelungI = new SimulationResult(Quantity.Energie);
        EB_PV14_AbregelungPDC = new SimulationResult(Quantity.Energie);
        EB_PV15_AbregelungPAC = new SimulationResult(Quantity.Energie);
        EB_PV16_MPPAnpassung = new SimulationResult(Quantity.Energie);
        EB_PV17_ErzeugtePVEnergie = new SimulationResult(Quantity.Energie);
    }

}

/// <summary>
/// Irradiation balance from horizontal global radiation to radiation on the module, kept per area
/// (FlaechenbezogeneEnergie) rather than as total energy.
/// </summary>
public class EnergiebilanzResultsPVFeld
{
    public SimulationResult EB_Meteo0_GlobalstrahlungHorizontal;
    public SimulationResult EB_Meteo1_AbweichungVomStandardspektrum;
    public SimulationResult EB_Meteo2_Aufständerung;
    public SimulationResult EB_Meteo3_Verschattung;
    public SimulationResult EB_Meteo4_Reflexion;
    public SimulationResult EB_Meteo5_GlobalstrahlungAufModul;

    public EnergiebilanzResultsPVFeld()
    {
        EB_Meteo0_GlobalstrahlungHorizontal = new SimulationResult(Quantity.FlaechenbezogeneEnergie);
        EB_Meteo1_AbweichungVomStandardspektrum = new SimulationResult(Quantity.FlaechenbezogeneEnergie);
        EB_Meteo2_Aufständerung = new SimulationResult(Quantity.FlaechenbezogeneEnergie);
        EB_Meteo3_Verschattung = new SimulationResult(Quantity.FlaechenbezogeneEnergie);
        EB_Meteo4_Reflexion = new SimulationResult(Quantity.FlaechenbezogeneEnergie);
        EB_Meteo5_GlobalstrahlungAufModul = new SimulationResult(Quantity.FlaechenbezogeneEnergie);

    }
}

/// <summary>
/// Weather data for a run: horizontal irradiation per area and outside temperature.
/// </summary>
public class MeteoResults
{
    public SimulationResult EinstrahlungHor;
    public SimulationResult Aussentemperatur;

    public MeteoResults()
    {
        EinstrahlungHor = new SimulationResult(Quantity.FlaechenbezogeneEnergie);
        Aussentemperatur = new SimulationResult(Quantity.Temperatur);
    }

}

/// <summary>
/// Energy flows for consumption and grid exchange, plus two ratios (Eigenverbrauchsanteil,
/// Solaredeckungsrate) typed as Prozent so they format as percentages rather than as energy.
/// </summary>
public class VerbrauchResults
{
    public SimulationResult Verbrauch;
    public SimulationResult Eigenverbrauch; 
    public SimulationResult DirekterEigenverbrauch;
    public SimulationResult Netzbezug;
    public SimulationResult Netzeinspeisung;
    public SimulationResult NetzeinspeisungDegradiert;
    public SimulationResult EinspeiseAbregelung;
    public SimulationResult VerbrauchGeregelt;
    public SimulationResult Eigenverbrauchsanteil;
    public SimulationResult Solaredeckungsrate;

    public VerbrauchResults()
    {
        Verbrauch = new SimulationResult(Quantity.Energie);
        Eigenverbrauch = new SimulationResult(Quantity.Energie);
        DirekterEigenverbrauch = new SimulationResult(Quantity.Energie);
        Netzbezug = new SimulationResult(Quantity.Energie);
        Netzeinspeisung = new SimulationResult(Quantity.Energie);
        NetzeinspeisungDegradiert = new SimulationResult(Quantity.Energie);
        EinspeiseAbregelung = new SimulationResult(Quantity.Energie);
        VerbrauchGeregelt = new SimulationResult(Quantity.Energie);
        Solaredeckungsrate = new SimulationResult(Quantity.Prozent);
        Eigenverbrauchsanteil = new SimulationResult(Quantity.Prozent);
    }
}

/// <summary>
/// A single result series that only stores, converts and combines values. The parameterless
/// constructor leaves quantity unset, so a result meant for display should be created through the
/// Quantity overload.
/// </summary>
public class SimulationResult
{
    double[] monthlyValuesSI;
    /// <summary>
    /// The hourly series starts empty and is filled by callers; HourlyValuesInCurrentUnitSystem
    /// expects at least 8760 entries, one for each hour of a non-leap year.
    /// </summary>
    List<double> hourlyValuesSI;
    /// <summary>
    /// The methods below take a parameter with the same name, which hides this field inside them;
    /// the stored value is read only through the property.
    /// </summary>
    int nachkommastellen;
    Quantity quantity;
    double resultSI;

    /// <summary>
    /// The setters replace the arrays without copying or checking their length. The static helpers
    /// loop over the first operand's monthly length and index the second operand the same way, so
    /// the second must hold at least as many months.
    /// </summary>
    public double[] MonthlyValuesSI { get => monthlyValuesSI; set => monthlyValuesSI = value; }
    public List<double> HourlyValuesSI { get => hourlyValuesSI; set => hourlyValuesSI = value; }
    public int Nachkommastellen { get => nachkommastellen; set => nachkommastellen = value; }
    public Quantity Quantity { get => quantity; set => quantity = value; }
    public string UnitNameInCurrentUnitSystem
    {
        get { return quantity.GetUnitSymbol(); }
    }
    public string UnitNamePerYearInCurrentUnitSystem
    {
        // Appends a slash and the localized year word to the unit symbol, so a symbol S becomes S/
        // followed by that resource text.
        get { return quantity.GetUnitSymbol() + @"/" + Resources.RS_Jahr; }
    }
    public double YearlyValueSI { get => resultSI; set => resultSI = value; }

    /// <summary>
    /// Every result starts with a zero yearly value, twelve zero months and no hourly values, so
    /// callers can add into it directly.
    /// </summary>
    public SimulationResult()
    {
        hourlyValuesSI = new List<double>();
        monthlyValuesSI = new double[12];
        for (int i = 0; i < 12; i++)
        {
            monthlyValuesSI[i] = 0;
        }
        resultSI = 0;
    }

    public SimulationResult(Quantity id):this()
    {
        quantity = id;
    }

    /// <summary>
    /// Converts each month using the given decimal places and this result's Quantity, and boxes
    /// each value into an object array. There is one entry per element of the monthly array, which
    /// is 12 unless the array was replaced.
    /// </summary>
    public object[] MonthlyValuesInCurrentUnitSystem(int nachkommastellen)
    {
        object[] result = new object[monthlyValuesSI.Length];
        for (int i = 0; i < monthlyValuesSI.Length; i++)
        {
            result[i] = monthlyValuesSI[i].ToUserValue(nachkommastellen, quantity);
        }
        return result;
    }

    public double[] HourlyValuesInCurrentUnitSystem(int nachkommastellen)
    {
        // The output length is fixed at 8760 whatever hourlyValuesSI.Count is: a shorter list
        // throws ArgumentOutOfRangeException, and any entries past 8760 are ignored.
        double[] result = new double[8760];
        for (int i = 0; i < 8760; i++)
        {
            result[i] = hourlyValuesSI[i].ToUserValue(nachkommastellen, quantity);
        }
        return result;
    }

    /// <summary>Rounded for display of large numbers (Unit2DecPurpose.LargeNumbersDisplay).</summary>
    public string ValueAndUnitInCurrentUnitSystem()
    {
        // The enum member is cast to int and used as the decimal-place count for the overload
        // below.
        return ValueAndUnitInCurrentUnitSystem((int)Unit2DecPurpose.LargeNumbersDisplay);
    }
    public string ValueAndUnitInCurrentUnitSystemPerYear()
    {
        return ValueAndUnitInCurrentUnitSystemPerYear((int)Unit2DecPurpose.LargeNumbersDisplay);
    }
    public string ValueAndUnitInCurrentUnitSystem(int nachkommastellen)
    {
        return resultSI.ToUserValueAndUnitWithDecimalPlaces(nachkommastellen, quantity);
    }

    public string ValueAndUnitInCurrentUnitSystemPerYear(int nachkommastellen)
    {
        // An infinite total, such as a Quotient yearly value whose divisor was 0, returns the
        // localized NA text instead of a formatted number.
        if (Double.IsPositiveInfinity(resultSI) || Double.IsNegativeInfinity(resultSI))
        {
            return Resources.NA;
        }
        else
            return resultSI.ToUserValueAndUnitWithDecimalPlaces(nachkommastellen, quantity) + @"/" + Resources.RS_Jahr;
    }
    public double ValueInCurrentUnitSystemAsDouble(int nachkommastellen)
    {
        // Converts to the user's unit first and rounds afterward, so the decimal places apply to
        // the displayed unit rather than to the SI value.
        return resultSI.ToUserValue(quantity).Round(nachkommastellen);
    }
    public double ValueInCurrentUnitSystemAsDouble(Unit2DecPurpose purpose)
    {
        return ValueInCurrentUnitSystemAsDouble((int)purpose);
    }
    /// <summary>
    /// The value in the current unit system's unit of the given quantity, unrounded.
    /// </summary>
    public double ValueInCurrentUnitSystemAsDouble(Quantity unitQuantity)
    {
        // Uses the passed Quantity instead of the stored one and does not round, so the SI value
        // can be read in another quantity's unit.
        return resultSI.ToUserValue(unitQuantity);
    }
    public string ValueInCurrentUnitSystem(int nachkommastellen)
    {
        return resultSI.ToUserValueWithDecimalPlaces(nachkommastellen, quantity);
    }

    #region static members
    /// <summary>
    /// Adds the yearly values and each month; for example, yearly values 100 and 50 give 150. The
    /// result is always typed Energie whatever the inputs' Quantity, and hourly values are not
    /// combined, so its hourly list stays empty.
    /// </summary>
    public static SimulationResult Summe(SimulationResult r1, SimulationResult r2)
    {
        SimulationResult result = new SimulationResult(Quantity.Energie);
        result.YearlyValueSI = r1.YearlyValueSI + r2.YearlyValueSI;
        for (int i = 0; i < r1.monthlyValuesSI.Length; i++)
        {
            result.monthlyValuesSI[i] = r1.monthlyValuesSI[i] + r2.monthlyValuesSI[i];
        }
        return result;
    }

    /// <summary>
    /// Works like Summe but subtracts minus from r1; for example, 100 minus 30 gives 70. The result
    /// is typed Energie and its hourly list is empty.
    /// </summary>
    public static SimulationResult Differenz(SimulationResult r1, SimulationResult minus)
    {
        SimulationResult result = new SimulationResult(Quantity.Energie);
        result.YearlyValueSI = r1.YearlyValueSI - minus.YearlyValueSI;
        for (int i = 0; i < r1.monthlyValuesSI.Length; i++)
        {
            result.monthlyValuesSI[i] = r1.monthlyValuesSI[i] - minus.monthlyValuesSI[i];
        }
        return result;
    }

    /// <summary>
    /// Divides r1 by durch for the year and for each month and stores the plain ratio, tagged as
    /// Prozent; for example, 30 / 120 gives 0.25. A zero divisor gives infinity or NaN under double
    /// arithmetic rather than an exception.
    /// </summary>
    public static SimulationResult Quotient(SimulationResult r1, SimulationResult durch)
    {
        SimulationResult result = new SimulationResult(Quantity.Prozent);
        result.YearlyValueSI = r1.YearlyValueSI / durch.YearlyValueSI;
        for (int i = 0; i < r1.monthlyValuesSI.Length; i++)
        {
            result.monthlyValuesSI[i] = r1.monthlyValuesSI[i] / durch.monthlyValuesSI[i];
        }
        return result;
    }
    #endregion
}
#endregion
}
