/*
 * Copies product data from an Access database, read through the Jet OLE DB provider, into the
 * entity context: companies, grid-connected inverters and PV modules. Each row is matched to a
 * product by its GUID column and either updated in place or created. ImportFromAccess handles the
 * three tables in that order and saves after each one, so inverter and module rows can find their
 * manufacturer among the companies already stored. ImportEnhancedData works on a second Access
 * file that it is given: it links existing modules and inverters to one certificate, copies a
 * parallel-operation value onto inverters, removes some inverters by name, and then saves once.
 * For each company, inverter and module that ImportFromAccess processes, a progress event goes to
 * the handler the caller passed in.
 */
using System;
using System.Diagnostics;
using System.Data;
using System.Data.OleDb;
using System.Linq;
using System.Collections.Generic;
using System.Data.Objects.DataClasses;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.DB.Version20;
using System.Data.Objects;

namespace QuareTix.PV.DB
{
    /// <summary>
    /// Holds one context and one file path for its whole lifetime, and the context gathers tracked
    /// changes across calls until each SaveChanges writes them.
    /// </summary>
    public class AccessImporter30
    {
        #region fields
        /// <summary>
        /// Access file read by ImportFromAccess. ImportEnhancedData does not use it and opens the
        /// path passed to it instead.
        /// </summary>
        private readonly string _dbfile;
        /// <summary>
        /// Entity context supplied by the caller. Every lookup, addition and deletion goes through
        /// it, and nothing is written until the SaveChanges calls in the two import methods.
        /// </summary>
        private readonly PvDbContext _context;
        /// <summary>
        /// Inverter IDs that the netSTORE deletion at the end of ImportEnhancedData leaves alone.
        /// The constructor fills the list once, and nothing changes it afterwards.
        /// </summary>
        private List<Guid> _netGridfilter;

        #endregion

        #region ctr
        public AccessImporter30(PvDbContext pvEntities, string mdbFile)
        {
            // Twenty fixed IDs are listed. Code only reads them through Contains, so their order
            // does not matter, and an inverter whose ID is listed is kept even when its name
            // contains netSTORE.
            _netGridfilter = new List<Guid>();
            _netGridfilter.Add(new Guid("71ed0f85-7eb6-4923-b542-313625f9f3b1"));
            _netGridfilter.Add(new Guid("f96b0a80-fbc8-4510-b00b-445fd31a8c83"));
            _netGridfilter.Add(new Guid("23ff5438-5b58-4372-9de0-501e8708b7a7"));
            _netGridfilter.Add(new Guid("816c93dd-2b3a-4f67-9ed2-6d71e17e33eb"));
            _netGridfilter.Add(new Guid("7d2f34b3-fc1b-414f-92fa-7d533be5a3b0"));
            _netGridfilter.Add(new Guid("5156ab17-d78a-411c-855f-91c68f5e346c"));
            _netGridfilter.Add(new Guid("12b92c4f-ee9d-48fa-9d68-95113b2f36fa"));
            _netGridfilter.Add(new Guid("bd152243-a574-4365-b7c7-9c4acdbb4952"));
            _netGridfilter.Add(new Guid("501da385-3b35-42b7-9c36-9ca6b3c559eb"));
            _netGridfilter.Add(new Guid("a1207778-c266-4eaf-9693-a376f8d485c8"));
            _netGridfilter.Add(new Guid("5ea89b73-8fab-4cb7-85c5-a7bebcd9d6bb"));
            _netGridfilter.Add(new Guid("f44ca0a5-9289-4eb5-882b-b032375840ae"));
            _netGridfilter.Add(new Guid("a4dfaeaf-544a-4ecf-854e-b18b3ec1223b"));
            _netGridfilter.Add(new Guid("4cffe04d-1085-4431-8ab7-b756cdb4f46d"));
            _netGridfilter.Add(new Guid("fa84f6c0-2aa0-49b9-954c-b7a024344c20"));
            _netGridfilter.Add(new Guid("b423722e-4e57-4e02-9556-cd6520f6effa"));
            _netGridfilter.Add(new Guid("0de71077-f11f-403d-81f8-d158bad3aa80"));
            _netGridfilter.Add(new Guid("77eea4d5-2831-494f-8e2d-d9eefce8eec9"));
            _netGridfilter.Add(new Guid("9812f3a3-5e44-420d-90f4-df2e633adee5"));
            _netGridfilter.Add(new Guid("dac827d5-2e82-4285-af16-eb57d752f752"));

            // Only the reference is stored, so the caller keeps ownership of the context and must
            // keep it alive while the importer is used.
            _context = pvEntities;
            _dbfile = mdbFile;
        }
        #endregion

        #region public

        /// <summary>
        /// Progress callback for the current import. Each public import method overwrites it, and
        /// while it is null RaiseVersionUpdateServiceMessage sends nothing.
        /// </summary>
        private AlsavexUpdateEventHandler AlsavexUpdateEventHandler1 { get; set; }

