/*
 * Caches three voltages, U0, UMax and UMin, and computes them through a
 * SimulationFrameworkController only when needed. Each setting's setter marks the voltages it
 * affects as stale by writing -1 into their cache fields. Each voltage getter calls
 * CalcPruefstellen when its field holds -1. CalcPruefstellen packs the settings into a
 * PruefstellenDTO and turns it into a string key. It then looks the key up in a static dictionary
 * shared by every instance and calls the controller only on a miss, refilling all three voltages
 * at once.
 */
using System;
using System.Collections.Generic;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Simulation;

namespace QuareTix.PV.Main
{
    internal class ProcessModuleAreaFactory
    {
        /// <summary>
        /// Created on the first read of Instance; the public constructor still allows more
        /// instances, and they all share the same result dictionary.
        /// </summary>
        private static ProcessModuleAreaFactory _instance;
        private readonly SimulationFrameworkController _controller;
        private Guid _ModifyModuleAreaID;
        private double _ShadingFactor;
        private double _InverterDCDerating;
        private double _InverterACDerating;
        private double _OtherDCDerating;
        private double _ElectricalDerating;

        private double _eta;
        /// <summary>
        /// Static, so a result computed by any instance is reused by all of them; it is created
        /// lazily in CalcPruefstellen, never cleared, and grows by one entry per distinct key.
        /// </summary>
        static Dictionary<string, PruefstellenResultsDTO> _Pruefstellen;
        private ModuleArea _Modulflaeche;

        /// <summary>
        /// Assigning a different area does not reset the cached voltages; they are recomputed for
        /// it only once a setter or the constructor has put -1 back into a voltage field.
        /// </summary>
        public ModuleArea Modulflaeche
        {
            get { return _Modulflaeche; }
            set { _Modulflaeche = value; }
        }

        /// <summary>
        /// A change stales all three voltages, because the ID is part of every cache key.
        /// </summary>
        public Guid ModifiedModuleAreaID
        {
            get { return _ModifyModuleAreaID; }
            set
            {
                // Assigning the current value again keeps the cache; every setter below uses the
                // same equality test.
                if (_ModifyModuleAreaID != value)
                {
                    _ModifyModuleAreaID = value;
                    // reset cache
                    _U0 = -1;
                    _UMax = -1;
                    _UMin = -1;
                }
            }
        }

        /// <summary>
        /// Only U0 is reset here, so UMax and UMin keep their cached values.
        /// </summary>
        public double InverterDCDerating
        {
            get { return _InverterDCDerating; }
            set
            {
                if (_InverterDCDerating != value)
                {
                    _InverterDCDerating = value;
                    _U0 = -1;
                }
            }
        }

        /// <summary>
        /// Like InverterDCDerating, a change stales only U0.
        /// </summary>
        public double ShadingFactor
        {
            get { return _ShadingFactor; }
            set
            {
                if (_ShadingFactor != value)
                {
                    _U0 = -1;
                    _ShadingFactor = value;
                }
            }
        }

        /// <summary>
        /// OtherDCDerating and ElectricalDerating stale only UMax.
        /// </summary>
        public double OtherDCDerating
        {
            get { return _OtherDCDerating; }
            set
            {
                if (_OtherDCDerating != value)
                {
                    _UMax = -1;
                    _OtherDCDerating = value;
                }
            }
        }

        public double ElectricalDerating
        {
            get { return _ElectricalDerating; }
            set
            {
                if (_ElectricalDerating != value)
                {
                    _UMax = -1;
                    _ElectricalDerating = value;
                }
            }
        }

        /// <summary>
        /// eta and InverterACDerating stale only UMin.
        /// </summary>
        public double eta
        {
            get { return _eta; }
            set
            {
                if (_eta != value)
                {
                    _UMin = -1;
                    _eta = value;
                }
            }
        }

        public double InverterACDerating
        {
            get { return _InverterACDerating; }
            set
            {
                if (_InverterACDerating != value)
                {
                    _UMin = -1;
                    _InverterACDerating = value;
                }
            }
        }

        public static ProcessModuleAreaFactory Instance
        {
            get { return _instance ?? (_instance = new ProcessModuleAreaFactory()); }
        }

