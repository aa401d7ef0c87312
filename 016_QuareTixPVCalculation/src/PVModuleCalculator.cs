/*
 * Derives PV module figures from the STC ratings held in one IPvModuleCalculationModel. These
 * figures are area, efficiency, fill factors, conversions between mA/mV and percent of Isc/Uoc,
 * and diode model parameters. The Berechne methods pass the nullable STC voltage and current
 * values to static solvers in PVSolModel and IU2DiodesModel. They then copy the results from those
 * types' ModelParameter back into the same module object. GetFfTl and GetEtaTl read the part-load
 * fields Isc2, Uoc2, Impp2, Umpp2 and G2, which BerechneTeilLastwerte or BerechnePVSOLParameter
 * write, so one of those must run first for fresh values. Cell type GUIDs map to integer ids
 * through GetIdForCellTypeGuid, and the 2D diode path splits the module's cells into strings
 * through IUDiodeModel.
 */
using System;
using System.Collections.Generic;
using QuareTix.PV.ViewModels;
using QuareTix.SimulationElectricalSystems;

namespace QuareTix.PV.Calculation
{
    public class PVModuleCalculator
    {
        /// <summary>
        /// PV Module
        /// </summary>
        private IPvModuleCalculationModel pvModule;

        /// <summary>
        /// Calculates the 2D model EI value
        /// </summary>
        /// <param name="cellCount">Number of cells per module</param>
        /// <returns>2D model EI value</returns>
        private double Calculate2DModelCellCount(int cellCount)
        {
            // Value throws InvalidOperationException when a rating is missing; this method has no
            // catch, so Is2DModelPossible passes that exception on to its caller.
            double uocSTC = (double)this.pvModule.OpenCircuitVoltage.Value;
            double iscSTC = (double)this.pvModule.ShortCircuitCurrent.Value;
            double umppSTC = (double)this.pvModule.MPP_Voltage.Value;
            double imppSTC = (double)this.pvModule.MPP_Current.Value;
            // Cells per string are first estimated from Uoc alone, then combined with the given
            // cell count, and the string count follows from both; Berechne2DParameter repeats this
            // same sequence.
            int calculatedNrOfCellsPerStringUocSTC = this.GetCalculatedNrOfCellsPerString(uocSTC);
            int nrOfCellsPerString = this.GetNrOfCellsPerString(calculatedNrOfCellsPerStringUocSTC, cellCount);
            int nrOfStrings = this.GetNrOfStrings(nrOfCellsPerString, cellCount);
            double ei = IU2DiodesModel.Calculate2DEI(uocSTC, iscSTC, umppSTC, imppSTC, nrOfCellsPerString, nrOfStrings);
            return ei;
        }

        /// <summary>
        /// Test if 2D model is possible
        /// </summary>
        /// <value><c>true</c> if [is2 D model possible]; otherwise, <c>false</c>.</value>
        /// <param name="cellCount"></param>
        public bool Is2DModelPossible(int cellCount)
        {
            // All three tests must hold and they run left to right, so the EI solver only runs for
            // more than 10 cells and a cell type id of 0 or 1; an unrecognised GUID also maps to 0
            // and passes. E.g. 60 cells with the id-1 GUID go on to the EI check, while 10 cells
            // stop at once.
            if ((cellCount > 10) && (GetIdForCellTypeGuid(this.pvModule.PV_CellTypeID) < 2) && this.Calculate2DModelCellCount(cellCount) > 0d)
            {

                return true;
            }
            return false;
        }