        /// <summary>
        /// Adds data from the given Access file only to products already in the context. A row
        /// whose GUID matches no stored product is skipped, so nothing is created here apart from
        /// certificate links. The handler is stored, but this method raises no progress event.
        /// </summary>
        public void ImportEnhancedData(string usMdbFile, AlsavexUpdateEventHandler alsavex_UpdateEventHandler)
        {
            AlsavexUpdateEventHandler1 = alsavex_UpdateEventHandler;

            //
            // import modules
            //
            const string sConnection = @"Provider=Microsoft.JET.OLEDB.4.0;Data Source=" + "{0}";
            string sSql;

            // The path goes straight into the Data Source part of the connection string.
            string oleDbConnectionString = string.Format(sConnection, usMdbFile);
            // The connection is never opened explicitly. Each OleDbDataAdapter.Fill opens it for
            // its query and closes it again, because it was closed beforehand.
            var conn = new OleDbConnection(oleDbConnectionString);

            sSql = "SELECT * FROM SOLAR_DELPHI";
            var dbadapterMOD4 = new OleDbDataAdapter(sSql, conn);
            dbadapterMOD4.SelectCommand.CommandText = sSql;
            DataSet us_ds = new DataSet();

            // A fresh DataSet is filled for each query, so Tables[0] holds only that query's rows.
            dbadapterMOD4.Fill(us_ds);


            // The certificate is looked up once and reused for every module and inverter below, so
            // each of them is linked to this same entity.
            var cert = _context.CertificateSet.FirstOrDefault(pcc => (pcc.ID).Equals(DBProductTypeInfo.CecCertificateId));

            foreach (DataRow dataRow in us_ds.Tables[0].Rows)
            {
                // new Guid throws when the GUID column does not hold GUID text. That leaves the
                // method before its SaveChanges.
                var guid = new Guid(dataRow[PvsolDb20Structure._DB_GUID].ToString());
                var module = _context.Products.OfType<Products_PVModule>().FirstOrDefault(p => (p.ID).Equals(guid));
                // Only modules already stored are touched. A row for an unknown GUID is skipped
                // without a message.
                if (module == null)
                    continue;
                // Load pulls the module's stored certificate links into memory. Without it, the
                // FirstOrDefault below would search an incomplete collection, and a second link to
                // the same certificate could be added.
                module.ProductCertificates.Load();
                var productCertificate = module.ProductCertificates.FirstOrDefault(pcc => ((pcc.Certificates).Equals(cert)));
                // A link is created only when none to this certificate exists, so repeating the
                // import adds no duplicate for products already linked and saved.
                if (productCertificate == null)
                {
                    productCertificate = new ProductCertificate();
                    productCertificate.ID = Guid.NewGuid();
                    productCertificate.Certificates = cert;
                    productCertificate.Products = module;
                    productCertificate.UpdatedAt = DateTime.Now;
                    _context.ProductCertificateSet.AddObject(productCertificate);
                }
            }


            // Same linking as for modules, here for inverters from the inverter table of the same
            // file.
            sSql = "SELECT * FROM SOLAR_DELPHI_WR";
            dbadapterMOD4 = new OleDbDataAdapter(sSql, conn);
            dbadapterMOD4.SelectCommand.CommandText = sSql;
            us_ds = new DataSet();

            dbadapterMOD4.Fill(us_ds);


            foreach (DataRow dataRow in us_ds.Tables[0].Rows)
            {
                var guid = new Guid(dataRow[PvsolDb20Structure._DB_GUID].ToString());
                var invter = _context.Products.OfType<Products_PVInvGridConn>().FirstOrDefault(p => (p.ID).Equals(guid));
                if (invter == null)
                    continue;
                invter.ProductCertificates.Load();
                var productCertificate = invter.ProductCertificates.FirstOrDefault(pcc => ((pcc.Certificates).Equals(cert)));
                if (productCertificate == null)
                {
                    productCertificate = new ProductCertificate();
                    productCertificate.ID = Guid.NewGuid();
                    productCertificate.Certificates = cert;
                    productCertificate.Products = invter;
                    productCertificate.UpdatedAt = DateTime.Now;
                    _context.ProductCertificateSet.AddObject(productCertificate);
                }
            }


            // This table supplies only the parallel-operation value for each inverter.
            sSql = "SELECT * FROM SOLAR_DELPHI_WR_KENNLINIE";
            dbadapterMOD4 = new OleDbDataAdapter(sSql, conn);
            dbadapterMOD4.SelectCommand.CommandText = sSql;
            us_ds = new DataSet();

            dbadapterMOD4.Fill(us_ds);


            foreach (DataRow dataRow in us_ds.Tables[0].Rows)
            {
                var guid = new Guid(dataRow[PvsolDb20Structure._DB_GUID].ToString());
                var inverter = _context.Products.OfType<Products_PVInvGridConn>().FirstOrDefault(p => (p.ID ).Equals(guid));
                if (inverter != null)
                {
                    // A NULL in the parallel-operation column becomes 0. Any other value is
                    // converted to int, so 2 stays 2.
                    if (dataRow[PvsolDb20Structure._DB_ParallelBetrieb] == DBNull.Value)
                        inverter.ParalellOperating = 0;
                    else
                    {
                        inverter.ParalellOperating = Convert.ToInt32(dataRow[PvsolDb20Structure._DB_ParallelBetrieb]);
                    }
                }
                else
                {
                    // A row naming no stored inverter only writes its type column to the debug
                    // output, and nothing is changed for it.
                    Debug.WriteLine(dataRow[PvsolDb20Structure._DB_Typ].ToString());
                }
            }

            // Deferred query that runs when the foreach starts. It matches inverters whose name
            // contains netSTORE and whose ID is not among the constructor's fixed IDs.
            var products = _context.Products.OfType<Products_PVInvGridConn>().Where(n => n.Name.Contains("netSTORE") && !_netGridfilter.Contains(n.ID));
            foreach (var product in products)
            {
                // DeleteObject only marks the product for deletion. The single SaveChanges below
                // writes the deletions together with the certificate links and parallel-operation
                // values.
                _context.DeleteObject(product);

            }
            _context.SaveChanges();
        }