        /// <summary>
        /// All settings and voltages start at -1, so the first read of any voltage runs a
        /// calculation with -1 for each setting not yet assigned.
        /// </summary>
        public ProcessModuleAreaFactory()
        {
            // reset cache
            _U0 = -1;
            _UMax = -1;
            _UMin = -1;
            _ShadingFactor = -1;
            _InverterDCDerating = -1;
            _OtherDCDerating = -1;
            _ElectricalDerating = -1;
            _InverterACDerating = -1;
            _eta = -1;

            _controller = new SimulationFrameworkController();

            InverterDCDerating = -1;
        }

        /// <summary>
        /// -1 marks a voltage as not computed; a computed voltage of exactly -1 is also treated as
        /// missing, so each read of it repeats the dictionary lookup.
        /// </summary>
        private double _U0;

        private double _UMax;

        private double _UMin;

        /// <summary>
        /// Joins the area's ModulfeldId, the ID and the six numbers with '-'; for example, field F,
        /// ID G and values 1 to 6 give "F-G-1-2-3-4-5-6". Doubles use their default ToString, so
        /// the key follows the current culture's number format. Modulflaeche must not be null here,
        /// since ModulfeldId is read from it.
        /// </summary>
        private string CreateKeyFromPruefstellenRequest(PruefstellenDTO pruefstellenDTO)
        {
            String result = String.Empty;
            result += pruefstellenDTO.Modulflaeche.ModulfeldId;
            result += "-" + pruefstellenDTO.ModulId;
            result += "-" + pruefstellenDTO.TLeer;
            result += "-" + pruefstellenDTO.GLeer;
            result += "-" + pruefstellenDTO.TMax;
            result += "-" + pruefstellenDTO.GMax;
            result += "-" + pruefstellenDTO.TMin;
            result += "-" + pruefstellenDTO.GMin;
            return result;
        }

        /// <summary>
        /// Maps each setting onto one DTO field in a fixed order, then refreshes all three cache
        /// fields from the stored or newly computed result.
        /// </summary>
        private void CalcPruefstellen()
        {
            PruefstellenDTO pruefstellenDTO = new PruefstellenDTO();
            pruefstellenDTO.Modulflaeche = Modulflaeche;

            pruefstellenDTO.ModulId = ModifiedModuleAreaID;
            pruefstellenDTO.TLeer = InverterDCDerating;
            pruefstellenDTO.GLeer = ShadingFactor;
            pruefstellenDTO.TMax = OtherDCDerating;
            pruefstellenDTO.GMax = ElectricalDerating;
            pruefstellenDTO.TMin = eta;
            pruefstellenDTO.GMin = InverterACDerating;

            if (_Pruefstellen == null)
            {
                _Pruefstellen = new Dictionary<string, PruefstellenResultsDTO>();
            }
            string key = CreateKeyFromPruefstellenRequest(pruefstellenDTO);
            // The controller runs only for a key that no instance has stored yet.
            if (!_Pruefstellen.ContainsKey(key))
            {
                PruefstellenResultsDTO res = _controller.CalculatePruefstellen(pruefstellenDTO);
                _Pruefstellen.Add(key, res);
            }

            // The result is read from the dictionary in both cases, so a hit and a fresh
            // calculation fill the fields the same way.
            PruefstellenResultsDTO result = _Pruefstellen[key];

            _U0 = result.U0;
            _UMax = result.UMax;
            _UMin = result.UMin;
        }

        /// <summary>
        /// Reading U0 can also refresh UMax and UMin, because CalcPruefstellen overwrites all
        /// three.
        /// </summary>
        public double U0
        {
            get
            {
                if (_U0 == -1)
                {
                    CalcPruefstellen();
                }
                return _U0;
            }
        }

        public double UMax
        {
            get
            {
                if (_UMax == -1)
                {
                    CalcPruefstellen();
                }
                return _UMax;
            }
        }

        public double UMin
        {
            get
            {
                if (_UMin == -1)
                {
                    CalcPruefstellen();
                }
                return _UMin;
            }
        }
    }
}