        /// <summary>
        /// Stores the given reference; all later reads and writes of module values go through it.
        /// </summary>
        public PVModuleCalculator(IPvModuleCalculationModel pvModule)
        {
            this.pvModule = pvModule;
        }

        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity", Justification = "Reviewed. Suppression is OK here.")]
        public static int GetIdForCellTypeGuid(Guid cellTypeId)
        {
            // Compares against nine fixed GUIDs in turn, giving ids 0 to 8 in the same order as
            // the cases of GetGuidForCellType.
            if (cellTypeId.Equals(new Guid("53AD0D99-014B-4963-94A1-C6A902CBCF02")))
            {
                return 0;
            }
            else if (cellTypeId.Equals(new Guid("E62C88F3-8F7A-42E8-A5F0-6DF6BF32640D")))
            {
                return 1;
            }
            else if (cellTypeId.Equals(new Guid("2CDB33DD-26A9-4575-AB6F-98ED948A3E2E")))
            {
                return 2;
            }
            else if (cellTypeId.Equals(new Guid("9B38A1C7-7B4E-442D-BD2A-8C4A1B166C95")))
            {
                return 3;
            }
            else if (cellTypeId.Equals(new Guid("4B83D814-2990-4B3B-BBF0-61E0C2A81B1C")))
            {
                return 4;
            }
            else if (cellTypeId.Equals(new Guid("30A17D21-3229-4B24-9FF3-878283155AB6")))
            {
                return 5;
            }
            else if (cellTypeId.Equals(new Guid("672FC82C-6523-466C-9F2E-3D9377AF4056")))
            {
                return 6;
            }
            else if (cellTypeId.Equals(new Guid("DA3A925F-74D6-4A61-A66A-8A4D1501A2BD")))
            {
                return 7;
            }
            else if (cellTypeId.Equals(new Guid("34611A9A-A89D-4D59-B49B-EBFD4959094C")))
            {
                return 8;
            }
            // Any GUID not listed falls through to 0, the same id as the first entry, so callers
            // can't tell an unknown type from id 0.
            return 0;
        }

        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity", Justification = "Reviewed. Suppression is OK here.")]
        public static Guid GetGuidForCellType(string oldCellTypeId)
        {
            
            // Matching is exact and case-sensitive. CIS, CIGS, MICROMORPH and HIT all return the
            // same GUID, so GetIdForCellTypeGuid turns each of them into id 8.
            switch(oldCellTypeId)
            {
                case "specReference":
                    return Guid.Parse("53AD0D99-014B-4963-94A1-C6A902CBCF02");
                case "monocrystalline":
                    return Guid.Parse("E62C88F3-8F7A-42E8-A5F0-6DF6BF32640D");
                case "polycrystalline":
                    return Guid.Parse("2CDB33DD-26A9-4575-AB6F-98ED948A3E2E");
                case "a-Si":
                    return Guid.Parse("9B38A1C7-7B4E-442D-BD2A-8C4A1B166C95");
                case "a-Si-tandem":
                    return Guid.Parse("4B83D814-2990-4B3B-BBF0-61E0C2A81B1C");
                case "a-Si-tripple":
                    return Guid.Parse("30A17D21-3229-4B24-9FF3-878283155AB6");
                case "GaAs":
                    return Guid.Parse("672FC82C-6523-466C-9F2E-3D9377AF4056");
                case "CdTe":
                    return Guid.Parse("DA3A925F-74D6-4A61-A66A-8A4D1501A2BD");
                case "CIS":
                    return Guid.Parse("34611A9A-A89D-4D59-B49B-EBFD4959094C");
                case "CIGS":
                    return Guid.Parse("34611A9A-A89D-4D59-B49B-EBFD4959094C");
                case "MICROMORPH":
                    return Guid.Parse("34611A9A-A89D-4D59-B49B-EBFD4959094C");
                case "HIT":
                    return Guid.Parse("34611A9A-A89D-4D59-B49B-EBFD4959094C");
                
            }

            // Any other string, including null, matches no case and ends here with a plain
            // Exception carrying no message.
            throw new Exception(); 
        }


        /// <summary>
        /// Calculates the Bezugsfläche
        /// </summary>
        /// <returns>float number</returns>
        public float CalculateBezugsflaeche()
        {
            // Width times height divided by 10^6 turns mm² into m², e.g. 1650 × 992 mm gives
            // 1.6368. A null width or height makes the product null, and Convert.ToSingle returns
            // 0 for it.
            double? bzf = (this.pvModule.Width * this.pvModule.Height) / 1000000.0;
            return Convert.ToSingle(bzf);
        }