        /// <summary>
        /// Runs the full import from _dbfile in three stages, each read by a query filtered on
        /// isUserDatensatz. The bool is written into the WHERE clause as True or False, so true
        /// reads only rows flagged as user records and false reads only the others. A stage that
        /// throws passes the exception to the caller, and stages already saved stay in the
        /// database.
        /// </summary>
        public void ImportFromAccess(bool includeUserDs, AlsavexUpdateEventHandler alsavex_UpdateEventHandler)
        {
            AlsavexUpdateEventHandler1 = alsavex_UpdateEventHandler;
            // The Jet OLE DB provider exists only on Windows; elsewhere (Mono) even an unused
            // OleDbConnection fails in its finalizer, so the import is reported before one is made.
            if (Environment.OSVersion.Platform != PlatformID.Win32NT)
            {
                throw new NotSupportedException(string.Format(Properties.Resource.RS_AccessImportNichtVerfuegbar, _dbfile));
            }
            #region  prepare
            const string sConnection = @"Provider=Microsoft.JET.OLEDB.4.0;Data Source=" + "{0}";

            string oleDbConnectionString = string.Format(sConnection, _dbfile);
            var conn = new OleDbConnection(oleDbConnectionString);
            DateTime newestProductTypeDate;

            #endregion
            // One DataSet is reused for all three queries. The ds.Clear calls between stages empty
            // its rows.
            var ds = new DataSet();

            // Unternehmen
            //
            newestProductTypeDate = _context.GetNewestCompanyDate();
            string sSql = string.Format("SELECT * FROM SOLAR_HERSTELLER WHERE isUserDatensatz = {0}", includeUserDs);
            var dbadapterMOD4 = new OleDbDataAdapter(sSql, conn);
            dbadapterMOD4.SelectCommand.CommandText = sSql;
            dbadapterMOD4.Fill(ds);
            // Rows are only applied to tracked entities here. The SaveChanges that follows writes
            // them.
            ImportCompaniesFromDataTable(ds.Tables[0]);
            // Companies are saved before the next queries because inverters and modules look up
            // their manufacturer with a CompanySet query against the database. A company that has
            // only been added to the context would not be found yet.
            _context.SaveChanges();

            //
            // Wechselrichter
            //
            ds.Clear();
            sSql = string.Format("SELECT * FROM SOLAR_DELPHI_WR WHERE isUserDatensatz = {0}", includeUserDs);
            newestProductTypeDate = _context.GetNewestProductType<Products_PVInvGridConn>();

            dbadapterMOD4 = new OleDbDataAdapter(sSql, conn);
            dbadapterMOD4.SelectCommand.CommandText = sSql;
            // Fill without a table name writes into the first table again. ds.Clear kept that
            // table and its columns, so Tables[0] now holds only inverter rows, possibly with the
            // company columns as extra empty fields.
            dbadapterMOD4.Fill(ds);


            // Updates or creates the inverters without saving. The SaveChanges below writes them.
            ImportInvertersFromDataTable(ds.Tables[0]);
            try
            {
                _context.SaveChanges();
            }
            catch (Exception)
            {
                throw;
            }

            //
            // PV-Module
            //
            ds.Clear();
            sSql = string.Format("SELECT * FROM SOLAR_DELPHI WHERE isUserDatensatz = {0}", includeUserDs);
            newestProductTypeDate = _context.GetNewestProductType<Products_PVModule>();

            dbadapterMOD4 = new OleDbDataAdapter(sSql, conn);
            dbadapterMOD4.SelectCommand.CommandText = sSql;

            ds.Clear();

            // Module rows go into the same cleared first table, as the inverter rows did.
            dbadapterMOD4.Fill(ds);

            try
            {
                ImportModulesFromDataTable(ds.Tables[0]);
            }
            catch (Exception)
            {
                throw;
            }
            _context.SaveChanges();
        }
        #endregion

        #region overloads

        /// <summary>
        /// Builds a debugging text from the file path, the context and the current handler.
        /// </summary>
        public override string ToString()
        {
            return String.Format("AccessImporter30 (#{0}):\r\nprivate fields:\r\ndbfile: {0}\r\n_entities: {1}\r\n_alsavexUpdateEventHandler: {2}",
                _dbfile,
                _context,
                AlsavexUpdateEventHandler1);
        }

        #endregion

