/*
 * Collects notices raised while a project loads and turns them into a list of Error entries for
 * the user. A single lazily created instance is shared through Instance, and loading code sets
 * flags on it. GetHints later reads those flags and also checks whether the economy zip file
 * exists on disk. Reset clears only the flags and the stored meteo name; the zip hint disappears
 * only after DeleteEconomyNaZip removes the file.
 */
namespace QuareTix.PV.Main.ErrorHandling
{
    class ProjectLoadHints
    {
        /// <summary>
        /// Name passed to SetMeteoDataReplaced and inserted into the meteo hint text; it is null
        /// until one of the setters or Reset assigns it.
        /// </summary>
        string replacedMeteoName;
        static ProjectLoadHints instance;
        bool meteoDataReplaced;
        bool oldProjectData;

        public bool MeteoDataReplaced
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get { return meteoDataReplaced; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            private set { meteoDataReplaced = value; }
        }

        public bool OldProjectData
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get { return oldProjectData; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set { oldProjectData = value; }
        }

        /// <summary>
        /// Sets the flag and remembers the name together, so a meteo hint always carries the name
        /// from the latest call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void SetMeteoDataReplaced(string a)
        {
            MeteoDataReplaced = true;
            replacedMeteoName = a;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void ResetMeteoDataReplaced()
        {
            MeteoDataReplaced = false;
            replacedMeteoName = string.Empty;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void DeleteEconomyNaZip()
        {
            // Checking first avoids calling Delete when there is no file.
            if (System.IO.File.Exists(QuareTix.PV.Main.ProgramConfiguration.ConfigInfo.EconomyNaZipPath))
            {
                System.IO.File.Delete(QuareTix.PV.Main.ProgramConfiguration.ConfigInfo.EconomyNaZipPath);
            }
        }

        public static ProjectLoadHints Instance
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                // Created on first access, so all callers share the same flags until Reset clears
                // them.
                if (instance == null)
                {
                    instance = new ProjectLoadHints();
                }
                return instance;
            }
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public System.Collections.Generic.List<QuareTix.PV.Contracts.Error> GetHints()
        {
            // A new list is built on each call, holding up to three entries in a fixed order:
            // meteo replacement, old project data, then the economy zip hint.
            var errors = new System.Collections.Generic.List<QuareTix.PV.Contracts.Error>();
            if (MeteoDataReplaced)
                errors.Add(new QuareTix.PV.Contracts.Error(string.Format(QuareTix.PV.Main.ErrorHandling.ErrorMessages.MeteoDataErsetzt, replacedMeteoName), QuareTix.PV.Contracts.ErrorType.ReplacementOfInformation));
            if (OldProjectData)
                errors.Add(new QuareTix.PV.Contracts.Error(QuareTix.PV.Main.ErrorHandling.ErrorMessages.AlteProjektDaten, QuareTix.PV.Contracts.ErrorType.UserHint));
            // This hint depends on the file and not on a flag, so Reset does not remove it and
            // DeleteEconomyNaZip does.
            if (System.IO.File.Exists(QuareTix.PV.Main.ProgramConfiguration.ConfigInfo.EconomyNaZipPath))
            {
                errors.Add(new QuareTix.PV.Contracts.Error(QuareTix.PV.Main.Properties.Resources.RS_WebbasierteWirtschaftlichkeitWeg, QuareTix.PV.Contracts.ErrorType.UserHint));
            }
            return errors;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void Reset()
        {
            // The economy zip file is left on disk here, so its hint can still appear after a
            // reset.
            MeteoDataReplaced = false;
            OldProjectData = false;
            replacedMeteoName = string.Empty;
        }
    }
}
