using System.Collections.Generic;
using mnd_70;

namespace QuareTix.MeteoSyn
{
    /// <summary>
    /// Meteonorm data
    /// </summary>
    public abstract class MeteonormData
    {
        
        /// <summary>
        /// Meteonorm hours
        /// </summary>
        public mnd_class1.f8763_4s hours;

        
        /// <summary>
        /// Nach der Bestimmung gibt MN7 besondere Werte zurück, die mit den
        /// Datenreihen übereinstimmen, die mit calc importiert werden oder aus
        /// der Datenbank kommen.
        /// </summary>
        public mnd_class1.impdata import;

        /// <summary>
        /// Meteonom minute values
        /// </summary>
        public mnd_class1.f525602_4s minutes;

        /// <summary>
        /// Keyed by float because the error code is read straight from a float cell of the DLL
        /// result.
        /// </summary>
        protected readonly Dictionary<float, string> errorMsg;

        /// <summary>
        /// Fehlercodes
        /// </summary>
        /// <returns></returns>
        /// <remarks>error=0 -> no MN7 warning-message on exit / no error occurred.<br/>error=1 ->
        /// no digital relief on (i,n)put. calculated irradiation might be wrong at this place.<br/>
        /// error=2 -> irradiation database does not exist. <br/>error=3 -> no valid meteorological
        /// data found for this place and you specified the usage of only valid data. <br/>error=4
        /// -> no meteorological data found for this place and also no climatological data in bordering
        /// boxes.<br/>error=5 -> no measured data set for this place. ONLY an average calcluation
        /// was performed. takeover all selected parameters to<br/>fd(..) > import. optimize_radi
        /// needs fd(1..12,n+2)=5 to perform its calculation. use set_input_import and reset flag.
        /// <br/>error=6 -> no valid data found for this site, no climatological data found on model
        /// locations, doesnt exist. an automatically test on 5 surrounding locations was successfully
        /// performed. <br/>error=7 -> no reference file with locations found. sala33.mnd should
        /// be in the MN7 dir.<br/>error=8 -> the locationfile does not contain the index number
        /// found in the input file. <br/>error=9 -> the locationfiles of the process and in the
        /// databases dont match up. update both files .<br/>error=10 -> the locationfile does not
        /// contain the index number found in the input file. reference file error!<br/>error=11
        /// -> specified climatological data for this month is not in the database file. <br/>error=12
        /// -> too much neighboured locations doesnt contain items in the required climatological
        /// database file, no values could be found. <br/>error=101 -> minute-alpha file not available.
        /// performed an hourly calculation. use mnd_read_meteo_input file and mgardazo to provide
        /// calculation of minutes.</remarks>
        public abstract double ErrorCode { get; }

        public abstract string ErrorMessage{ get; }

        public abstract int GEndYear { get; }

        public abstract double GMean { get; }

        public abstract int GStartYear { get; }

        public abstract double TMean { get; }

        /// <summary>
        /// The import field is a struct, so it is initialised here. Rows 0 to 3, irradiation,
        /// temperature, F and H, are set to -999.
        /// </summary>
        public MeteonormData()
        {
            // The codes match those listed in the remarks on ErrorCode. Any code not in this table
            // is reported by ErrorMessage as an unexpected error.
            errorMsg = new Dictionary<float, string>
                       {
                           {0, "no error occurred."},
                           {1, "no digital relief on input.calculated irradiation may be failure."},
                           {2, "irradiation database does not exist."},
                           {3, "no valid measured records for this location found."},
                           {4,
                               "no valid records for this place and no climatological data found in surrounding boxes."},
                           {5,
                               "no valid records measured for this location. only an average is calculated. applying to fd(..) of import. optimize_radi needs fd(1..12,n+2)=5. use set_input_import. reset."},
                           {6,
                               "no valid data found for this location.no climatological data can be referenced. 5 surrounding location tests applied."
                           },
                           {7, "not found location ref. file. check sala33.mnd in directory."},
                           {8, "location file does not contain the index-number found in input file"},
                           {9, "the location file in process and the databases are incompatible."},
                           {10, "location file does not contain the index-number found in input file."},
                           {11, "not found requested climatological database."},
                           {12,
                               "used surrounding location databases do not contain clima database of requested information. no clima values."
                           },
                           {101, "minute alpha file not available. performed an hourly calculation."},
                           {-999, "calculation was not performed because of a minor error."}
                       };
            import.Initialize();
            // Only rows 0 to 3 are cleared, so any other rows keep whatever Initialize left in
            // them.
            for (var i = 0; i <= 3; i++)
                for (var j = 0; j <= 11; j++)
                    import.fd[i, j] = -999;
        }
    }
}
