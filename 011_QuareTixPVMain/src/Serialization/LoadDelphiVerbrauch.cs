/*
 * Fills a consumption model with consumer lists read from XML files whose paths come from
 * ProgramConfiguration.ConfigInfo. LoadDelphiVerbrauchXml first replaces every list of the
 * KeinPrio, Prio1 and Prio2 groups with a fresh empty one. It then loads the KeinPrio files and,
 * only when Lastabwurf is set, the Prio1 and Prio2 files. Single consumers and load profiles go
 * through LoadSystem(XmlDocument), which hands the parsing to XmlVerbrauchserfassung, while each
 * imported load profile is read as an XElement and converted by ConsumptionXmlSerializer. A file
 * that does not exist is skipped, and its list stays as it was.
 */
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using System.Xml.Linq;
using System.IO;
using QuareTix.PV.Main;
using System.Runtime.CompilerServices;

namespace QuareTix.PV.Main.Serialization
{
    /// <summary>
    /// Holds no state of its own; each method creates its own XmlDocument, so one instance can be
    /// reused for any number of loads.
    /// </summary>
    public class LoadDelphiVerbrauch
    {
        /// <summary>
        /// Diese Methode lädt die Verbraucher aus den XML Dateien
        /// Ist der Lastabwurf aktiviert, werden zusätzlich die Prio Verbraucher gelesen
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void LoadDelphiVerbrauchXml(ref Consumption.VerbrauchModel verbrauchModel)
        {
            // All nine lists are replaced before any file is read. A group whose file is missing
            // therefore ends up empty instead of keeping data from an earlier load, and the Prio
            // groups are empty whenever Lastabwurf is off.
            verbrauchModel.Prio1.Einzelverbraucher = new Consumption.Verbrauchsliste(true);
            verbrauchModel.Prio1.Lastprofil = new Consumption.Verbrauchsliste(true);
            verbrauchModel.Prio1.ImportedLastprofil = new Consumption.Consumption2Calc();
            verbrauchModel.Prio2.Einzelverbraucher = new Consumption.Verbrauchsliste(true);
            verbrauchModel.Prio2.Lastprofil = new Consumption.Verbrauchsliste(true);
            verbrauchModel.Prio2.ImportedLastprofil = new Consumption.Consumption2Calc();
            verbrauchModel.KeinPrio.Einzelverbraucher = new Consumption.Verbrauchsliste(true);
            verbrauchModel.KeinPrio.Lastprofil = new Consumption.Verbrauchsliste(true);
            verbrauchModel.KeinPrio.ImportedLastprofil = new Consumption.Consumption2Calc();
            // The group without priority is loaded in every case; the Prio1 and Prio2 files are
            // read only afterwards, and only if Lastabwurf is true.
            LoadSonstiges(verbrauchModel);
            if (verbrauchModel.Lastabwurf.Value)
            {
                LoadLastAbwurfGruppen(verbrauchModel);
            }
        }