        /// <summary>
        /// Calculate the DI, SC or DT
        /// </summary>
        /// <param name="mA"></param>
        /// <param name="proz"></param>
        /// <returns></returns>
        public float DIscdTBerechnen(float mA, float proz)
        {
            float f = 0.0f;
            // A nonzero mA value is turned into percent of Isc; a zero one means the percent is
            // given and mA is computed back. E.g. 3 mA with Isc 8 A gives 0.3 / 8 = 0.0375, and
            // 0.0375 percent with Isc 8 A gives 0.0375 / 100 × 1000 × 8 = 3 mA.
            if (mA != 0)
            {
                // The zero test is false for a null Isc, so the null test is needed too; both
                // cases return 0 rather than dividing.
                if (this.pvModule.ShortCircuitCurrent == 0.0 || this.pvModule.ShortCircuitCurrent == null)
                {
                    f = 0.0f;
                }
                else
                {
                    double d = (mA * 100.0f / 1000.0f) / (double)this.pvModule.ShortCircuitCurrent;
                    f = Convert.ToSingle(d);
                }
            }
            else
            {
                double? temp = proz / 100.0f * 1000.0f;
                // A null Isc makes temp null, which Convert.ToSingle turns into 0.
                temp *= this.pvModule.ShortCircuitCurrent;
                f = Convert.ToSingle(temp);
            }

            return f;
        }

        /// <summary>
        /// Calculate the DV, EOC or DT
        /// </summary>
        /// <param name="mv"></param>
        /// <param name="proz"></param>
        /// <returns></returns>
        public float DUocdTBerechnen(float mv, float proz)
        {
            float f = 0.0f;
            // Mirrors DIscdTBerechnen with Uoc in place of Isc, e.g. -350 mV on Uoc 37 V gives -35
            // / 37 ≈ -0.946 percent, and that percent converts back to -350 mV.
            if (mv != 0)
            {
                // Only zero is tested here; a null Uoc makes myd null, so the result is 0 through
                // Convert.ToSingle as well.
                if (this.pvModule.OpenCircuitVoltage == 0.0)
                {
                    f = 0.0f;
                }
                else
                {
                    double? myd = (mv * 100.0f / 1000.0f) / this.pvModule.OpenCircuitVoltage;
                    f = Convert.ToSingle(myd);
                }
            }
            else
            {
                double? temp = proz / 100.0f * 1000.0f;
                temp *= this.pvModule.OpenCircuitVoltage;
                f = Convert.ToSingle(temp);
            }
            return f;
        }

        public float GetFfStc()
        {
            // Fill factor as a fraction, e.g. 30 V × 8 A over 8.6 A × 37 V = 240 / 318.2 ≈ 0.754;
            // a null rating makes the whole expression null and gives 0.
            return Convert.ToSingle((this.pvModule.MPP_Voltage * this.pvModule.MPP_Current) / (this.pvModule.ShortCircuitCurrent * this.pvModule.OpenCircuitVoltage));
        }

        public float GetFfTl()
        {
            // Same ratio as GetFfStc but built from the part-load fields and multiplied by 100, so
            // it is a percent while GetFfStc returns a fraction.
            return Convert.ToSingle(((this.pvModule.Umpp2 * this.pvModule.Impp2)
                / (this.pvModule.Isc2 * this.pvModule.Uoc2)) * 100);
        }

        /// <summary>
        /// Calculates the Wirkungsgrad
        /// </summary>
        /// <returns>Wirkungsgrad</returns>
        public float BerechneWirkungsGrad()
        {
            float wirkGrad = 0;
            // Pmpp in W over area in mm², times 1000 × 100, gives percent; e.g. 240 W on 1650 ×
            // 992 mm is about 14.7. The guard requires both sides to be positive.
            if (this.pvModule.Width > 0 && this.pvModule.Height > 0)
                wirkGrad = Convert.ToSingle((this.pvModule.MPP_Voltage * this.pvModule.MPP_Current) / (this.pvModule.Width * this.pvModule.Height) * 100 * 1000);
            return wirkGrad;

        }

        public float GetEtaTl()
        {
            float wirkGrad = 0;
            // Part-load power over STC power, scaled by 1000 / G2 and by 100; e.g. 47 W at G2 =
            // 200 against 240 W gives 0.1958 × 5 × 100 ≈ 97.9. The guard leaves 0 when STC power
            // is zero, negative or null.
            if ((this.pvModule.MPP_Voltage * this.pvModule.MPP_Current) > 0)
                wirkGrad = Convert.ToSingle((this.pvModule.Impp2 * this.pvModule.Umpp2) / (this.pvModule.MPP_Voltage * this.pvModule.MPP_Current)
                    * (1000 / this.pvModule.G2) * 100);
            return wirkGrad;
        }

