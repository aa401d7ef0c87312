/*
 * Copies manufacturers, grid-connected inverters and PV modules from an Access .mdb database into
 * the PVEntities model. Missing records are created, and records that already exist with the same
 * GUID have their fields overwritten. ImportFromAccess runs three passes in a fixed order. Each
 * pass reads one Access table into a shared DataSet through OLE DB, hands the rows to an insert
 * method, and saves the context before the next pass starts. The insert methods look up related
 * companies and cell types through the context, report each imported row through an optional
 * handler given to the import call, and scale the module's percentage values to fractions.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Linq;
using QuareTix.PV.Contracts;

namespace QuareTix.PV.DB.Version20
{
    /// <summary>
    /// Holds the target context and the source file path for the lifetime of the instance; the
    /// notification handler is replaced on each ImportFromAccess call.
    /// </summary>
    public class AccessImporter
    {
        /// <summary>
        /// Entity context that receives the imported rows. It also supplies the newest change date
        /// for each pass, and every lookup of existing companies, products and cell types goes
        /// through it.
        /// </summary>
        private readonly PVEntities _pvEntities;
        /// <summary>
        /// Path of the Access file, appended without quoting to the OLE DB connection string.
        /// </summary>
        private readonly string _mdbFile;
        /// <summary>
        /// Set at the start of each import and read by NotifyObserver; when it is null, no progress
        /// events are raised. It keeps its last value after the import returns.
        /// </summary>
        private AlsavexUpdateEventHandler AlsavexUpdateEventHandler { get; set; }

        /// <summary>
        /// Stores both arguments without checking them, so a null context or a bad path only fails
        /// once ImportFromAccess runs.
        /// </summary>
        public AccessImporter(PVEntities pvEntities, string mdbFile)
        {
            _pvEntities = pvEntities;
            _mdbFile = mdbFile;
        }

        /// <summary>
        /// Imports relevant data from access file (.mdb)
        /// </summary>
        /// <param name="includeUserDs">if true all the user definded data also are imported, if false only 'general' iformation is imported</param>
        public void ImportFromAccess(bool includeUserDs, AlsavexUpdateEventHandler alsavex_UpdateEventHandler)
        {
            // Must be set before any insert method runs, because NotifyObserver reads this
            // property rather than taking the handler as a parameter.
            AlsavexUpdateEventHandler = alsavex_UpdateEventHandler;

            var connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + _mdbFile;
            // The connection is not opened here; each adapter's Fill opens and closes it around
            // its own query.
            var oleConnection = new OleDbConnection(connectionString);

            DateTime dateTime;
            // All three passes reuse one DataSet. Fill writes into its first table, and the Clear
            // calls between passes remove the previous rows, so Tables[0] holds only the rows of
            // the current query.
            var dataSet = new DataSet();

            //Companies
            dateTime = _pvEntities.GetNewestCompanyDate();
            // includeUserDs is the only format argument, so it is substituted into whatever
            // placeholder the QueryFilter text carries; the filter is spliced into the SQL text
            // rather than bound as a parameter.
            var sqlCommand = string.Format("select * from Hersteller WHERE isUserDatensatz = " + QueryFilter._FILTER_IS_USER_DATENSATZ + ";", includeUserDs);
            var dataAdapter = new OleDbDataAdapter(sqlCommand, oleConnection);
            dataAdapter.SelectCommand.CommandText = sqlCommand;
            // The date of the newest company already in the target is bound as @ChangeTime. OLE DB
            // binds parameters by position, not by name, so it fills the first ? placeholder in
            // the filter text.
            dataAdapter.SelectCommand.Parameters.Add("@ChangeTime", OleDbType.DBTimeStamp).Value = dateTime;
            dataAdapter.Fill(dataSet);
            // Companies are saved before any product pass. The product inserts find their
            // manufacturer by querying the store, which would not see companies that had only been
            // added to the context, and a missing company makes those lookups throw.
            InsertCompanyData(dataSet.Tables[0]);
            _pvEntities.SaveChanges();
            dataSet.Clear();

            //GridProducts
            sqlCommand = string.Format("Select * from Wechselrichter WHERE isUserDatensatz = " + QueryFilter._FILTER_IS_USER_DATENSATZ + ";", includeUserDs);
            // Newest change date among inverters already in the target, bound below the same way
            // as for companies.
            dateTime = _pvEntities.GetNewestProductType<PV_InvGridConn>();
            dataAdapter = new OleDbDataAdapter(sqlCommand, oleConnection);
            dataAdapter.SelectCommand.CommandText = sqlCommand;
            dataAdapter.SelectCommand.Parameters.Add("@ChangeTime", OleDbType.DBTimeStamp).Value = dateTime;
            dataAdapter.Fill(dataSet);
            InsertGridConnProductData(dataSet.Tables[0]);
            _pvEntities.SaveChanges();
            dataSet.Clear();

            //PanelProducts
            sqlCommand = string.Format("select * from Panele  WHERE isUserDatensatz = " + QueryFilter._FILTER_IS_USER_DATENSATZ + ";", includeUserDs);
            dateTime = _pvEntities.GetNewestProductType<PV_Module>();
            dataAdapter = new OleDbDataAdapter(sqlCommand, oleConnection);
            dataAdapter.SelectCommand.CommandText = sqlCommand;
            dataAdapter.SelectCommand.Parameters.Add("@ChangeTime", OleDbType.DBTimeStamp).Value = dateTime;
            dataSet.Clear();
            // Panels are filled only after companies are saved; cell types must already exist in
            // the target, because InsertPanelData only looks them up.
            dataAdapter.Fill(dataSet);
            InsertPanelData(dataSet.Tables[0]);
            _pvEntities.SaveChanges();
        }

        /// <summary>
        /// Diagnostic text in which the context and the handler appear through their own ToString;
        /// a null handler prints as empty.
        /// </summary>
        public override string ToString()
        {
            return string.Format("db.file = {0}, target.file = \"{1}\", notification = {2}",
                                 _mdbFile, _pvEntities, AlsavexUpdateEventHandler);
        }
        #region Methods

        /// <summary>
        /// Creates or updates one Company per distinct non-empty GUID in the Hersteller rows. A row
        /// whose GUID, date or flag cannot be parsed throws out of ImportFromAccess, and nothing
        /// from this pass is saved.
        /// </summary>
        private void InsertCompanyData(DataTable sourceCompany)
        {
            // GUIDs already handled in this pass; the stored name is never read, only the keys.
            var companyName = new Dictionary<Guid, string>();
            List<string> list = new List<string>();

            foreach (DataRow dataRow in sourceCompany.Rows)
            {
                // DBNull or malformed text makes the Guid constructor throw, and rows carrying the
                // all-zero GUID are skipped.
                var guid = new Guid(dataRow[PvsolDb20Structure._DB_GUID].ToString());
                if (Guid.Empty.Equals(guid))
                {
                    continue;
                }
                //ist im dictionary vorhanden?
                var temp = companyName.Where(kv=>kv.Key.Equals(guid)).Select(kv => kv.Key).FirstOrDefault();
                // FirstOrDefault yields Guid.Empty when the key is absent. Empty GUIDs were
                // already skipped, so a non-empty result means a duplicate row: only the first row
                // per GUID is imported, and the later Add cannot throw on a repeated key.
                if (!Guid.Empty.Equals(temp))
                {
                    continue;
                }
                var company = _pvEntities.Companies.Where(c => c.ID.Equals(guid));
                // ToList runs the query once, and its count decides whether the tracked company is
                // updated or a new one is created.
                var companySelect = company.Select(c => c).ToList();

                Company company1;
                var companyExists = (companySelect.Count() != 0);
                if (!companyExists)
                {
                    company1 = _pvEntities.NewCompany(guid);
                }
                else
                {
                    company1 = companySelect.First();
                }

                company1.Name = dataRow[PvsolDb20Structure._DB_unternehmen].ToString();

                companyName.Add(guid, company1.Name);
                // The single change date becomes both the creation and the update time;
                // Convert.ToDateTime parses it with the current culture.
                var aenderungsdatum = dataRow[PvsolDb20Structure._DB_Aenderungsdatum].ToString();
                company1.CreatedAt = Convert.ToDateTime(aenderungsdatum);
                company1.UpdatedAt = Convert.ToDateTime(aenderungsdatum);
                // Unlike products, which take their editor from the Bearbeiter column, companies
                // record the account that runs the import.
                company1.CreatedBy = System.Environment.UserName;
                // The flag goes through its string form, so only text that Convert.ToBoolean
                // accepts, "True" or "False" in any case, is valid.
                company1.IsUserDefined = Convert.ToBoolean(dataRow[PvsolDb20Structure._DB_isUserDatensatz].ToString());

                // Companies are reported with an empty product name and empty company and
                // product-type IDs; the company's own ID goes into the product ID slot.
                NotifyObserver(list, ProductTypeInfo._CompananyType, company1.Name, "", Guid.Empty,
                               Guid.Empty, company1.ID);

                // Existing companies were loaded through the context and are already tracked, so
                // only new ones need adding; the caller's SaveChanges writes both kinds.
                if (!companyExists)
                {
                    _pvEntities.AddToCompanies(company1);
                }
            }
        }

        /// <summary>
        /// Creates or updates one PV_InvGridConn per distinct non-empty GUID in the Wechselrichter
        /// rows and attaches each to its manufacturer. There is no per-row error handling: an
        /// unknown manufacturer, a null required value or unparsable text throws out of
        /// ImportFromAccess after the companies have already been saved.
        /// </summary>
        private void InsertGridConnProductData(DataTable sourceGridProduct)
        {
            var herstellerDict = new Dictionary<Guid, string>();
            List<string> list = new List<string>();

            foreach (DataRow dataRow in sourceGridProduct.Rows)
            {
                var guid = new Guid(dataRow[PvsolDb20Structure._DB_GUID].ToString());

                if (Guid.Empty.Equals(guid))
                {
                    continue;
                }
                //ist im Dictionary vorhanden?
                var temp = herstellerDict.Where(kv => kv.Key.Equals(guid)).Select(kv => kv.Key).FirstOrDefault();
                if (!Guid.Empty.Equals(temp))
                {
                    continue;
                }

                // Include loads the related company together with the product. Because of the
                // OfType filter, an ID that belongs to a product of another type counts as absent
                // here.
                var gridProductType =
                    _pvEntities.Products.OfType<PV_InvGridConn>().Include("Company").Where(p => p.ID.Equals(guid));
                var gridProduct = gridProductType.Select(p => p).ToList();

                var productExists = (gridProduct.Count() != 0);

                PV_InvGridConn grid = !productExists
                                          ? _pvEntities.NewPV_InvGridConn(guid)
                                          : gridProduct.First();
                grid.Name = dataRow[PvsolDb20Structure._DB_Typ].ToString();
                herstellerDict.Add(guid, grid.Name);

                var herstellerGuid = new Guid(dataRow[PvsolDb20Structure._DB_herstellerGuid].ToString());
                // First throws InvalidOperationException when no company has this GUID, so the
                // manufacturer must have existed before or have been imported by the company pass.
                var ourCompany = _pvEntities.Companies.Where(c => c.ID.Equals(herstellerGuid)).Select(c => c).First();
                grid.Company = ourCompany;

                // Sent before the field values are copied, so a handler sees the names and IDs but
                // not the electrical data of this row.
                NotifyObserver(list, ProductTypeInfo._InverterType, ourCompany.Name, grid.Name, grid.Company.ID, grid.ProductType.ID, grid.ID);

                grid.IsUserDefined = Convert.ToBoolean(dataRow[PvsolDb20Structure._DB_isUserDatensatz].ToString());
                // These two ratings are converted directly from the cell, so DBNull throws
                // InvalidCastException and stops the import; the optional values below go through
                // Converter.ChangeType into nullable types.
                grid.Nennleistung_AC = Convert.ToDouble(dataRow[PvsolDb20Structure._DB_Nennleistung_AC]);
                grid.Nennleistung_DC = Convert.ToDouble(dataRow[PvsolDb20Structure._DB_Nennleistung_DC]);
                grid.MaxLeistung_AC = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_MaxLeistung_AC].ToString());
                grid.Einspeisung_ab_kw = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Einspeisung_ab_kw].ToString());
                grid.Standby_Verbrauch = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Standby_Verbrauch]);
                grid.Nacht_Verbrauch = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Nacht_Verbrauch].ToString());
                grid.Eta_MPP_20 = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Eta_MPP_20].ToString());
                grid.Eta_MPP_100 = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Eta_MPP_100].ToString());
                grid.U_MPP_Min = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_U_MPP_Min].ToString());
                grid.U_MPP_Max = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_U_MPP_Max].ToString());
                grid.MaxSpannung_DC = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_MaxSpannung_DC].ToString());
                grid.MaxStrom_DC = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_MaxStrom_DC].ToString());
                grid.Nennstrom_DC = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Nennstrom_DC].ToString());
                grid.Max_PV_Leistung = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Max_PV_Leistung].ToString());
                grid.Nennspannung_DC = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Nennspannung_DC].ToString());
                grid.C0 = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_0]);
                grid.C5 = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_5]);
                grid.C10 = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_10]);
                grid.C20 = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_20]);
                grid.C30 = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_30]);
                grid.C50 = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_50]);
                grid.C100 = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_100]);
                grid.Anzahl_Einspeisephasen = Converter.ChangeType<int?>(dataRow[PvsolDb20Structure._DB_Anzahl_Einspeisephasen].ToString());

                // The cell is read as an integer: only 1 gives true, any other number gives false,
                // and non-numeric text throws.
                var trafolos = Convert.ToInt32(dataRow[PvsolDb20Structure._DB_Trafolos].ToString());
                if (trafolos == 1) { grid.Trafolos = true; } else { grid.Trafolos = false; }

                grid.Aenderung_des_WR_eta_Eingangsspannung = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Aenderung_des_WR_eta_Eingangsspannung].ToString());
                grid.Anzahl_DC_Eingaenge = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Anzahl_DC_Eingaenge].ToString());
                grid.Anzahl_MPP_Tracker = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Anzahl_MPP_Tracker].ToString());
                grid.Multistring_maximaler_Strom_eingang = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Multistring_maximaler_Strom_eingang].ToString());
                // Parsed from the cell's string form, so an empty cell throws FormatException,
                // just as it does for the field on the next line.
                grid.Multistring_maximale_Leistung_pro_Eingang = Convert.ToDouble(dataRow[PvsolDb20Structure._DB_Multistring_maximale_Leistung_pro_Eingang].ToString());
                grid.Max_DC_Eingangsleistung = Convert.ToDouble(dataRow[PvsolDb20Structure._DB_max_DC_Eingangsleistung].ToString());
                grid.Version = Convert.ToInt32((dataRow[PvsolDb20Structure._DS_Version]));
                grid.IstBeschaedigt = Convert.ToBoolean(dataRow[PvsolDb20Structure._DB_IstBeschaedigt].ToString());
                // Both timestamps come from the single change date, and both editor fields come
                // from Bearbeiter.
                grid.CreatedAt = Convert.ToDateTime(dataRow[PvsolDb20Structure._DB_Aenderungsdatum].ToString());
                grid.UpdatedAt = Convert.ToDateTime(dataRow[PvsolDb20Structure._DB_Aenderungsdatum].ToString());
                grid.CreatedBy = dataRow[PvsolDb20Structure._DB_Bearbeiter].ToString();
                grid.UpdatedBy = dataRow[PvsolDb20Structure._DB_Bearbeiter].ToString();
                grid.IsAvailable = Converter.ChangeType<bool?>(dataRow[PvsolDb20Structure._DB_lieferbar].ToString());

                // As with companies, only newly created inverters are added; found ones are
                // already tracked.
                if (!productExists)
                {
                    _pvEntities.AddToProducts(grid);
                }
            }
        }

        /// <summary>
        /// Creates or updates one PV_Module per distinct non-empty GUID in the Panele rows and
        /// links each to its manufacturer and cell type. Unlike the other passes, each row runs
        /// inside its own try block, so a failure skips just that row without notice and the loop
        /// continues.
        /// </summary>
        private void InsertPanelData(DataTable sourcePanel)
        {
            var panelDict = new Dictionary<Guid, string>();
            List<string> list = new List<string>();

            foreach (DataRow dataRow in sourcePanel.Rows)
            {
                // The empty catch does not undo assignments, so a tracked panel that fails partway
                // keeps the fields set before the failing line, and those are written by the next
                // SaveChanges.
                try
                {
                    var guid = new Guid(dataRow[PvsolDb20Structure._DB_GUID].ToString());

                    if (Guid.Empty.Equals(guid))
                    {
                        continue;
                    }
                    //ist im Dictionary vorhanden?
                    var temp = panelDict.Where(kv => kv.Key.Equals(guid)).Select(kv => kv.Key).FirstOrDefault();
                    if (!Guid.Empty.Equals(temp))
                    {
                        continue;
                    }

                    var panelProductType = _pvEntities.Products.OfType<PV_Module>().Where(p => p.ID.Equals(guid));
                    // This query is not materialized, so Count and First each run it against the
                    // store.
                    var panelProduct = panelProductType.Select(p => p);

                    var productExists = (panelProduct.Count() != 0);

                    PV_Module panel = !productExists
                                          ? _pvEntities.NewPV_Module(guid)
                                          : panelProduct.First();
                    panel.Name = dataRow[PvsolDb20Structure._DB_Typ].ToString();

                    var herstellerGuid = new Guid(dataRow[PvsolDb20Structure._DB_herstellerGuid].ToString());
                    // Throws when the manufacturer is unknown, and the catch then drops the row.
                    var ourCompany = _pvEntities.Companies.Where(c => c.ID.Equals(herstellerGuid)).Select(c => c).First();
                    panel.Company = ourCompany;


                    // The cell size ID must match an existing PV_CellTypes entry; if none matches,
                    // First throws and the row is dropped.
                    var zellgroesseid = Converter.ChangeType<int>(dataRow[PvsolDb20Structure._DB_ZellGroesse_ID].ToString());
                    panel.PV_CellTyp = _pvEntities.PV_CellTypes.Where(c => c.ID.Equals(zellgroesseid)).Select(c => c).First();

                    // The GUID is marked as handled only after both lookups succeed, so when a row
                    // fails before this point, a later row with the same GUID is still tried.
                    panelDict.Add(guid, panel.Name);

                    NotifyObserver(list, ProductTypeInfo._PVModuleType, ourCompany.Name, panel.Name, panel.Company.ID, panel.ProductType.ID, panel.ID);

                    panel.IsUserDefined = Converter.ChangeType<bool>(dataRow[PvsolDb20Structure._DB_isUserDatensatz].ToString());
                    panel.CreatedAt = Converter.ChangeType<DateTime>(dataRow[PvsolDb20Structure._DB_Aenderungsdatum].ToString());
                    panel.UpdatedAt = panel.CreatedAt;
                    panel.Nennleistung = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Nennleistung].ToString());
                    // Divided by 100 through FromProz: 15.5 becomes 0.155, and an empty value
                    // stays null. Every FromProz field below is scaled the same way.
                    panel.Modulwirkungsgrad = FromProz(Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Modulwirkungsgrad].ToString()));
                    panel.Hoehe = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Hoehe].ToString());
                    panel.Breite = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Breite].ToString());
                    panel.Tiefe = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Tiefe].ToString());
                    panel.Rahmenbreite = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Rahmenbreite].ToString());
                    panel.Kurzschlussstrom = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Kurzschlussstrom].ToString());
                    panel.Leerlaufspannung = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Leerlaufspannung].ToString());
                    panel.Spannungskoeffizient = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Spannungskoeffizient].ToString());
                    panel.Stromkoeffizient = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Stromkoeffizient].ToString());
                    panel.Spannung_im_MPP = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Spannung_im_MPP].ToString());
                    panel.Strom_im_MPP = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Strom_im_MPP].ToString());
                    panel.Max_Systemspannung = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_max_Systemspannung].ToString());
                    panel.Alpha = FromProz(Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Alpha].ToString()));
                    panel.Epsilon = FromProz(Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Epsilon].ToString()));
                    panel.Gewicht = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Gewicht].ToString());
                    panel.ModKap = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_ModKap].ToString());
                    panel.Winkelk = FromProz(Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Winkelk].ToString()));
                    panel.Leistungskoeffizient = FromProz(Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Leistungskoeffizient].ToString()));
                    panel.Toleranz_proz = FromProz(Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Toleranz_proz].ToString()));
                    panel.Uoc2 = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Uoc2].ToString());
                    panel.Isc2 = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Isc2].ToString());
                    panel.Umpp2 = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Umpp2].ToString());
                    panel.Impp2 = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Impp2].ToString());
                    panel.G2 = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_G2].ToString());
                    panel.T2 = Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_T2].ToString());
                    panel.Version = Converter.ChangeType<int>(dataRow[PvsolDb20Structure._DS_Version].ToString());
                    panel.IsAvailable = Converter.ChangeType<bool?>(dataRow[PvsolDb20Structure._DB_lieferbar].ToString());
                    panel.MitStandardteillastverhalten = Converter.ChangeType<bool?>(dataRow[PvsolDb20Structure._DB_MitStandardteillastverhalten].ToString());
                    panel.IstBeschaedigt = Converter.ChangeType<bool?>(dataRow[PvsolDb20Structure._DB_IstBeschaedigt].ToString());
                    panel.CreatedBy = dataRow[PvsolDb20Structure._DB_Bearbeiter].ToString();
                    panel.CreatedAt = Converter.ChangeType<DateTime>(dataRow[PvsolDb20Structure._DB_Aenderungsdatum].ToString());
                    panel.UpdatedAt = panel.CreatedAt;
                    panel.NegProz = FromProz(Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_negProz].ToString()));
                    panel.PosProz = FromProz(Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_posProz].ToString()));
                    panel.NurTrafoWR = Converter.ChangeType<bool?>(dataRow[PvsolDb20Structure._DB_nurTrafoWR].ToString());
                    panel.Erhoehung_U0 = FromProz(Converter.ChangeType<double?>(dataRow[PvsolDb20Structure._DB_Erhoehung_U0].ToString()));
                    panel.AnzahlZellen = Converter.ChangeType<int?>(dataRow[PvsolDb20Structure._DB_AnzahlZellen].ToString());
                    panel.AnzahlDioden = Converter.ChangeType<int?>(dataRow[PvsolDb20Structure._DB_AnzahlDioden].ToString());
                    panel.IstStandardZellverschaltung = Converter.ChangeType<bool?>(dataRow[PvsolDb20Structure._DB_IstStandardZellverschaltung].ToString());

                    // Only newly created panels are added; existing ones are updated in place
                    // through tracking.
                    if (!productExists)
                    {
                        _pvEntities.AddToProducts(panel);
                    }
                }
                catch (Exception)
                {
                }
            }
        }
        #endregion
        #region Helpers

        /// <summary>
        /// Raises the update event only when a handler was given. Each call clears and refills the
        /// same list instance with the type name, company name and product name, so a handler that
        /// keeps the Messages reference will see it overwritten by the next row.
        /// </summary>
        private void NotifyObserver(List<string> list, string name, string companyName, string productName, Guid companyId,
                                    Guid productTypeId, Guid productId)
        {
            if (AlsavexUpdateEventHandler != null)
            {
                list.Clear();
                list.Add(name);
                list.Add(companyName);
                list.Add(productName);

                AlsavexUpdateEventHandler(this, new AlsavexUpdateEventArgs
                {
                    CompanyID = companyId,
                    ProductID = productId,
                    ProductTypeID = productTypeId,
                    Messages = list
                });
            }
        }

        /// <summary>
        /// Scales a percentage to a fraction, so 20 gives 0.2; null passes through as null.
        /// </summary>
        private double? FromProz(double? proz)
        {
            return proz == null ? (double?)null : proz / 100;
        }
        #endregion

    }
}
