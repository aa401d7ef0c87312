/*
 * Gives one fixed string name to each signal of the energy balance, as static readonly fields of
 * the nested Signal class. Every value is exactly the text of its field's name. The type parameter
 * T is not used by these members. Each closed type such as GenericTypes<int>.Signal still gets its
 * own copy of the fields, but all copies hold the same strings.
 */
namespace QuareTix.SimulationLibrary
{
    /// <summary>
    /// Shared names of the balance signals (state variables of the energy balance); each name is
    /// the plain name of its field.
    /// </summary>
    public static class GenericTypes<T>
    {
        /// <summary>
        /// The fields are static readonly rather than const, so code in other assemblies reads the
        /// values at run time instead of compiling them in. They cannot be reassigned after type
        /// initialisation.
        /// </summary>
        public static class Signal
        {
            /// <summary>
            /// Signals with the Meteo prefix, in alphabetical order.
            /// </summary>
            public static readonly string MeteoAufstaenderung = "MeteoAufstaenderung";
            public static readonly string MeteoReflexion = "MeteoReflexion";
            public static readonly string MeteoSpektrumsAbweichung = "MeteoSpektrumsAbweichung";
            public static readonly string MeteoStrahlungIn = "MeteoStrahlungIn";
            public static readonly string MeteoStrahlungOut = "MeteoStrahlungOut";
            public static readonly string MeteoVerschattung = "MeteoVerschattung";
            /// <summary>
            /// Signals with the PV prefix, also in alphabetical order. Any new name must be spelled
            /// exactly as it is matched elsewhere.
            /// </summary>
            public static readonly string PVAbregelungACLeistungVerlust = "PVAbregelungACLeistungVerlust";
            public static readonly string PVAbregelungDCLeistungVerlust = "PVAbregelungDCLeistungVerlust";
            public static readonly string PVAbregelungDCStromVerlust = "PVAbregelungDCStromVerlust";
            public static readonly string PVAbregelungTrackingbereichVerlust = "PVAbregelungTrackingbereichVerlust";
            public static readonly string PVDiodenVerlust = "PVDiodenVerlust";
            public static readonly string PVErzeugteEnergie = "PVErzeugteEnergie";
            public static readonly string PVGlobalstrahlung = "PVGlobalstrahlung";
            public static readonly string PVMismatchUserVerlust = "PVMismatchUserVerlust";
            public static readonly string PVMismatchVerschaltungVerlust = "PVMismatchVerschaltungVerlust";
            public static readonly string PVModulverschattungsVerlust = "PVModulverschattungsVerlust";
            public static readonly string PVMoeglicheEnergie = "PVMoeglicheEnergie";
            public static readonly string PVNennEnergie = "PVNennEnergie";
            public static readonly string PVSTCKonversion = "PVSTCKonversion";
            public static readonly string PVStringVerkabelungVerlust = "PVStringVerkabelungVerlust";
            public static readonly string PVTeillastVerlust = "PVTeillastVerlust";
            public static readonly string PVTemperaturVerlust = "PVTemperaturVerlust";
            public static readonly string PVVerlustDCVerkabelung = "PVVerlustDCVerkabelung";
            public static readonly string PVVerlustMPPAnpassung = "PVVerlustMPPAnpassung";
            public static readonly string PVVerschmutzung = "PVVerschmutzung";
            /// <summary>
            /// Signals with the WR prefix.
            /// </summary>
            public static readonly string WREingangsEnergie = "WREingangsEnergie";
            public static readonly string WREingespeisteEnergie = "WREingespeisteEnergie";
            public static readonly string WRVerlustACVerkabelung = "WRVerlustACVerkabelung";
            public static readonly string WRVerlustAbweichungUVonUnenn = "WRVerlustAbweichungUVonUnenn";
            public static readonly string WRVerlustDCACWandlung = "WRVerlustDCACWandlung";
            public static readonly string WRVerlustEigenverbrauch = "WRVerlustEigenverbrauch";
            /// <summary>
            /// This name and its value contain the non-ASCII character 'ä', so anything that
            /// stores, sends or compares it must keep the Unicode text unchanged.
            /// </summary>
            public static readonly string WRVerlustZusätzlicheAbregelung = "WRVerlustZusätzlicheAbregelung";
        }
    }
}
