/*
 * Imports, lists, deletes and translates stored consumption profiles, which are kept in the
 * database as GZip-compressed blobs of raw doubles. ImportCsvFile reads a file through
 * ConsumptionFileReader, packs the values into bytes, compresses them and saves a new record.
 * GetAllConsumptionProfiles and GetProfileArrayForId reverse this through GetValuesFromBlob. Each
 * public method resolves its own ConsumptionDbContext and disposes it before leaving. The two
 * translation dictionaries are built on first use and then kept on the instance, mapping fixed
 * profile ids to localized resource strings.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using QuareTix.PV.Calculation.Properties;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.DB;
using QuareTix.PV.ViewModels;

using AutoMapper;
using QuareTix.PV.IoC;

namespace QuareTix.PV.Calculation
{
    public class ConsumptionService
    {
        /// <summary>
        /// Byte width of a double, used both to pack values into the blob and to size the
        /// decompression buffer, so both directions share one layout.
        /// </summary>
        private static int NumberOfBytesPerDouble = 8;

        // the avoid the translation, the translations of the preconfigured profiles are done by fix ids
        Dictionary<Guid, string> _translateTableName;
        /// <summary>
        /// Like _translateTableName, this is null until the first call of its translate method
        /// builds it, and it is reused afterwards.
        /// </summary>
        Dictionary<Guid, string> _translateTableComments;

        /// <summary>
        /// Because this is an iterator, the context is resolved only when enumeration starts and
        /// stays open until enumeration ends or the enumerator is disposed. The mapping is created
        /// again on every enumeration.
        /// </summary>
        public IEnumerable<ConsumptionViewModelItem> GetAllConsumptionProfiles()
        {
            using (ConsumptionDbContext entitis = IoCFactory.Resolve<ConsumptionDbContext>())
            {
                // define mapping
                Mapper.CreateMap<ImportedConsumption, ConsumptionViewModelItem>();

                // get all profiles
                var profiles = from profile in entitis.ImportedConsumptions
                               orderby profile.Name
                               select profile;

                var items = new List<ConsumptionViewModelItem>();

                foreach (var profile in profiles)
                {
                    // map the profiles with auto mapper
                    ConsumptionViewModelItem vm = Mapper.Map<ImportedConsumption, ConsumptionViewModelItem>(profile);

                    // calculate total consumption
                    var values = this.GetValuesFromBlob(profile.Values, profile.NoOfValues);
                    // The mean value divided by 1000, times 8760 hours in a year. For example,
                    // values averaging 500 give 500 / 1000 * 8760 = 4380. A profile with no values
                    // gives 0.0 / 0, which is NaN.
                    vm.TotalConsumption= vm.TotalConsumptionCalculated = Math.Round(values.Sum() / (1000 * (values.Count())) * 8760, 0);

                    // translate
                    vm.Name = this.TranslateFromId(vm.Id, vm.Name); 
                    vm.Description = this.TranslateDescriptionFromId(vm.Id, vm.Description); 

                    // return profile
                    yield return vm;
                }
            }
        }

        /// <summary>
        /// When no profile has this id the method returns without saving; otherwise it deletes the
        /// record and saves.
        /// </summary>
        public void DeleteConsumptionProfile(Guid id)
        {
            using (ConsumptionDbContext entitis = IoCFactory.Resolve<ConsumptionDbContext>())
            {
                var profile = (from p in entitis.ImportedConsumptions
                               where p.ID.Equals(id)
                               select p).FirstOrDefault();

                if (profile == null) return;
                entitis.DeleteObject(profile);
                entitis.SaveChanges();
            }
        }

        public void ImportCsvFile(ConsumptionImportViewModel cvm)
        {
            using (ConsumptionDbContext entities = IoCFactory.Resolve<ConsumptionDbContext>())
            {
                // Scales per-interval values to an hourly basis: a 15-minute interval gives 60 /
                // 15 = 4. For units 0 and 1 this scaling is skipped and the factor stays 1.
                double factTimeIntervall = 60.0 / cvm.Intervalls[cvm.SelectedIntervall];

                if (cvm.SelectedUnit == 0 || cvm.SelectedUnit == 1)
                {
                    factTimeIntervall = 1;
                }

                // For example, a UnitFactor of 1 with a 15-minute interval and a unit other than 0
                // or 1 gives 1 * 4 = 4.
                double factActual = cvm.UnitFactor * factTimeIntervall;  // important the wh have to be converted in wh per 6 min !

                var fileReader = new ConsumptionFileReader(cvm.FileName, cvm.Intervalls[cvm.SelectedIntervall], factActual, cvm.NoOfDays[cvm.SelectedNoOfDay]);
                fileReader.NumberFormat = cvm.NumberFormats[cvm.SelectedNumberFormat];
                // The reader appends its errors to the view model's own list. Clearing it first
                // means only this import's errors are shown, and a non-empty list afterwards stops
                // the import before anything is saved.
                cvm.ImportErrorMessges.Clear();
                fileReader.ErrorList = cvm.ImportErrorMessges;

                double[] consumptions = fileReader.ReadContent().ToArray();

                // if there were errors -> return
                if (fileReader.ErrorList.Count > 0) return;
      
                var import = entities.NewImportedConsumption();
                import.IsUserDefined = true;
                import.Name = cvm.Name;
                import.Intervall = cvm.Intervalls[cvm.SelectedIntervall];
                import.Description = cvm.Description;


                // For example, 35040 values need 35040 * 8 = 280320 bytes.
                var noOfBytes = consumptions.Length * NumberOfBytesPerDouble;

                byte[] byteConsumptions = new byte[noOfBytes];

                // Copies the doubles' raw bytes in machine byte order. GetValuesFromBlob turns
                // them back into doubles the same way.
                Buffer.BlockCopy(consumptions, 0 , byteConsumptions, 0, noOfBytes);

                using (MemoryStream ms = new MemoryStream())
                {
                    using (GZipStream gzip = new GZipStream(ms, CompressionMode.Compress))
                    {
                        gzip.Write(byteConsumptions, 0, byteConsumptions.Length);
                        // Closing the gzip stream writes the last compressed data into ms, so this
                        // must happen before the buffer is taken.
                        gzip.Close();
                    }
                    // GetBuffer returns the stream's underlying array, which can be longer than
                    // the compressed data. GetValuesFromBlob only decompresses the bytes it needs.
                    var byteArray= ms.GetBuffer();
                    import.Values = byteArray;

                    entities.AddToImportedConsumptions(import);
                    entities.SaveChanges();

                    // The id assigned by the save is written back so the caller can refer to the
                    // new profile.
                    cvm.Id = import.ID;
                }
            }
        }

        /// <summary>
        /// FirstOrDefault returns null when no profile has this id, so the next access then throws
        /// a NullReferenceException.
        /// </summary>
        public double[] GetProfileArrayForId(Guid id) 
        {
            using (ConsumptionDbContext entities = IoCFactory.Resolve<ConsumptionDbContext>())
            {
                var selected = (from consumptions in entities.ImportedConsumptions
                               where consumptions.ID.Equals(id)
                               select consumptions).FirstOrDefault();

                return GetValuesFromBlob(selected.Values, selected.NoOfValues);
            }
        }

        /// <summary>
        /// Unknown ids fall back to the given name.
        /// </summary>
        public string TranslateFromId(Guid id, string name)
        {
            string result= name;
           
            // check if table has already been initialized -> if not do it
            if (_translateTableName == null)
            {
                 _translateTableName = new   Dictionary<Guid,string>();

                _translateTableName.Add(new Guid(ConsumptionConsts.ContentGo), Resource.RS_GO);
            
                _translateTableName.Add(new Guid(ConsumptionConsts.ContentG1), Resource.RS_G1);
                _translateTableName.Add(new Guid(ConsumptionConsts.ContentG2), Resource.RS_G2);
                _translateTableName.Add(new Guid(ConsumptionConsts.ContentG3), Resource.RS_G3);
                _translateTableName.Add(new Guid(ConsumptionConsts.ContentG4), Resource.RS_G4);

                _translateTableName.Add(new Guid(ConsumptionConsts.ContentG5), Resource.RS_G5);
                _translateTableName.Add(new Guid(ConsumptionConsts.ContentG6), Resource.RS_G6);
                _translateTableName.Add(new Guid(ConsumptionConsts.ContentH0), Resource.RS_H0);
                _translateTableName.Add(new Guid(ConsumptionConsts.ContentL0), Resource.RS_L0);
                _translateTableName.Add(new Guid(ConsumptionConsts.ContentL1), Resource.RS_L1);
                _translateTableName.Add(new Guid(ConsumptionConsts.ContentL2), Resource.RS_L2);

                _translateTableName.Add(new Guid(ConsumptionConsts.ContentHeatpump), Resource.RS_Wärmepumpe);
                _translateTableName.Add(new Guid(ConsumptionConsts.ContentH2Persons), Resource.RS_2Personenhaushalt);
                _translateTableName.Add(new Guid(ConsumptionConsts.ContentH1Person), Resource.RS_1Personenhaushalt);
                _translateTableName.Add(new Guid(ConsumptionConsts.ContentH2Personen1Child), Resource.RS_2PersonenMitEinemKind);
                _translateTableName.Add(new Guid(ConsumptionConsts.ContentH2Personen2Child), Resource.RS_2PersonenMit2Kindern);
            }

            // TryGetValue sets result to null on a miss, so the fallback returns the parameter
            // rather than result.
            if (_translateTableName.TryGetValue(id, out result )) {
                return result;
            }
            else
            {
                return name;
            }

        }

        /// <summary>
        /// Only the ids added below get a localized description. ContentH0 is in both this table
        /// and the name table.
        /// </summary>
        public string TranslateDescriptionFromId(Guid id, string comment)
        {
            string result = comment;

            // check if table has already been initialized -> if not do it
            if (_translateTableComments == null)
            {
                _translateTableComments = new Dictionary<Guid, string>();

                _translateTableComments.Add(new Guid(ConsumptionConsts.ContentGCombined), Resource.RS_Profile_G1_G6);
                _translateTableComments.Add(new Guid(ConsumptionConsts.ContentLGoverment), Resource.RS_Verwaltungseinrichtungen);
                _translateTableComments.Add(new Guid(ConsumptionConsts.ContentLRestaurant), Resource.RS_Abendgaststätten);
                _translateTableComments.Add(new Guid(ConsumptionConsts.ContentLWaste), Resource.RS_Klaeranlagen);
                _translateTableComments.Add(new Guid(ConsumptionConsts.ContentLBarber), Resource.RS_Laden_Friseur);

                _translateTableComments.Add(new Guid(ConsumptionConsts.ContentLOven), Resource.RS_mit_Backstube);
                _translateTableComments.Add(new Guid(ConsumptionConsts.ContentLMovies), Resource.RS_zB_Kinos);
                _translateTableComments.Add(new Guid(ConsumptionConsts.ContentLFarms), Resource.RS_L1_und_L2);
                _translateTableComments.Add(new Guid(ConsumptionConsts.ContentLFarm), Resource.RS_Nebenerwerbsviehzucht);
                _translateTableComments.Add(new Guid(ConsumptionConsts.ContentLFarmTwo), Resource.RS_Landwirtschaftsbetriebe);

                _translateTableComments.Add(new Guid(ConsumptionConsts.ContentH0), Resource.RS_Normjahr_2011);
            }
            
            if (_translateTableComments.TryGetValue(id, out result))
            {
                return result;
            }
            else
            {
                return comment;
            }
        }

        /// <summary>
        /// Decompresses into a buffer sized from the stored value count and reinterprets it as
        /// doubles. The loop is needed because a single Read may return fewer bytes than requested.
        /// </summary>
        private double[] GetValuesFromBlob(byte[] byteArray, int noOfValues)
        {
            using (MemoryStream ms = new MemoryStream(byteArray))
            {
                using (GZipStream gzip = new GZipStream(ms, CompressionMode.Decompress))
                {

                    var unCompressedArray = new byte[noOfValues * NumberOfBytesPerDouble];

                    int totalRead = 0;
                    while (totalRead < unCompressedArray.Length)
                    {
                        int read = gzip.Read(unCompressedArray, totalRead, unCompressedArray.Length - totalRead);
                        // A zero read means the compressed data has ended. Any part of the buffer
                        // not filled stays zero, so missing values come back as 0.0.
                        if (read == 0) break;
                        totalRead += read;
                    }

                    var valueArray= new double[noOfValues];
                   
                    // Reverses the BlockCopy in ImportCsvFile, turning each group of 8 bytes back
                    // into one double.
                    Buffer.BlockCopy(unCompressedArray, 0, valueArray, 0, valueArray.Length*NumberOfBytesPerDouble);

                    return valueArray;
                }
            }
        }
    }
}