        #region private
        /// <summary>
        /// Updates or creates one company per row, keyed by the GUID column, without saving. A row
        /// with an empty GUID is skipped, and when a GUID repeats in the table, the first row's
        /// data wins.
        /// </summary>
        private void ImportCompaniesFromDataTable(DataTable c)
        {
            var expDic = new Dictionary<Guid, string>();
            var expList = new List<string>();

            foreach (DataRow row in c.Rows)
            {
                // DBNull turns into an empty string here, and new Guid throws on that just as on
                // any text that is not a GUID, so such a row ends the import.
                var guid = new Guid(row[PvsolDb20Structure._DB_GUID].ToString());
                if (guid.Equals(Guid.Empty))
                {
                    continue;
                }

                // expDic holds the GUIDs already handled in this call. FirstOrDefault gives
                // Guid.Empty when the GUID is absent, which cannot be confused with a real entry
                // because empty GUIDs were skipped above. Without this check, expDic.Add below
                // would throw on a repeated GUID.
                var ent = expDic.Where(kv => (kv.Key).Equals(guid)).Select(kv => kv.Key).FirstOrDefault();
                if (!ent.Equals(Guid.Empty))
                {
                    continue;
                }

                // ToList runs the database query once, and Count and First then work on that
                // in-memory list.
                var enumerable = from n in _context.CompanySet.Where(n => n.ID.Equals(guid)).ToList()
                                 select n;

                bool itemExists = enumerable.Count() != 0;

                // An existing company is updated in place. Otherwise NewCompany makes one with
                // this GUID, and it is added to the set only at the end of the loop body.
                var company = itemExists ? enumerable.First() : _context.NewCompany(guid);

                company.Name = row[PvsolDb20Structure._DB_unternehmen].ToString();
                expDic.Add(guid, company.Name);
                // Created and updated times both come from the change date. The value is turned
                // into text and parsed back using the current culture.
                company.CreatedAt = Convert.ToDateTime(row[PvsolDb20Structure._DB_Aenderungsdatum].ToString());
                company.UpdatedAt = Convert.ToDateTime(row[PvsolDb20Structure._DB_Aenderungsdatum].ToString());
                company.UpdatedBy = string.Empty;
                // A NULL flag becomes an empty string, which Convert.ToBoolean cannot parse, so
                // this column must hold a value.
                company.IsUserDefined = Convert.ToBoolean(row[PvsolDb20Structure._DB_isUserDatensatz].ToString());
                // Convert.ToString turns a NULL web address into an empty string instead of
                // throwing.
                company.Webseite = Convert.ToString(row[PvsolDb20Structure._DB_webaddress]);
                company.ShortName = string.Empty;
                company.Description = string.Empty;
                // Every imported company gets version 1, whether it is new or already existed.
                company.Version = 1;

                // Companies pass Guid.Empty for both the company and the product type ID, and the
                // company's own ID travels as the product ID.
                RaiseVersionUpdateServiceMessage(expList, ProductTypeInfo._CompananyType,
                    company.Name, string.Empty, Guid.Empty, Guid.Empty, company.ID);

                // Only a new company is added. An existing one is already tracked by the context
                // from the query above.
                if (!itemExists)
                {
                    _context.CompanySet.AddObject(company);
                }
            }
        }

