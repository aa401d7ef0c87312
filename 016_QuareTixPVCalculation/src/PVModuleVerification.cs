/*
 * Checks the electrical data of one PV module view model for plausibility and puts a message for
 * each failed rule into a dictionary the caller supplies, keyed by an error code or by a new GUID.
 * CheckModules runs the rule groups in a fixed order: temperature coefficients, the STC point, the
 * part-load point, then the extra voltage check. It stops after the first group that leaves the
 * dictionary non-empty. The rules compare nullable values, so a missing operand makes the lifted
 * comparison false and that rule adds nothing. Message text comes from Errorstrings: its static
 * format strings and keys, and an instance built for the same module that gives a description and
 * a unit for each property name.
 */
using System;
using System.Collections.Generic;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Calculation
{
    public class PVModuleVerification
    {
        /// <summary>
        /// Instance helper, looked up by property name for the description and unit strings in each
        /// message.
        /// </summary>
        private readonly Errorstrings _errorstrings;
        private readonly DbPvModuleViewModel _pvModule;

        /// <summary>
        /// The Errorstrings instance is built from the same module, so descriptions and units refer
        /// to the data being checked.
        /// </summary>
        public PVModuleVerification(DbPvModuleViewModel pvModule)
        {
            this._pvModule = pvModule;
            this._errorstrings = new Errorstrings(this._pvModule);
        }

        /// <summary>
        /// Each step is gated on Count &gt; 0, so a dictionary that already holds entries makes the
        /// method return right after the temperature checks, even if those found nothing. The
        /// checks add fixed keys with Dictionary.Add, which throws on a key already present, so
        /// pass a dictionary that does not yet hold them.
        /// </summary>
        public void CheckModules(Dictionary<string, string> errorlist)
        {
            CheckTemperaturKoeffizienten(ref errorlist);
            if (errorlist.Count > 0)
                return;
            CheckStcPunkt(ref errorlist);
            if (errorlist.Count > 0)
                return;
            CheckTeilLastPunkt(ref errorlist);
            if (errorlist.Count > 0)
                return;
            CheckAdditionalValues(errorlist);
        }

        //Zusätzliche Tests, wird hinzugefügt, wen canceln nicht 
        public void CheckAdditionalValues(Dictionary<string, string> errorlist)
        {
            string message = String.Empty;

            //Maximalspannung < OpenCircuitVoltage
            if (_pvModule.MaxSysVoltage < _pvModule.OpenCircuitVoltage
                && _pvModule.MaxSysVoltage != null
                && _pvModule.OpenCircuitVoltage!= null)
            {
                // A null on either side makes the lifted < false. The rule therefore fires only
                // when both voltages are set and the maximum system voltage is strictly below the
                // open-circuit voltage. A GUID key lets this entry sit beside any others.
                message = String.Format(Errorstrings.UeberprufenMax,
                    _errorstrings.GetDescription("MaxSysVoltage"),
                    String.Format("{0}", _pvModule.OpenCircuitVoltage),
                    _errorstrings.GetUnit("MaxSysVoltage"),
                    _errorstrings.GetDescription("OpenCircuitVoltage"),
                    String.Format("{0}", _pvModule.MaxSysVoltage),
                    _errorstrings.GetUnit("OpenCircuitVoltage"));

                errorlist.Add(Guid.NewGuid().ToString(), message);
            }
        }

        public void CheckTemperaturKoeffizienten(ref Dictionary<string, string> errorlist)
        {
            var message = String.Empty;
            double? voltagekoeffizient = _pvModule.VoltageCoefficient;
            double? VoltageCoefficientAbsolut;
            // Both coefficients are scaled by 100/1000, that is divided by 10, before being set
            // against the STC voltage and current; a voltage coefficient of -400 becomes -40.
            VoltageCoefficientAbsolut = voltagekoeffizient*100;
            VoltageCoefficientAbsolut = VoltageCoefficientAbsolut/1000;
            double? currentkoeffizient = _pvModule.CurrentCoefficient;
            double? CurrentCoefficientAbsolut;
            CurrentCoefficientAbsolut = currentkoeffizient*100;
            CurrentCoefficientAbsolut = CurrentCoefficientAbsolut/1000;

            #region VoltageCoefficient
            // The open-circuit voltage plus the scaled voltage coefficient must stay above zero.
            // With Voc 40 and a coefficient of -400 the sum is 40 - 40 = 0, so the entry is added.
            if (_pvModule.OpenCircuitVoltage + VoltageCoefficientAbsolut <= 0)
            {

                var voltcorr = -_pvModule.OpenCircuitVoltage;

                // voltcorr undoes the scaling to report the coefficient at which the sum reaches
                // zero: -40 / 100 * 1000 = -400. It is passed as the first bound, with 0 as the
                // second.
                voltcorr = voltcorr/100;
                voltcorr = voltcorr*1000;
                message = String.Format(Errorstrings.UeberprufenMinMax,
                    _errorstrings.GetDescription("VoltageCoefficient"),
                    String.Format("{0}", voltagekoeffizient),
                    _errorstrings.GetUnit("VoltageCoefficient"),
                    String.Format("{0}", voltcorr),
                    _errorstrings.GetUnit("VoltageCoefficientAbsolut"),
                    0,
                    _errorstrings.GetUnit("VoltageCoefficientAbsolut"));
                // The voltage and current coefficient checks run independently, so this method can
                // add up to two entries with fixed keys.
                errorlist.Add("Temperaturkoeffizient [Err-2]", message);
            }
            #endregion
            #region CurrentCoefficient
            // For current the scaled coefficient is subtracted, so it must stay below Isc. With
            // Isc 9, a coefficient of 90 gives 9 - 9 = 0 and is reported, with currcorr = 9 / 100
            // * 1000 = 90 as the bound.
            if (_pvModule.ShortCircuitCurrent - CurrentCoefficientAbsolut <= 0)
            {
                var currcorr = _pvModule.ShortCircuitCurrent/100;
                currcorr = currcorr*1000;

                message = String.Format(Errorstrings.UeberprufenMinMax,
                    _errorstrings.GetDescription("CurrentCoefficient"),
                    String.Format("{0}", currentkoeffizient),
                    _errorstrings.GetUnit("CurrentCoefficient"),
                    String.Format("{0}", currcorr),
                    _errorstrings.GetUnit("CurrentCoefficientAbsolut"),
                    0,
                    _errorstrings.GetUnit("CurrentCoefficientAbsolut"));
                errorlist.Add("Temperaturkoeffizient [ERR-3]", message);
            }
            #endregion
        }

        public void CheckStcPunkt(ref Dictionary<string, string> errorlist)
        {
            string message;
            // MPP current must lie between Isc/2 and Isc; Isc 9 allows 4.5 to 9.
            if (_pvModule.MPP_Current < _pvModule.ShortCircuitCurrent/2 ||
                _pvModule.MPP_Current > _pvModule.ShortCircuitCurrent)
            {
                message = String.Format(Errorstrings.UeberprufenMinMax,
                    _errorstrings.GetDescription("MPP_Current"),
                    String.Format("{0}", _pvModule.MPP_Current),
                    _errorstrings.GetUnit("MPP_Current"),
                    String.Format("{0}", _pvModule.ShortCircuitCurrent/2),
                    _errorstrings.GetUnit("MPP_Current_Min"),
                    String.Format("{0}", _pvModule.ShortCircuitCurrent),
                    _errorstrings.GetUnit("MPP_Current_Max"));

                errorlist.Add("Fehler im STC Punkt [ERR-1]", message);
            }

            // MPP voltage must lie between Voc/2 and 0.99 times Voc; Voc 40 allows 20 to 39.6.
            if (_pvModule.MPP_Voltage < _pvModule.OpenCircuitVoltage/2 ||
                _pvModule.MPP_Voltage > _pvModule.OpenCircuitVoltage*0.99)
            {
                message = String.Format(Errorstrings.UeberprufenMinMax,
                    _errorstrings.GetDescription("MPP_Voltage"),
                    String.Format("{0}", _pvModule.MPP_Voltage),
                    _errorstrings.GetUnit("MPP_Voltage"),
                    String.Format("{0}", (_pvModule.OpenCircuitVoltage*0.5)),
                    _errorstrings.GetUnit("MPP_Voltage_Min"),
                    String.Format("{0}", _pvModule.OpenCircuitVoltage*0.99),
                    _errorstrings.GetUnit("MPP_Voltage_Max"));

                errorlist.Add(Errorstrings.Err4, message);
            }

            double? fill;
            // The fill factor in percent is Impp times Vmpp over Isc times Voc, times 100; 8 times
            // 30 over 9 times 40 gives about 66.7. A non-positive or missing Isc or Voc sets it to
            // 0, which falls outside 40 to 90 and is reported. A null MPP value leaves it null, so
            // nothing is reported.
            if (_pvModule.ShortCircuitCurrent > 0 && _pvModule.OpenCircuitVoltage > 0)
            {
                fill =
                    ((_pvModule.MPP_Current*_pvModule.MPP_Voltage)/(_pvModule.ShortCircuitCurrent*
                                                                  _pvModule.OpenCircuitVoltage))
                    *
                    100;
            }
            else
            {
                fill = 0;
            }

            // The three STC rules run whatever the others find, so this method can add up to three
            // entries.
            if (fill < 40 || fill > 90)
            {
                message = String.Format(Errorstrings.UeberprufenMinMax,
                    Errorstrings.FuellFaktor,
                    String.Format("{0}", fill),
                    "",
                    40,
                    "",
                    90,
                    "");

                errorlist.Add(Guid.NewGuid().ToString(), message);
            }
        }

        public void CheckTeilLastPunkt(ref Dictionary<string, string> errorlist)
        {
            // The part-load rules form a chain of else branches, so at most one entry is added and
            // the first failing rule ends the check. Modules for which IsTeillastStandard2D is
            // true skip the whole check.
            if (_pvModule.IsTeillastStandard2D())
                return;

            // G2.Value requires G2 to hold a value. Both bounds scale Voc by logarithmic ratios of
            // G2 and both equal Voc at G2 = 1000. For G2 200 and Voc 40, _Uoc1 = 40
            // ln(20)/ln(100), about 26.0, and _Umpp1 = 40 ln(2e32)/ln(1e33), about 39.2, which is
            // the allowed range for Uoc2.
            double? _Umpp1 = (_pvModule.OpenCircuitVoltage*System.Math.Log(_pvModule.G2.Value/1e-30))/
                           (System.Math.Log(1e+33));
            double? _Uoc1 = (_pvModule.OpenCircuitVoltage*System.Math.Log(_pvModule.G2.Value/10))/(System.Math.Log(100));

            //Ueberpruefe Teillastpunkt 1 - Uoc1
            if (_pvModule.Uoc2 < _Uoc1 || _pvModule.Uoc2 > _Umpp1)
            {
                var message = String.Format(Errorstrings.UeberprufenMinMax,
                    _errorstrings.GetDescription("Uoc2"),
                    String.Format("{0}", _pvModule.Uoc2),
                    _errorstrings.GetUnit("Uoc2"),
                    String.Format("{0}", _Uoc1),
                    _errorstrings.GetUnit("Uoc2_Min"),
                    String.Format("{0}", _Umpp1),
                    _errorstrings.GetUnit("Uoc2_Max"));

                errorlist.Add(Errorstrings.Err5, message);
            }
            else
            {
                //Ueberpruefe Teillastpunkt 1 - Isc1
                double? _Isc1 = (_pvModule.ShortCircuitCurrent*1.2)*_pvModule.G2/1000;
                // Isc2 must lie between 0.9 and 1.2 times Isc scaled by G2/1000; Isc 9 and G2 200
                // give 1.62 to 2.16.
                double? _iSc1 = (_pvModule.ShortCircuitCurrent*0.9)*_pvModule.G2/1000;
                if (_pvModule.Isc2 < _iSc1 || _pvModule.Isc2 > _Isc1)
                {
                    var message = String.Format(Errorstrings.UeberprufenMinMax,
                        _errorstrings.GetDescription("Isc2"),
                        String.Format("{0}", _pvModule.Isc2),
                        _errorstrings.GetUnit("Isc2"),
                        String.Format("{0}", _iSc1),
                        _errorstrings.GetUnit("Isc2_Min"),
                        String.Format("{0}", _Isc1),
                        _errorstrings.GetUnit("Isc2_Max"));

                    errorlist.Add(Errorstrings.Err6, message);
                }
                else
                {
                    //Ueberpruefe Teillastpunkt 1 - Umpp1
                    double? _Umpp11;
                    // The Umpp2 bounds start at 0.5 and 1.2 times the MPP voltage and are then
                    // narrowed to at least Uoc2/2 and at most 0.99 times Uoc2. With Vmpp 30 and
                    // Uoc2 36 the range is 18 to 35.64.
                    _Umpp11 = (0.5*_pvModule.MPP_Voltage);

                    if ((_Umpp11 < (_pvModule.Uoc2/2)) && _Umpp11 != null)
                        _Umpp11 = ((_pvModule.Uoc2)/2);

                    double? _Umpp22;
                    _Umpp22 = (1.2*_pvModule.MPP_Voltage);
                    //Ueberpruefe Teillastpunkt 1 - Umpp2

                    if ((_Umpp22 > (_pvModule.Uoc2*0.99)) && _Umpp22 != null)
                        _Umpp22 = (_pvModule.Uoc2*0.99);

                    //Ueberpruefe Teillastpunkt 1 - Umpp2 min und max
                    if (_pvModule.Umpp2 < _Umpp11 || _pvModule.Umpp2 > _Umpp22)
                    {
                        var message = String.Format(Errorstrings.UeberprufenMinMax,
                            _errorstrings.GetDescription("Umpp2"),
                            String.Format("{0}", _pvModule.Umpp2),
                            _errorstrings.GetUnit("Umpp2"),
                            String.Format("{0}", _Umpp11),
                            _errorstrings.GetUnit("Umpp2_Min"),
                            String.Format("{0}", _Umpp22),
                            _errorstrings.GetUnit("Umpp2_Max"));

                        errorlist.Add(Errorstrings.Err7, message);
                    }
                    else
                    {
                        //Ueberpruefe Teillastpunkt 1 Impp1
                        double? _Impp11 = 0.1*_pvModule.MPP_Current;
                        //Ueberpruefe Teillastpunkt 1 Impp1 auf Unterschreitung
                        if (_Impp11 < (_pvModule.Isc2/2))
                            _Impp11 = (_pvModule.Isc2/2);

                        // The Impp2 range runs from the larger of 0.1 times Impp and Isc2/2 to the
                        // smaller of Impp and Isc2; Impp 8 and Isc2 2 give 1 to 2.
                        double? _Impp22;
                        _Impp22 = 1.0*_pvModule.MPP_Current;
                        //Ueberpruefe Teillastpunkt 1 Impp2

                        if (_Impp22 > _pvModule.Isc2)
                            _Impp22 = _pvModule.Isc2;


                        //Ueberpruefe Teillastpunkt 1 Impp2
                        if (_pvModule.Impp2 < _Impp11 || _pvModule.Impp2 > (_Impp22))
                        {
                            var message = String.Format(
                                Errorstrings.UeberprufenMinMax,
                                _errorstrings.GetDescription("Impp2"),
                                String.Format("{0}", _pvModule.Impp2),
                                _errorstrings.GetUnit("Impp2"),
                                String.Format("{0}", _Impp11),
                                _errorstrings.GetUnit("Impp2_Min"),
                                String.Format("{0}", _Impp22),
                                _errorstrings.GetUnit("Impp2_Max"));

                            errorlist.Add(Errorstrings.Err8, message);
                        }
                        else
                        {
                            //Ueberpruefung Fuellfaktor Teillastpunkt 1
                            double? fill2;
                            // The part-load fill factor uses the STC formula on Impp2, Umpp2, Isc2
                            // and Uoc2, and is compared with the STC fill factor recomputed below.
                            fill2 = ((_pvModule.Impp2*_pvModule.Umpp2)/(_pvModule.Isc2*_pvModule.Uoc2))*100;

                            double? fill;
                            fill = ((_pvModule.MPP_Current*_pvModule.MPP_Voltage)/(_pvModule.OpenCircuitVoltage*_pvModule.ShortCircuitCurrent))*100;

                            double? _fillMin1;
                            // The allowed band is 0.8 to 1.3 times the STC fill factor, clamped to
                            // 40 to 90. An STC fill factor of 66.7 gives 53.3 to 86.7, and 75
                            // gives 60 to 90 because 97.5 is cut to 90.
                            _fillMin1 = 0.8*fill;

                            if (_fillMin1 < 40)
                                _fillMin1 = 40;

                            double? _fillMax1;
                            _fillMax1 = 1.3*fill;

                            if (_fillMax1 > 90)
                                _fillMax1 = 90;

                            if (fill2 > _fillMax1 || fill2 < _fillMin1)
                            {
                                var message = String.Format(Errorstrings.UeberprufenMinMax,
                                    Errorstrings.TeilFuellFaktor,
                                    String.Format("{0}", fill2),
                                    "",
                                    String.Format("{0}", _fillMin1),
                                    "",
                                    String.Format("{0}", _fillMax1),
                                    "");

                                // Fill-factor entries use a GUID key, so they never clash with the
                                // fixed error-code keys.
                                errorlist.Add(Guid.NewGuid().ToString(), message);
                            }
                        }
                    }
                }
            }
        }
    }
}