        /// <summary>
        /// Diese Methode lädt die Verbraucher aus den XML-Dateien, wenn kein 
        /// Prio Betrieb ausgewählt wurde
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void LoadSonstiges(Consumption.VerbrauchModel verbrauchModel)
        {
            // One document is reused for both files; each Load replaces its whole content, so the
            // second file never mixes with the first.
            var b = new XmlDocument();
            // With no resolver, external DTDs and entities that a file refers to are not fetched
            // while it is loaded.
            b.XmlResolver = null;

            //Laden der XML-Datei für die Einzelverbraucher in den verbrauchModel.KeinPrio
            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchEinzelKeinLastabwurfPath))
            {
                // File.Exists only guards against a missing file; a file that exists but is not
                // well-formed XML still makes Load throw, which ends the whole loading run.
                b.Load(ProgramConfiguration.ConfigInfo.VerbrauchEinzelKeinLastabwurfPath);
                verbrauchModel.KeinPrio.Einzelverbraucher = LoadSystem(b);
            }

            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchLastKeinLastabwurfPath))
            {
                b.Load(ProgramConfiguration.ConfigInfo.VerbrauchLastKeinLastabwurfPath);
                verbrauchModel.KeinPrio.Lastprofil = LoadSystem(b);
            }

            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchImportedKeinLastabwurfPath))
            {
                // The imported profile is read as an XElement rather than through the shared
                // XmlDocument, because ConsumptionXmlSerializer takes an XElement.
                var xElement = XElement.Load(ProgramConfiguration.ConfigInfo.VerbrauchImportedKeinLastabwurfPath);
                verbrauchModel.KeinPrio.ImportedLastprofil = Consumption.ConsumptionXmlSerializer.XmlToConsumption2Calc(xElement);
            }

            Consumption.Verbrauchsliste rValue = verbrauchModel.KeinPrio.LastSummeW;
        }
        
        /// <summary>
        /// Diese Methode lädt die Verbraucher aus den XML-Dateien, wenn der 
        /// Prio Betrieb ausgewählt wurde
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void LoadLastAbwurfGruppen(Consumption.VerbrauchModel verbrauchModel)
        { 
            // Follows the same steps as LoadSonstiges, once for Prio1 and once for Prio2. Because
            // the method is public it can also be called on its own, and then any list whose file
            // is missing keeps whatever it held before.
            var b = new XmlDocument();
            b.XmlResolver = null;
            //Laden der XML-Datei für die Einzelverbraucher in verbrauchModel.Prio1
            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchEinzelPrio1Path))
            {
                b.Load(ProgramConfiguration.ConfigInfo.VerbrauchEinzelPrio1Path);
                verbrauchModel.Prio1.Einzelverbraucher = LoadSystem(b);
            }
            
            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchLastPrio1Path))
            {
                b.Load(ProgramConfiguration.ConfigInfo.VerbrauchLastPrio1Path);
                verbrauchModel.Prio1.Lastprofil = LoadSystem(b);
            }

            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchImportedPrio1Path))
            {
                var xElement = XElement.Load(ProgramConfiguration.ConfigInfo.VerbrauchImportedPrio1Path);
                verbrauchModel.Prio1.ImportedLastprofil = Consumption.ConsumptionXmlSerializer.XmlToConsumption2Calc(xElement);
            }

            //Laden der XML-Datei für die Einzelverbraucher in verbrauchModel.Prio2
            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchEinzelPrio2Path))
            {
                b.Load(ProgramConfiguration.ConfigInfo.VerbrauchEinzelPrio2Path);
                verbrauchModel.Prio2.Einzelverbraucher = LoadSystem(b);
            }

            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchLastPrio2Path))
            {
                b.Load(ProgramConfiguration.ConfigInfo.VerbrauchLastPrio2Path);
                verbrauchModel.Prio2.Lastprofil = LoadSystem(b);
            }

            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchImportedPrio2Path))
            {
                var xElement = XElement.Load(ProgramConfiguration.ConfigInfo.VerbrauchImportedPrio2Path);
                verbrauchModel.Prio2.ImportedLastprofil = Consumption.ConsumptionXmlSerializer.XmlToConsumption2Calc(xElement);
            }

            Consumption.Verbrauchsliste rValue = verbrauchModel.Prio1.LastSummeW;
            rValue = verbrauchModel.Prio2.LastSummeW;
        }

        /// <summary>
        /// Diese Methode liest Verbrauchergruppen aus der XML-Datei für das Lastprofil ohne Lastabwurf aus
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public Consumption.Verbrauchsliste LoadSystem(string plant)
        {
            // Always reads the configured load-profile path of the group without priority. There
            // is no File.Exists check here, so a missing file makes Load throw instead of giving
            // an empty list.
            var b = new XmlDocument();
            b.XmlResolver = null;
            //Laden der XML-Verbraucherliste
            b.Load(ProgramConfiguration.ConfigInfo.VerbrauchLastKeinLastabwurfPath);
            var rValue = LoadSystem(b);
            return rValue;
        }

        /// <summary>
        /// Diese Methode liest Verbrauchergruppen aus dem XML-Dokument aus
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public Consumption.Verbrauchsliste LoadSystem(XmlDocument plant)
        {
            // A new list is created on every call, so the groups filled by the loaders never share
            // one instance.
            var rValue = new Consumption.Verbrauchsliste(false);
            var service = new Calculation.XmlVerbrauchserfassung();
            // GetVerbrauchserfassungFromXML does the actual parsing of the document; ToList
            // materializes its result before AddRange copies the items into the new list.
            rValue.AddRange(service.GetVerbrauchserfassungFromXML(plant).ToList());
            return rValue;
        }
    }
}