        /// <summary>
        /// Updates or creates one grid-connected inverter per row, with the same rules as the
        /// companies for empty and repeated GUIDs. It also replaces the inverter's efficiency
        /// points and MPP trackers with values from the row. Nothing is saved here.
        /// </summary>
        private void ImportInvertersFromDataTable(DataTable c)
        {
            var expDic = new Dictionary<Guid, string>();
            var expList = new List<string>();


            foreach (DataRow row in c.Rows)
            {
                var guid = new Guid(row[PvsolDb20Structure._DB_GUID].ToString());
                if (guid.Equals(Guid.Empty))
                {
                    continue;
                }

                var ent = expDic.Where(kv => (kv.Key).Equals(guid)).Select(kv => kv.Key).FirstOrDefault();
                if (!ent.Equals(Guid.Empty))
                {
                    continue;
                }


                // ProductType and InvMPP are loaded in the same query. An existing inverter then
                // arrives with the product type that the progress call reads and with the trackers
                // that are replaced further down.
                var enumerable = _context.Products.OfType<Products_PVInvGridConn>()
                                .Include("ProductType").Include("InvMPP")
                                .Where(n => n.ID
                                 .Equals(guid)).ToList()
                                 .Select(n => n);

                bool itemExists = enumerable.Count() != 0;

                var inverter = itemExists ? enumerable.First() : _context.NewPV_InvGridConn(guid);

                inverter.Name = row[PvsolDb20Structure._DB_Typ].ToString();
                expDic.Add(guid, inverter.Name);

                // The manufacturer column must hold GUID text. An unknown manufacturer GUID leaves
                // Company as it was, so an existing inverter keeps its former manufacturer.
                var manufacturerGuid = new Guid(row[PvsolDb20Structure._DB_herstellerGuid].ToString());
                var hersteller = from b in _context.CompanySet.Where(p => (p.ID).Equals(manufacturerGuid))
                                 select b;

                // hersteller aus der Datenbank holen
                var first = hersteller.Select(n => n).FirstOrDefault();
                if (first != null)
                {
                    inverter.Company = first;
                }
                else
                {
                    inverter.Discontinued = false;
                }

                // The call reads Company and ProductType of the inverter, so both must already be
                // set here. If either is missing, the call throws and the import stops.
                RaiseVersionUpdateServiceMessage(expList, ProductTypeInfo._InverterType,
                    inverter.Company.Name, inverter.Name, inverter.Company.ID, inverter.ProductType.ID, inverter.ID);

                // Spezifikation
                inverter.Discontinued = !Convert.ToBoolean(row[PvsolDb20Structure._DB_lieferbar]);
                inverter.IsUserDefined = Convert.ToBoolean(row[PvsolDb20Structure._DB_isUserDatensatz]);
                // These fields have no source column. The numeric ones get -1, ParalellOperating
                // gets 0, and the rest get false or an empty string.
                inverter.EtaCEC =-1;

                inverter.EtaEU = -1;
                inverter.ParalellOperating = 0;
                inverter.MinWireCrossSectionDC = -1;
                inverter.MaxWireCrossSectionDC = -1;
                inverter.DC_IsolationSwitch = false;
                inverter.IP_ProtectionClass = string.Empty;
                inverter.MinWireCrossSectionAC = -1;
                inverter.MaxWireCrossSectionAC = -1;

                inverter.AC_PowerRating = Convert.ToDouble(row[PvsolDb20Structure._DB_Nennleistung_AC]);
                inverter.DC_PowerRating = Convert.ToDouble(row[PvsolDb20Structure._DB_Nennleistung_DC]);
                // NULL becomes an empty string through ToString and is stored as 0. Any other
                // value is parsed from its text, so 2500 becomes 2500.0.
                inverter.MaxAC_Power = string.Empty == row[PvsolDb20Structure._DB_MaxLeistung_AC].ToString() ? 0 : Convert.ToDouble(row[PvsolDb20Structure._DB_MaxLeistung_AC].ToString());

                inverter.FeedInFrom = Convert.ToDouble(row[PvsolDb20Structure._DB_Einspeisung_ab_kw]);
                inverter.StandbyConsumption = Convert.ToDouble(row[PvsolDb20Structure._DB_Standby_Verbrauch]);

                inverter.NightConsumption = Convert.ToDouble(row[PvsolDb20Structure._DB_Nacht_Verbrauch]);

                inverter.MatchingEtaMPP20 = Convert.ToDouble(row[PvsolDb20Structure._DB_Eta_MPP_20]);

                inverter.MatchingEtaMPP100 = Convert.ToDouble(row[PvsolDb20Structure._DB_Eta_MPP_100]);
                inverter.MaxInputVoltageDC = Convert.ToDouble(row[PvsolDb20Structure._DB_MaxSpannung_DC]);
                inverter.MaxCurrentDC = Convert.ToDouble(row[PvsolDb20Structure._DB_MaxStrom_DC]);
                inverter.NominalVoltageDC = Convert.ToDouble(row[PvsolDb20Structure._DB_Nennspannung_DC]);

                // Six fixed efficiency points are written at 5, 10, 20, 30, 50 and 100 (EtaX),
                // each taking its EtaY from the matching source column. An existing inverter's
                // points and MPP trackers are removed first, so each import replaces them.
                if (itemExists)
                {
                    // An existing inverter's stored points are found by its ID and removed, so the
                    // six points added below are its only ones.
                    foreach (var oldPoint in _context.InvEfficiencyPointSet.Where(p => p.Products_PVInvGridConns.ID == guid).ToList())
                        _context.DeleteObject(oldPoint);
                    // ToList copies the trackers first, because DeleteObject also takes each one
                    // out of inverter.InvMPP, which would change the collection being looped over.
                    foreach (var oldMpp in inverter.InvMPP.ToList())
                        _context.DeleteObject(oldMpp);
                }
                // Each point gets a new ID. For the point with EtaX 20, for example, EtaY is the
                // value of the row's 20 column as a double.
                var efficiency = InvEfficiencyPoint.CreateInvEfficiencyPoint(Guid.NewGuid());
                efficiency.Products_PVInvGridConns = inverter;
                efficiency.EtaX = 5;
                efficiency.EtaY = Convert.ToDouble(row[PvsolDb20Structure._DB_5]);
                _context.InvEfficiencyPointSet.AddObject(efficiency);
                efficiency = InvEfficiencyPoint.CreateInvEfficiencyPoint(Guid.NewGuid());
                efficiency.Products_PVInvGridConns = inverter;
                efficiency.EtaX = 10;
                efficiency.EtaY = Convert.ToDouble(row[PvsolDb20Structure._DB_10]);
                _context.InvEfficiencyPointSet.AddObject(efficiency);
                efficiency = InvEfficiencyPoint.CreateInvEfficiencyPoint(Guid.NewGuid());
                efficiency.Products_PVInvGridConns = inverter;
                efficiency.EtaX = 20;
                efficiency.EtaY = Convert.ToDouble(row[PvsolDb20Structure._DB_20]);
                _context.InvEfficiencyPointSet.AddObject(efficiency);
                efficiency = InvEfficiencyPoint.CreateInvEfficiencyPoint(Guid.NewGuid());
                efficiency.Products_PVInvGridConns = inverter;
                efficiency.EtaX = 30;
                efficiency.EtaY = Convert.ToDouble(row[PvsolDb20Structure._DB_30]);
                _context.InvEfficiencyPointSet.AddObject(efficiency);
                efficiency = InvEfficiencyPoint.CreateInvEfficiencyPoint(Guid.NewGuid());
                efficiency.Products_PVInvGridConns = inverter;
                efficiency.EtaX = 50;
                efficiency.EtaY = Convert.ToDouble(row[PvsolDb20Structure._DB_50]);
                _context.InvEfficiencyPointSet.AddObject(efficiency);
                efficiency = InvEfficiencyPoint.CreateInvEfficiencyPoint(Guid.NewGuid());
                efficiency.Products_PVInvGridConns = inverter;
                efficiency.EtaX = 100;
                efficiency.EtaY = Convert.ToDouble(row[PvsolDb20Structure._DB_100]);
                _context.InvEfficiencyPointSet.AddObject(efficiency);

                inverter.NumberOfPhases = (Convert.ToInt32(row[PvsolDb20Structure._DB_Anzahl_Einspeisephasen]));
                // Only a value of 1 means no transformer. A value of 0, 2 or any other number sets
                // WithTransformer to true.
                int i = Convert.ToInt32(row[PvsolDb20Structure._DB_Trafolos]);
                // invert bool
                inverter.WithTransformer = ((i == 1) ? false : true);

                inverter.ChangeOfEtaDependentOnVoltage = Convert.ToDouble(row[PvsolDb20Structure._DB_Aenderung_des_WR_eta_Eingangsspannung]);
                inverter.DC_InputCount = Convert.ToDouble(row[PvsolDb20Structure._DB_Anzahl_DC_Eingaenge]);
                // This count sets how many tracker entities are made below. A count of 0 or less
                // makes none.
                int numbermppTracker = Convert.ToInt32(row[PvsolDb20Structure._DB_Anzahl_MPP_Tracker]);

                // Every tracker copies the same current, power and voltage range from the row, and
                // only Postion differs. A count of 3 gives positions 0, 1 and 2.
                for (int position = 0; position < numbermppTracker; position++)
                {
                    var mppTracker = InvMPP.CreateInvMPP(Guid.NewGuid());
                    // Adding the tracker to the collection links it to the inverter, and
                    // AddToInvMPPs below puts it into the context as a new entity.
                    inverter.InvMPP.Add(mppTracker);

                    mppTracker.MaxCurrentPerMPP_Tracker = Convert.ToDouble(row[PvsolDb20Structure._DB_Multistring_maximaler_Strom_eingang]);
                    mppTracker.MaxPowerPerMPP_Tracker = Convert.ToDouble(row[PvsolDb20Structure._DB_Multistring_maximale_Leistung_pro_Eingang]);
                    mppTracker.U_MPP_Min = Convert.ToDouble(row[PvsolDb20Structure._DB_U_MPP_Min]);
                    mppTracker.U_MPP_Max = Convert.ToDouble(row[PvsolDb20Structure._DB_U_MPP_Max]);
                    mppTracker.Postion = (position);
                    _context.AddToInvMPPs(mppTracker);
                }

                inverter.MaxDC_Power = Convert.ToDouble(row[PvsolDb20Structure._DB_max_DC_Eingangsleistung]);



                // Version
                inverter.Version = Convert.ToInt32(row[PvsolDb20Structure._DS_Version]);
                // The damage flag goes through ToString, so a NULL there gives an empty string,
                // which fails to parse.
                inverter.IsCorrupted = Convert.ToBoolean(row[PvsolDb20Structure._DB_IstBeschaedigt].ToString());
                // ToString gives an empty string for a NULL editor, so CreatedBy and UpdatedBy
                // both end up empty in that case.
                inverter.CreatedBy = row[PvsolDb20Structure._DB_Bearbeiter].ToString();
                inverter.CreatedAt = Convert.ToDateTime(row[PvsolDb20Structure._DB_Aenderungsdatum].ToString());
                inverter.UpdatedAt = Convert.ToDateTime(row[PvsolDb20Structure._DB_Aenderungsdatum].ToString());
                if (row[PvsolDb20Structure._DB_Bearbeiter] != DBNull.Value)
                    inverter.UpdatedBy = row[PvsolDb20Structure._DB_Bearbeiter].ToString();
                else
                    inverter.UpdatedBy = string.Empty;
                inverter.Description = string.Empty;
                inverter.ShortName = string.Empty;
                inverter.Discontinued = !Convert.ToBoolean(row[PvsolDb20Structure._DB_lieferbar]);

                // Only a new inverter is added. An existing one was loaded by the query above and
                // is already tracked.
                if (!itemExists)
                {
                    _context.Products.AddObject(inverter);
                }
            }
        }