        /// <summary>
        /// Calculates the Lastwerte
        /// </summary>
        /// <param name="errorlist">Handle to the error list object</param>
        public void BerechneTeilLastwerte(ref Dictionary<string, string> errorlist)
        {
            // Maps the module's cell type GUID to the integer id that the PVSolModel solver takes.
            int cellTypeId = GetIdForCellTypeGuid(this.pvModule.PV_CellTypeID);

            try
            {
                // Reading Value on a missing STC rating throws InvalidOperationException, which
                // the catch below records as the same Teillastwerte entry as a failed solve.
                double uocSTC = (double)this.pvModule.OpenCircuitVoltage.Value;
                double iscSTC = (double)this.pvModule.ShortCircuitCurrent.Value;
                double umppSTC = (double)this.pvModule.MPP_Voltage.Value;
                double imppSTC = (double)this.pvModule.MPP_Current.Value;

                // The part-load results are read from the static PVSolModel.ModelParameter right
                // after this call, and only when it returns true; on false the module's part-load
                // fields keep their earlier values.
                bool bResult = PVSolModel.CalcutateStandardParameters(uocSTC, iscSTC, umppSTC, imppSTC, cellTypeId);
                if (bResult)
                {
                    this.pvModule.Isc2 = PVSolModel.ModelParameter.IscTL;
                    this.pvModule.Uoc2 = PVSolModel.ModelParameter.UocTL;
                    this.pvModule.Impp2 = PVSolModel.ModelParameter.ImppTL;
                    this.pvModule.Umpp2 = PVSolModel.ModelParameter.UmppTL;
                    this.pvModule.G2 = PVSolModel.ModelParameter.GTL;
                }
                else
                {
                    // A fresh GUID key keeps repeated failures from clashing with keys already in
                    // the caller's dictionary; entries are only added here, never removed.
                    errorlist.Add(Guid.NewGuid().ToString(), Errorstrings.Teillastwerte);
                }
            }
            catch (InvalidOperationException)
            {
                errorlist.Add(Guid.NewGuid().ToString(), Errorstrings.Teillastwerte);
            }
        }

        /// <summary>
        /// Calculates the PVSOl Parameter
        /// </summary>
        /// <param name="errorlist">Handle to the error list object</param>
        public void BerechnePVSOLParameter(ref Dictionary<string, string> errorlist)
        {
            // Runs the same steps as BerechneTeilLastwerte: the same solver, the same five fields
            // written and the same Teillastwerte entry on failure.
            int cellTypeId = GetIdForCellTypeGuid(this.pvModule.PV_CellTypeID);

            try
            {
                double uocSTC = (double)this.pvModule.OpenCircuitVoltage.Value;
                double iscSTC = (double)this.pvModule.ShortCircuitCurrent.Value;
                double umppSTC = (double)this.pvModule.MPP_Voltage.Value;
                double imppSTC = (double)this.pvModule.MPP_Current.Value;

                bool bResult = PVSolModel.CalcutateStandardParameters(uocSTC, iscSTC, umppSTC, imppSTC, cellTypeId);
                if (bResult)
                {
                    this.pvModule.Isc2 = PVSolModel.ModelParameter.IscTL;
                    this.pvModule.Uoc2 = PVSolModel.ModelParameter.UocTL;
                    this.pvModule.Impp2 = PVSolModel.ModelParameter.ImppTL;
                    this.pvModule.Umpp2 = PVSolModel.ModelParameter.UmppTL;
                    this.pvModule.G2 = PVSolModel.ModelParameter.GTL;
                }
                else
                {
                    errorlist.Add(Guid.NewGuid().ToString(), Errorstrings.Teillastwerte);
                }
            }
            catch (InvalidOperationException)
            {
                errorlist.Add(Guid.NewGuid().ToString(), Errorstrings.Teillastwerte);
            }
        }

        /// <summary>
        /// Calculates the 2D Diode Parameters
        /// </summary>
        /// <param name="errorlist">Handle to the error list object</param>
        public void Berechne2DParameter(ref Dictionary<string, string> errorlist, double alphaU, double alphaI, int cellCount)
        {
            // There is no try here, so a missing STC rating throws InvalidOperationException
            // straight to the caller.
            double uocSTC = (double)this.pvModule.OpenCircuitVoltage.Value;
            double iscSTC = (double)this.pvModule.ShortCircuitCurrent.Value;
            double umppSTC = (double)this.pvModule.MPP_Voltage.Value;
            double imppSTC = (double)this.pvModule.MPP_Current.Value;

            int calculatedNrOfCellsPerStringUocSTC = this.GetCalculatedNrOfCellsPerString(uocSTC);
            int nrOfCellsPerString = this.GetNrOfCellsPerString(calculatedNrOfCellsPerStringUocSTC, cellCount);
            int nrOfStrings = this.GetNrOfStrings(nrOfCellsPerString, cellCount);
           
            // The results are copied from the static IU2DiodesModel.ModelParameter right after
            // this call, together with the cell split passed in, so the module keeps the split its
            // parameters were solved for.
            IU2DiodesModel.CalcutateStandardParameters(uocSTC, iscSTC, umppSTC, imppSTC, alphaU, alphaI, nrOfCellsPerString, nrOfStrings);
                this.pvModule.Egap = IU2DiodesModel.ModelParameter.EGap;
                this.pvModule.M1 = IU2DiodesModel.ModelParameter.M1;
                this.pvModule.M2 = IU2DiodesModel.ModelParameter.M2;
                this.pvModule.C1 = IU2DiodesModel.ModelParameter.C1;
                this.pvModule.C2 = IU2DiodesModel.ModelParameter.C2;
                this.pvModule.CS1 = IU2DiodesModel.ModelParameter.Cs1;
                this.pvModule.CS2 = IU2DiodesModel.ModelParameter.Cs2;
                this.pvModule.Rs = IU2DiodesModel.ModelParameter.RsSTC;
                this.pvModule.Rp = IU2DiodesModel.ModelParameter.RpSTC;
                this.pvModule.Iph = IU2DiodesModel.ModelParameter.IphSTC;
                this.pvModule.NrOfCellsPerString = nrOfCellsPerString;
                this.pvModule.NrOfStrings = nrOfStrings;
        }

        /// <summary>
        /// Calculates the NrOfCellsPerStringCalc
        /// </summary>
        /// <param name="uocSTC">UocSTC [V]</param>
        /// <returns>NrOfCellsPerStringCalc</returns>
        public int GetCalculatedNrOfCellsPerString(double uocSTC)
        {
            // Pass-through to the static IUDiodeModel helper that estimates cells per string from
            // Uoc alone; it is the first step of the 2D cell split.
            return QuareTix.SimulationElectricalSystems.IUDiodeModel.GetCalculatedNrOfCellsPerString(uocSTC);
        }

        /// <summary>
        /// Calculates the NrOfCellsPerString
        /// </summary>
        /// <param name="nrOfCellsPerStringCalc">NrOfCellsPerStringCalc</param>
        /// <param name="nrOfCellsPerModule">Number of cells per module</param>
        /// <returns>NrOfCellsPerString</returns>
        public int GetNrOfCellsPerString(int nrOfCellsPerStringCalc, int nrOfCellsPerModule)
        {
            // Passes the Uoc-based estimate and the module's cell count to IUDiodeModel, whose
            // result becomes the cells per string used by the 2D path.
            return QuareTix.SimulationElectricalSystems.IUDiodeModel.GetNrOfCellsPerString(nrOfCellsPerStringCalc, nrOfCellsPerModule);
        }

        /// <summary>
        /// Calculates the NrOfStrings
        /// </summary>
        /// <param name="nrOfCells">Number of Cells per String</param>
        /// <param name="nrOfCellsPerModule">Number of cells per module</param>
        /// <returns>NrOfStrings</returns>
        public int GetNrOfStrings(int nrOfCells, int nrOfCellsPerModule)
        {
            // Passes cells per string and cells per module to IUDiodeModel, whose result becomes
            // the string count stored by Berechne2DParameter.
            return QuareTix.SimulationElectricalSystems.IUDiodeModel.GetNrOfStrings(nrOfCells, nrOfCellsPerModule);
        }
    }
}