        /// <summary>
        /// Updates or creates one PV module per row, with the same rules as the companies for empty
        /// and repeated GUIDs, and without saving. Percentage columns become fractions through
        /// NewMethod.
        /// </summary>
        private void ImportModulesFromDataTable(DataTable c)
        {
            var expDic = new Dictionary<Guid, string>();
            var expList = new List<string>();


            string sChangeInfo = string.Empty;
            // Both variables live outside the loop and are overwritten by each row.
            Guid hersteller = Guid.Empty;

            foreach (DataRow row in c.Rows)
            {
                // A failure in a row is passed on to the caller, as for inverters, so the import
                // stops before the modules are saved and no partly written module is stored.
                try
                {
                    var guid = new Guid(row[PvsolDb20Structure._DB_GUID].ToString());
                    if (guid.Equals(Guid.Empty))
                    {
                        continue;
                    }

                    var ent = expDic.Where(kv => (kv.Key).Equals(guid)).Select(kv => kv.Key).FirstOrDefault();
                    if (!ent.Equals(Guid.Empty))
                    {
                        continue;
                    }


                    // ToList runs the query once, and Count and First then work on the in-memory
                    // result.
                    var enumerable = from n in _context.Products.OfType<Products_PVModule>().Where(n => (n.ID).Equals(guid)).ToList()
                                     select n;


                    bool itemExists = enumerable.Count() != 0;

                    var module = itemExists ? enumerable.First() : _context.NewPvModule(guid);

                    module.Name = row[PvsolDb20Structure._DB_Typ].ToString();
                    sChangeInfo = module.Name;

                    hersteller = new Guid(row[PvsolDb20Structure._DB_herstellerGuid].ToString());
                    var manufacturerGuid = hersteller;
                    var hersteller1 = from b in _context.CompanySet.Where(p => (p.ID).Equals(manufacturerGuid))
                                      select b;

                    // Without a matching manufacturer, first stays null and the progress call
                    // below throws, which stops the import.
                    var first = hersteller1.FirstOrDefault();
                    if (first != null)
                    {
                        module.Company = first;
                    }

                    int cellType;
                    if (row[PvsolDb20Structure._DB_Zelltyp] != DBNull.Value)
                        cellType = Convert.ToInt32(row[PvsolDb20Structure._DB_Zelltyp]);
                    else
                        cellType = 0;

                    // Missing cell types are treated as 0 before the lookup. First then requires
                    // that a matching PV_CellType exists in the catalogue; otherwise the row fails
                    // and the import stops.
                    Guid cellTypId = PVCellTypNames.GetGuidForCellType(cellType);

                    module.PV_CellType = _context.PV_CellTypeSet
                                            .Where(p => (p.ID).Equals(cellTypId))
                                            .Select(p => p)
                                            .First();


                    // The GUID is recorded only after the cell type lookup succeeds.
                    expDic.Add(guid, module.Name);

                    RaiseVersionUpdateServiceMessage(expList, ProductTypeInfo._PVModuleType,
                        first.Name, module.Name, module.Company.ID, module.ProductType.ID, module.ID);


                    // A NULL user flag means false here, while the company import needs a value in
                    // that column.
                    if (row[PvsolDb20Structure._DB_isUserDatensatz] != DBNull.Value)
                        module.IsUserDefined = Convert.ToBoolean(row[PvsolDb20Structure._DB_isUserDatensatz]);
                    else
                        module.IsUserDefined = false;

                    // A missing change date falls back to the current local time, and UpdatedAt
                    // then copies CreatedAt.
                    if (row[PvsolDb20Structure._DB_Aenderungsdatum] != DBNull.Value)
                        module.CreatedAt = Convert.ToDateTime(row[PvsolDb20Structure._DB_Aenderungsdatum]);
                    else
                        module.CreatedAt = DateTime.Now;

                    module.UpdatedAt = module.CreatedAt;

                    // With a NULL rated power the property is not assigned, so it keeps whatever
                    // value the module already held.
                    if (row[PvsolDb20Structure._DB_Nennleistung] != DBNull.Value)
                        module.SpecifiedOutputPower = Convert.ToDouble(row[PvsolDb20Structure._DB_Nennleistung]);

                    // NewMethod divides the percentage by 100, so a value of 15.2 becomes 0.152.
                    module.ModuleEfficiency = NewMethod(Convert.ToDouble(row[PvsolDb20Structure._DB_Modulwirkungsgrad]));

                    module.Height = Convert.ToDouble(row[PvsolDb20Structure._DB_Hoehe]);
                    module.Width = Convert.ToDouble(row[PvsolDb20Structure._DB_Breite]);
                    // A missing depth or frame width is stored as -1.
                    if (row[PvsolDb20Structure._DB_Tiefe] != DBNull.Value)
                        module.DepthOfPanel = Convert.ToDouble(row[PvsolDb20Structure._DB_Tiefe]);
                    else
                        module.DepthOfPanel = -1;

                    if (row[PvsolDb20Structure._DB_Rahmenbreite] != DBNull.Value)
                        module.WidthOfFrame = Convert.ToDouble(row[PvsolDb20Structure._DB_Rahmenbreite]);
                    else
                        module.WidthOfFrame = -1;


                    // These columns are converted without a NULL check, so a NULL in any of them
                    // throws and stops the import.
                    module.ShortCircuitCurrent = Convert.ToDouble(row[PvsolDb20Structure._DB_Kurzschlussstrom]);
                    module.OpenCircuitVoltage = Convert.ToDouble(row[PvsolDb20Structure._DB_Leerlaufspannung]);
                    module.VoltageCoefficient = Convert.ToDouble(row[PvsolDb20Structure._DB_Spannungskoeffizient]);
                    module.CurrentCoefficient = Convert.ToDouble(row[PvsolDb20Structure._DB_Stromkoeffizient]);

                    module.MPP_Voltage = Convert.ToDouble(row[PvsolDb20Structure._DB_Spannung_im_MPP]);
                    module.MPP_Current = Convert.ToDouble(row[PvsolDb20Structure._DB_Strom_im_MPP]);

                    module.MaxSysVoltage = Convert.ToDouble(row[PvsolDb20Structure._DB_max_Systemspannung]);

                    module.AlphaAbsorption = NewMethod(Convert.ToDouble(row[PvsolDb20Structure._DB_Alpha]));
                    // This coefficient is divided by 100 directly rather than through NewMethod,
                    // so -0.45 becomes -0.0045.
                    module.OutputpowerCoefficient = Convert.ToDouble(row[PvsolDb20Structure._DB_Leistungskoeffizient]) / 100;
                    module.EpsilonEmisson = NewMethod(Convert.ToDouble(row[PvsolDb20Structure._DB_Epsilon]));


                    module.Weight = Convert.ToDouble(row[PvsolDb20Structure._DB_Gewicht]);


                    // ModCap, the Uoc2 to Impp2 values and G2 are copied unchanged. Only IAM is
                    // scaled from percent.
                    module.ModCap = Convert.ToDouble(row[PvsolDb20Structure._DB_ModKap]);
                    module.IAM = NewMethod(Convert.ToDouble(row[PvsolDb20Structure._DB_Winkelk]));
                    module.Uoc2 = Convert.ToDouble(row[PvsolDb20Structure._DB_Uoc2]);
                    module.Isc2 = Convert.ToDouble(row[PvsolDb20Structure._DB_Isc2]);
                    module.Umpp2 = Convert.ToDouble(row[PvsolDb20Structure._DB_Umpp2]);
                    module.Impp2 = Convert.ToDouble(row[PvsolDb20Structure._DB_Impp2]);
                    module.G2 = Convert.ToDouble(row[PvsolDb20Structure._DB_G2]);

                    // Version
                    module.Version = Convert.ToInt32(row[PvsolDb20Structure._DS_Version]);
                    module.IsAvailable = Convert.ToBoolean(row[PvsolDb20Structure._DB_lieferbar]);
                    module.StandardPartLoadOperation = Convert.ToBoolean(row[PvsolDb20Structure._DB_MitStandardteillastverhalten]);
                    module.IsCorrupted = Convert.ToBoolean(row[PvsolDb20Structure._DB_IstBeschaedigt]);
                    module.CreatedBy = row[PvsolDb20Structure._DB_Bearbeiter].ToString();
                    // This reassigns CreatedAt from the change date when it is set, and UpdatedAt
                    // follows again.
                    if (row[PvsolDb20Structure._DB_Aenderungsdatum] != DBNull.Value)
                        module.CreatedAt = Convert.ToDateTime(row[PvsolDb20Structure._DB_Aenderungsdatum]);
                    module.UpdatedAt = module.CreatedAt;


                    // Both tolerances are percentages scaled to fractions, so a value of 3 becomes
                    // 0.03.
                    module.NegTolerance = NewMethod(Convert.ToDouble(row[PvsolDb20Structure._DB_negProz]));
                    module.PosTolerance = NewMethod(Convert.ToDouble(row[PvsolDb20Structure._DB_posProz]));


                    module.OnlyTransformerInverter = Convert.ToBoolean(row[PvsolDb20Structure._DB_nurTrafoWR]);
                    module.IncreaseU0 = NewMethod(Convert.ToDouble(row[PvsolDb20Structure._DB_Erhoehung_U0]));

                    module.CellCount = Convert.ToInt32(row[PvsolDb20Structure._DB_AnzahlZellen]);
                    module.DiodeCount = Convert.ToInt32(row[PvsolDb20Structure._DB_AnzahlDioden]);
                    module.StandardCellConnection = Convert.ToBoolean(row[PvsolDb20Structure._DB_IstStandardZellverschaltung]);
                    if (row[PvsolDb20Structure._DB_Bearbeiter] != DBNull.Value)
                        module.UpdatedBy = row[PvsolDb20Structure._DB_Bearbeiter].ToString();
                    else
                        module.UpdatedBy = string.Empty;
                    module.Description = string.Empty;
                    module.ShortName = string.Empty;

                    // Framed and HorizontalMounting have no source column and are set to false on
                    // every import.
                    module.Framed = false;
                    module.HorizontalMounting = false;
                }
                catch (Exception)
                {
                    throw;
                }
            }
        }


        /// <summary>
        /// Raises the progress event when a handler is set. The same list object is cleared and
        /// refilled on every call, so a handler that keeps Messages will see it replaced by the
        /// next entry's type, company name and product name.
        /// </summary>
        private void RaiseVersionUpdateServiceMessage(List<string> list, string productType, string companyName, string productName, Guid companyId, Guid productTypeId, Guid productId)
        {
            if (AlsavexUpdateEventHandler1 != null)
            {
                list.Clear();
                list.Add(productType);
                list.Add(companyName);
                list.Add(productName);
                AlsavexUpdateEventHandler1(this, new AlsavexUpdateEventArgs { CompanyID = companyId, ProductID = productId, ProductTypeID = productTypeId, Messages = list });


            }
        }

        /// <summary>
        /// Turns a percentage into a fraction and keeps null as null, so 5 gives 0.05.
        /// </summary>
        private double? NewMethod(double? proz)
        {
            return proz / 100;
        }
        #endregion
    }
}
