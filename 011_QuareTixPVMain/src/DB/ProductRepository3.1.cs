using System;
using System.Collections.Generic;
using System.Data.Objects;
using System.Data.Objects.DataClasses;
using System.Diagnostics;
using System.Linq;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using System.ServiceModel;
using System.Data.Common;
using System.Runtime.Serialization;
using System.IO;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlServerCe;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.IoC;
using QuareTix.PV.DB;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.DB {
    /// <summary>
    /// Repository, das alle wichtigen Methoden für die Datenbankzugriffe liefert.
    /// </summary>
    /// <typeparam name="TEntity">
    /// Entity, die zugegriffen werden soll, von der Klasse Product abgeleitet
    /// </typeparam>
    /// @ingroup DBREP
    public class ProductRepository3<TEntity> : IProductRepository, IDisposable where TEntity : Product, new() {

        #region Private Fields
        
        /// <summary>
        /// Interface zum Favoritenmanagement
        /// </summary>
        protected IFavorites IFavorites = null;

        #endregion

        #region Properties & Methods

        /// <summary>
        /// Dispose?
        /// </summary>
        public bool DisposeContext { get; set; }

        /// <summary>
        /// Funktiion für erweiterte Filtermöglichkeit
        /// </summary>
        public Func<IProduct, bool> EnhancedConstraints { get; set; }

        /// <summary>
        /// Liefert die ProduktTyp ID für die Datensätze
        /// </summary>
        public Guid ProductTypeID { get; set; }

        /// <summary>
        /// Interface zur Prüfung der Beschränkungen
        /// </summary>
        public IConstraintManager iConstraintManager { get; set; }

        /// <summary>
        /// Repository-Konstruktor.
        /// </summary>
        /// <param name="iFavorites">Favoritenmanager</param>
        /// <param name="context">Datenbankkontext</param>
        /// <param name="productTypeGuid">
        /// Liefert den ProduktTyp für die zu liefernden Datensätze
        /// </param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public ProductRepository3(IFavorites iFavorites, PvDbContext context, Guid productTypeGuid, IConstraintManager iConstraintManager) {
            this.iConstraintManager = iConstraintManager;
            IFavorites = iFavorites;
            this.ProductTypeID = productTypeGuid;
            // The favourites are pruned as soon as the repository is created, so later lookups see
            // only existing IDs.
            CheckFavoritesEntries();
        }

        /// <summary>
        /// Fügt eine Firma dem Kontext hinzu.
        /// </summary>
        /// <param name="pvc">
        /// Firma
        /// </param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void AddCompanyToDataContext(Company pvc) {
            using (PvDbContext context = IoCFactory.Resolve<PvDbContext>()) {
                // A company without an ID gets a new Guid before the duplicate check, so it can
                // never collide with an existing row.
                if (pvc.ID.Equals(Guid.Empty)) {
                    pvc.ID = Guid.NewGuid();
                }
                // Existence is checked against all companies, without favourite or user-defined
                // filtering. A duplicate ID returns silently and adds nothing.
                IEnumerable<IDBCompany> companySet = this.GetAllCompanies(false, false).Where(ic => ic.ID.Equals(pvc.ID));
                if (companySet.Count() != 0) {
                    return;
                }
                // Clearing the key lets AddObject treat the company as a new object, even if it
                // came from another context.
                pvc.EntityKey = null;
                // The entity set name is taken from the runtime type name of the company.
                context.AddObject(pvc.GetType().Name, pvc);
                context.SaveChanges();
            }
        }

        /// <summary>
        /// Überprüft die Datensätze der Favoritendatei.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void CheckFavoritesEntries() {
            List<Guid> allcomp = IFavorites.GetAllCompanies();
            List<Guid> allprod = IFavorites.GetAllProductsInFavorites();
            using (PvDbContext context = IoCFactory.Resolve<PvDbContext>()) {
                foreach (Guid g in allprod) {
                    Guid guid = g;
                    // Favourite entries whose product no longer exists for TEntity are removed
                    // from the favourites.
                    if (!context.HasProduct<TEntity>(guid)) {
                        IFavorites.RemoveProduct(guid);
                    }
                }
                foreach (Guid c in allcomp) {
                    Guid guid = c;
                    // Favourite companies that no longer exist in the database are removed too.
                    if (!context.HasCompany(guid)) {
                        IFavorites.RemoveCompany(guid);
                    }
                }
            }
        }

        /// <summary>
        /// DataContractSerializer für ein Objekt.
        /// </summary>
        /// <typeparam name="T">
        /// Entity, von der Klasse Product abgeleitet
        /// </typeparam>
        /// <param name="obj">
        /// Serialisierbares Objekt
        /// </param>
        /// <returns>
        /// Liefert das Objekt zurück.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public T DataContractSerialization<T>(T obj) {
            // This is a deep copy made by a serialise/deserialise round trip. The serializer is
            // built for the runtime type, so derived entities keep their own fields.
            var seserializer = new DataContractSerializer(obj.GetType());
            var memStream = new MemoryStream();
            seserializer.WriteObject(memStream, obj);
            // The stream must be rewound, otherwise ReadObject would start at the end of the
            // written data.
            memStream.Position = 0;
            var newObj = (T) seserializer.ReadObject(memStream);
            ((object) newObj as EntityObject).EntityKey = null;
            return newObj;
        }

        /// <summary>
        /// Dispose.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Dispose() {
            return;
        }

        /// <summary>
        /// Liefert eine leere Liste von Firmen zurück.
        /// </summary>
        /// <param name="onlyFavorites">
        /// Params, ob nur favorisierte Datensätze benötigt werden
        /// </param>
        /// <param name="onlyUserDefined">
        /// Params, ob nur benutzerdefinierte Datensätze benötigt werden
        /// </param>
        /// <param name="certificates">
        /// Liste der GUIDs der Zertifikate
        /// </param>
        /// <returns>
        /// Liste der Datensätze DBCompany
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<Company> GetAllCompaniesFromProductType(bool onlyFavorites, bool onlyUserDefined, Guid[] certificates) {
            return new List<Company>();
        }

        /// <summary>
        /// Liefert die Produkte abgeleitet von Product.
        /// Kann nur mit spezifischen Typparameter aufgerufen wird, sonst kommt eine Fehlermeldung.
        /// </summary>
        /// <param name="onlyFavorites">
        /// Funktion nur mit Favoriten durchführen
        /// </param>
        /// <returns>
        /// Eine Liste von Produkten abgeleitet von der Klasse Product.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<IProduct> GetEntities(bool onlyFavorites, string productName) {

            // Ermitteln ob im productName ein *-Platzhalter vorhanden ist.
            int idx = productName.LastIndexOf('*');
            string sz = productName.Replace("*", string.Empty);

            // Ermitteln ob im productName ein Platzhalter vorhanden ist
            int anz = productName.Count(a => a.Equals('*'));
            string[] productNames = productName.Split('*');

            // Nun beginnen wir herauszufiltern
            IEnumerable<IProduct> results = this.GetEntities(onlyFavorites, Guid.Empty, false).Where(
                p =>
                    {
                        // Without any '*' this is a plain case-insensitive substring match.
                        // ToLower has no effect, because the comparison already ignores case.
                        if (productName.Contains("*"))
                        {
                            if (idx > 0 && productName[0] == '*' && idx == productName.Length - 1)
                            {
                                return p.Name.IndexOf(sz, StringComparison.CurrentCultureIgnoreCase) != -1;
                            }

                            if (idx == 0)
                            {
                                return p.Name.EndsWith(sz, StringComparison.CurrentCultureIgnoreCase);
                            }

                            if (idx == productName.Length - 1)
                            {
                                return p.Name.StartsWith(sz, StringComparison.CurrentCultureIgnoreCase);
                            }

                            // A '*' in the middle stands for any text, so the parts around it
                            // must appear in the name in this order. For example, "S*n" matches
                            // "Solar Sun".
                            int pos = 0;
                            foreach (string part in productNames)
                            {
                                pos = p.Name.IndexOf(part, pos, StringComparison.CurrentCultureIgnoreCase);
                                if (pos == -1)
                                {
                                    return false;
                                }
                                pos += part.Length;
                            }
                            return true;
                        }
                        else
                        {
                            return (p.Name.IndexOf(productName.ToLower(), StringComparison.CurrentCultureIgnoreCase) != -1);
                        }
                    });
            return
                (from a in results
                 select a).ToList();
        }

        /// <summary>
        /// Liefert ein Modul anhand seiner GUID.
        /// </summary>
        /// <param name="productID">
        /// Parameter GUID des Produkts
        /// </param>
        /// <returns>
        /// Liefert ein Module anhand der ID.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public Products_PVModule GetModFromId(Guid productID) {
            using (PvDbContext context = IoCFactory.Resolve<PvDbContext>()) {
                return
                    context.Products.OfType<Products_PVModule>().Include(a => a.PV_CellType).Include(
                            a => a.Company).FirstOrDefault(m => m.ID.Equals(productID));
            }
        }

        /// <summary>
        /// Ermittelt den Name der Entity.
        /// Übergabewert zum Beispiel: ef=&gt;ef.Company
        /// </summary>
        /// <typeparam name="T">
        /// Entity, von der Klasse Product abgeleitet
        /// </typeparam>
        /// <param name="path">
        /// Lambdaausdruck für die Ermittlung der Werte.
        /// </param>
        /// <returns>
        /// Liefert den Namen der Entity
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public string RefName<T>(Expression<Func<T, object>> path) {

            // A null path is refused before the body is inspected.
            if (path == null)
                throw new ArgumentNullException("path");

            var me = path.Body as MemberExpression;

            // Only a direct property of the lambda parameter is accepted. For example, ef =>
            // ef.Company returns "Company". ef => ef.Company.Name is rejected, because its inner
            // expression is a member access, not the parameter. A value-type property is wrapped
            // in a Convert node, so its Body is not a MemberExpression and it is rejected too.
            if (me == null || !(me.Member.DeclaringType.IsAssignableFrom(typeof(T))) || me.Expression.NodeType != ExpressionType.Parameter)
                throw new ArgumentException("Path expression is not a valid property accessor");

            return me.Member.Name;
        }

        /// <summary>
        /// Reserviert von System.IDisposable.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        void IDisposable.Dispose() {
        }

        #endregion

        #region IProductRepository Members

        

        /// <summary>
        /// Legt alle Produkte einer Firma in die Favoriten.
        /// </summary>
        /// <param name="companyGuid">
        /// Guid der Firma, die in die Favoriten gelegt werden soll.
        /// </param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void AddCompanyToFavorites(Guid companyGuid) {
            // An empty company Guid is ignored and changes nothing.
            if (companyGuid.Equals(Guid.Empty)) {
                return;
            }
            using (PvDbContext context = IoCFactory.Resolve<PvDbContext>()) {
                IQueryable<Guid> prods = from ic in context.Products.OfType<TEntity>()
                                         where ic.Company.ID.CompareTo(companyGuid) == 0
                                         select ic.ID;
                // A company without products of this type is still stored, with Guid.Empty as its
                // product. This way the company itself appears in the favourites.
                if (prods.Count() == 0) {
                    IFavorites.AddProduct(companyGuid, Guid.Empty);
                }
                // Each product ID of the company is added separately. Repeated calls rely on
                // IFavorites for duplicates.
                foreach (Guid protype in prods) {
                    IFavorites.AddProduct(companyGuid, protype);
                }
            }
        }

        /// <summary>
        /// Fügt ein ausgewähltes Produkt in die Produkt-Favoriten ein.
        /// Die Verbindung zur Firma teilt die Gruppierung mit, zudem wird über sortdata der Rang im Raster bestimmt.
        /// </summary>
        /// <param name="companyGuid">
        /// Parameter Guid der Firma, Produkt von der Firma sollen in die Favoriten gelegt werden.
        /// </param>
        /// <param name="productGuid">
        /// Parameter ID des ausgewählten Produkts.
        /// </param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void AddProductToFavorites(Guid companyGuid, Guid productGuid) {
            IFavorites.AddProduct(companyGuid, productGuid);
        }

        /// <summary>
        /// Löscht eine Entity und speichert die Änderungen
        /// </summary>
        /// <param name="entity">Entity</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void DeleteEntityAndCommit(object entity) {
            using (PvDbContext context = IoCFactory.Resolve<PvDbContext>()) {
                // The entity comes from another, already disposed context. It must be attached
                // here before DeleteObject can track it.
                context.Attach((IEntityWithKey) (entity as EntityObject));
                (entity as Product).ProductCertificates.Load();
                context.DeleteObject(entity);
                // The deletion is only persisted by this SaveChanges. The context is discarded
                // right afterwards.
                context.SaveChanges();
            }
        }

        /// <summary>
        /// Liefert alle Zelltypen.
        /// </summary>
        /// <returns>
        /// Liste der Zelltypen des Typs abgeleitet von ICellType.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<ICellType> GetAllCellTypes() {
            using (PvDbContext context = IoCFactory.Resolve<PvDbContext>()) {
                List<PV_CellType> cts =
                    (from ct in context.PV_CellTypeSet
                     select ct).OrderBy(ct => ct.Position).ToList();
                var list2 = new List<ICellType>();
                cts.ForEach(ct => list2.Add(ct));
                return list2;
            }
        }

        /// <summary>
        /// Liefert alle in der Datenbank erfassten Firmen.
        /// </summary>
        /// <param name="onlyFavorites">
        /// Bool, ob nur Firmen geliefert werden sollen, die als Favorit markiert wurden.
        /// </param>
        /// <param name="onlyUserDefined">
        /// Bool, ob nur Firmen geliefert werden sollen, die als Benutzereigen markiert sind.
        /// </param>
        /// <returns>
        /// Liste mit Firmen des Datenbanktyps abgeleitet von IDBcompany.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<IDBCompany> GetAllCompanies(bool onlyFavorites, bool onlyUserDefined) {
            Func<Company, bool> lambda =
                c =>
                    {
                        bool retVal = true;
                        if (onlyUserDefined) {
                            bool? isUserDefined = c.IsUserDefined;
                            // A null IsUserDefined counts as false.
                            retVal = isUserDefined.GetValueOrDefault() && isUserDefined.HasValue;
                        }
                        if (onlyFavorites) {
                            // The favourites list is fetched anew for each company tested.
                            retVal = retVal && this.IFavorites.GetAllCompanies().Contains(c.ID);
                        }
                        return retVal;
                    };
            using (PvDbContext context = IoCFactory.Resolve<PvDbContext>()) {
                IEnumerable<IDBCompany> compList =
                    context.CompanySet.Where(lambda).Select(c => ((IDBCompany) c)).Distinct();
                // The result is sorted by company name.
                var returnList = compList.OrderBy(ic => ic.Name).ToList<IDBCompany>();
                return returnList;
            }
        }

        /// <summary>
        /// Liefert alle Firmen für einen bestimmten Produkttyp zurück.
        /// Datensätze können auf Favoriten angepasst werden.
        /// </summary>
        /// <param name="onlyFavorites">
        /// Funktion nur mit Favoriten durchführen
        /// </param>
        /// <param name="onlyUserDefined">
        /// Funktion nur mit benutzerdefinierten Datensätzen durchführen
        /// </param>
        /// <returns>
        /// List of IDBCompany.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<IDBCompany> GetAllCompaniesForProductType(bool onlyFavorites, bool onlyUserDefined) {
            return this.GetAllCompaniesForProductType(onlyFavorites, onlyUserDefined, null);
        }

        /// <summary>
        /// Liefert alle Firmen für einen bestimmten Produkttyp zurück.
        /// Datensätze können auf Favoriten angepasst werden.
        /// </summary>
        /// <param name="onlyFavorites">
        /// Funktion nur mit Favoriten durchführen
        /// </param>
        /// <param name="onlyUserDefined">
        /// Funktion nur mit benutzerdefinierten Datensätzen durchführen
        /// </param>
        /// <param name="certificates">
        /// Liste der GUIDs der Zertifikate
        /// </param>
        /// <returns>
        /// Liste von Firmen abgeleitet vom Datenbanktyp IDBCompany
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<IDBCompany> GetAllCompaniesForProductType(bool onlyFavorites, bool onlyUserDefined, Guid[] certificates) {
            return this.GetAllCompaniesForProductType(onlyFavorites, onlyUserDefined, certificates, -1);
        }

        /// <summary>
        /// Hilfsmethode für die Ermittlung der Firmen abhängig von Land und Produkten.
        /// </summary>
        /// <param name="onlyFavorites">
        /// Funktion nur mit Favoriten durchführen
        /// </param>
        /// <param name="onlyUserDefined">
        /// Funktion nur mit benutzerdefinierten Datensätzen durchführen
        /// </param>
        /// <param name="certificates">
        /// Liste der GUIDS der Zertifikate
        /// </param>
        /// <param name="countryId">
        /// Id des Landes
        /// </param>
        /// <returns>
        /// Liste mit Firmen abgeleitet vom Datenbanktyp IDBCompany.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<IDBCompany> GetAllCompaniesForProductType(bool onlyFavorites, bool onlyUserDefined, Guid[] certificates, int countryId) {
            // Favourite companies are read once and reused for every product row.
            List<Guid> fav = IFavorites.GetAllCompanies();
            IConstraintManagerItem ici = null;
            // The constraint manager is optional here. Without one, no licence restriction
            // applies.
            if (iConstraintManager != null) {
                ici = iConstraintManager.GetItem(ProductTypeID);
            }
            Func<Product, bool> lambda =
                p =>
                    {
                        bool result = true;
                        if (onlyFavorites) {
                            // The favourites test replaces the initial true. The later checks are
                            // ANDed onto it.
                            result = fav.Exists(a => a.Equals(p.Company.ID));
                        }
                        if (onlyUserDefined) {
                            bool? isUserDefined = p.IsUserDefined;
                            result = result && isUserDefined.GetValueOrDefault() && isUserDefined.HasValue;
                        }
                        // The licence list narrows the companies only when it has entries. An
                        // empty list allows all.
                        if ((ici != null) && (ici.AllowedCompanyList.Count > 0)) {
                            result = result && ici.AllowedCompanyList.Contains(p.Company.ID);
                        }
                        if (certificates != null) {
                            // As in GetEntities: a company is listed for a product holding at
                            // least one of the certificates. Null turns this filter off.
                            result = result && !(p.ProductCertificates.Select(pc => pc.Certificates.ID).ToList().FindAll(a => certificates.Contains(a)).Count() == 0);
                        }
                        return result;
                    };
            using (var context = IoCFactory.Resolve<PvDbContext>()) {
                // Company is included because lambda reads p.Company.ID in memory. Rows of one
                // company resolve to the same tracked object within this context, so Distinct
                // leaves one entry per company.
                var results =
                    from c in context.Products.OfType<TEntity>().Include(a => a.Company).Where(lambda).Select(a => a.Company).
                        Distinct().OrderBy(a => a.Name)
                    select c;
                var portList = results.ToList().Select(r => (IDBCompany) r).ToList();
                return portList;
            }
        }

        /// <summary>
        /// Liefert alle in den Datensätzen erfassten Firmen zurück.
        /// </summary>
        /// <param name="onlyFavorites">
        /// Bool, ob nur Firmen in den Favoriten geliefert werden sollen.
        /// </param>
        /// <param name="onlyUserDefined">
        /// Bool, ob nur Benutzereigene Firmen geliefert werden sollen.
        /// </param>
        /// <returns>
        /// Liste mit Firmen abgeleitet von IDBCompany
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<IDBCompany> GetAllCompaniesInSystem(bool onlyFavorites, bool onlyUserDefined) {
            return this.GetAllCompanies(onlyFavorites, onlyUserDefined);
        }

        /// <summary>
        /// Liefert alle verfügbaren Länder.
        /// </summary>
        /// <returns>
        /// Liste mit Länderobjekten abgeleitet von ICountry
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<ICountry> GetAllCountries() {
            using (var context = IoCFactory.Resolve<PvDbContext>()) {
                // Countries are returned sorted by name.
                var r = (from c in context.CountrySet select c).OrderBy(a => a.Name).ToList<ICountry>();
                return r;
            }
        }

        /// <summary>
        /// Liefert eine Firma anhand der ID zurück.
        /// </summary>
        /// <param name="companyID">
        /// Guid der Firma.
        /// </param>
        /// <returns>
        /// Rückgabewert ist Firma abgeleitet von Datenbanktyp IDBCompany.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public IDBCompany GetCompanyFromID(Guid companyID) {
            using (PvDbContext ctx = IoCFactory.Resolve<PvDbContext>()) {
                return this.GetCompany(companyID, ctx);
            }
        }

        /// <summary>
        /// Liefert eine Firma anhand der Produkt-ID.
        /// </summary>
        /// <param name="productID">
        /// Guid des Produkts.
        /// </param>
        /// <returns>
        /// Liefert Firmeninformationen des Produktes.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public IDBCompany GetCompanyFromProductID(Guid productID) {
            using (PvDbContext context = IoCFactory.Resolve<PvDbContext>()) {
                // First throws when no product has this ID.
                return
                    (from p in context.Products where p.ID.Equals(productID) select p.Company).First();
            }
        }

        /// <summary>
        /// Liefert die Produkte abgeleitet von Product.
        /// Kann nur mit spezifischen Typparameter aufgerufen wird, sonst kommt eine Fehlermeldung.
        /// </summary>
        /// <returns>
        /// Eine Liste von Produkten abgeleitet von der Klasse Product.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<IProduct> GetEntities() {
            return GetEntities(false, Guid.Empty, false, true);
        }

        /// <summary>
        /// Liefert die Produkte abgeleitet von Product.
        /// Kann nur mit spezifischen Typparameter aufgerufen wird, sonst kommt eine Fehlermeldung.
        /// </summary>
        ///  <param name="onlyFavorites">
        /// Funktion nur mit Favoriten durchführen
        /// </param>
        /// <returns>
        /// Eine Liste von Produkten abgeleitet von der Klasse Product.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<IProduct> GetEntities(bool onlyFavorites) {
            return GetEntities(onlyFavorites, Guid.Empty, false);
        }

        /// <summary>
        /// Liefert die Produkte abgeleitet von Product.
        /// Kann nur mit spezifischen Typparameter aufgerufen wird, sonst kommt eine Fehlermeldung.
        /// </summary>
        /// <param name="onlyFavorites">
        /// Funktion nur mit Favoriten durchführen
        /// </param>
        /// <param name="compGuid">
        /// Guid der Firma
        /// </param>
        /// <returns>
        /// Eine Liste von Produkten abgeleitet von der Klasse Product.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<IProduct> GetEntities(bool onlyFavorites, Guid compGuid) {
            return GetEntities(onlyFavorites, compGuid, false);
        }

        /// <summary>
        /// Liefert die Produkte abgeleitet von Product.
        /// Kann nur mit spezifischen Typparameter aufgerufen werden, sonst kommt eine Fehlermeldung.
        /// <seealso cref="IProduct"/>
        /// </summary><param name="onlyFavorites">
        /// Funktion nur mit Favoriten durchführen
        /// </param>
        /// <param name="compGuid">
        /// Guid der Firma
        /// </param>
        /// <param name="onlyUserDataSets">
        /// Params, ob nur benutzerdefinierte Datensätze benötigt werden
        /// </param>
        /// <returns>
        /// Eine Liste von Produkten abgeleitet von der Klasse Product.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<IProduct> GetEntities(bool onlyFavorites, Guid compGuid, bool onlyUserDataSets) {
            return GetEntities(onlyFavorites, compGuid, onlyUserDataSets, false);
        }

        /// <summary>
        /// Liefert die Produkte abgeleitet von Product.
        /// Kann nur mit spezifischen Typparameter aufgerufen wird, sonst kommt eine Fehlermeldung.
        /// </summary>
        /// <param name="onlyFavorites">
        /// Funktion nur mit Favoriten durchführen
        /// </param>
        /// <param name="compGuid">
        /// Guid der Firma
        /// </param>
        /// <param name="onlyUserDataSets">
        /// Params, ob nur benutzerdefinierte Datensätze benötigt werden
        /// </param>
        /// <param name="withNotAvailableProducts">
        /// Params, ob auch nicht verfügbare Produkte geliefert werden sollen
        /// </param>
        /// <returns>
        /// Eine Liste von Produkten abgeleitet von der Klasse Product.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<IProduct> GetEntities(bool onlyFavorites, Guid compGuid, bool onlyUserDataSets, bool withNotAvailableProducts) {
            return this.GetEntities(onlyFavorites, compGuid, onlyUserDataSets, withNotAvailableProducts, null);
        }

        /// <summary>
        /// Liefert die Produkte abgeleitet von Product.
        /// Kann nur mit spezifischen Typparameter aufgerufen wird, sonst kommt eine Fehlermeldung.
        /// <seealso cref="Product"/>
        /// </summary>
        /// <param name="onlyFavorites">
        /// Funktion nur mit Favoriten durchführen
        /// </param>
        /// <param name="compGuid">
        /// Guid der Firma
        /// </param>
        /// <param name="onlyUserDataSets">
        /// Params, ob nur benutzerdefinierte Datensätze benötigt werden
        /// </param>
        /// <param name="withNotAvailableProducts">
        /// Params, ob auch nicht verfügbare Produkte geliefert werden sollen
        /// </param>
        /// <param name="certificates">
        /// Liste der GUIDs der Zertifikate
        /// </param>
        /// <returns>
        /// Eine Liste von Produkten abgeleitet von der Klasse Product.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<IProduct> GetEntities(bool onlyFavorites, Guid compGuid, bool onlyUserDataSets, bool withNotAvailableProducts, Guid[] certificates) {
            // The favourites list is read once, before filtering, rather than once per product.
            var favlist = IFavorites.GetAllProductsFromCompany(compGuid);
            // GetItem may return null. Every use of ic below checks for null and then applies no
            // licence constraint.
            var ic = iConstraintManager.GetItem(ProductTypeID);
            Func<Product, bool> lambda =
                p =>
                    {
                        bool result = true;

                        // This replaces the initial true. Every later check is ANDed onto it, so a
                        // product of another type never passes, whatever the other flags say.
                        result = p.ProductType.ID.Equals(ProductTypeID);
                        // With a concrete company the caller's choice wins and AllowedCompanyList
                        // is not consulted. Only with Guid.Empty does the licence list limit the
                        // companies.
                        if (!compGuid.Equals(Guid.Empty)) {
                            result = result && p.Company.ID.Equals(compGuid);
                        }
                        else {
                            if ((ic != null) && (ic.AllowedCompanyList.Count > 0)) {
                                result = result && ic.AllowedCompanyList.Exists(a => a.Equals(p.Company.ID));
                            }
                        }
                        // An empty AllowedProductsList means no restriction, not "nothing
                        // allowed". The same rule holds for AllowedCompanyList.
                        if ((ic != null) && (ic.AllowedProductsList.Count > 0)) {
                            result = result && ic.AllowedProductsList.Contains(p.ID);
                        }
                        if (onlyFavorites) {
                            result = result && favlist.Contains(p.ID);
                        }
                        if (onlyUserDataSets) {
                            bool? isUserDefined = p.IsUserDefined;
                            // A null IsUserDefined counts as false, so it is excluded when only
                            // user data sets are requested.
                            result = result && isUserDefined.GetValueOrDefault() && isUserDefined.HasValue;
                        }
                        if (!withNotAvailableProducts) {
                            bool? isAvailable = p.IsAvailable;
                            // A null IsAvailable counts as not available. Such products only
                            // appear when withNotAvailableProducts is true.
                            result = result && isAvailable.GetValueOrDefault() && isAvailable.HasValue;
                        }
                        if (certificates != null) {
                            // A product passes only if at least one of its certificate IDs is in
                            // certificates. Null turns this filter off. A non-null empty array
                            // matches nothing, so every product is dropped.
                            result = result && !(p.ProductCertificates.Select(pc => pc.Certificates.ID).ToList().FindAll(a => certificates.Contains(a)).Count() == 0);
                        }
                        return result;
                    };
            var watch = new Stopwatch();
            watch.Start();
            using (var context = IoCFactory.Resolve<PvDbContext>()) {
                // lambda is a Func, not an Expression, so this Where runs in memory over every row
                // of the entity set. Any navigation property the filters read (Company,
                // ProductType, ProductCertificates) has to be reachable after loading, which is
                // why GetEntitySet adds its Includes.
                var l = this.GetEntitySet(context).Where(lambda).Where(i =>
                    {
                        // EnhancedConstraints is applied after all built-in filters. When it is
                        // null, nothing extra is filtered.
                        if (this.EnhancedConstraints != null) {
                            return this.EnhancedConstraints.Invoke(i);
                        }
                        return true;
                    });
                var results = from a in l.Select(a => ((IProduct) a)) orderby a.Name select a;
                // The list is sorted by Name again after materialising, so the returned order is
                // by Name.
                var returnList = results.ToList().OrderBy(a => a.Name).ToList();
                watch.Stop();
                var time = watch.ElapsedMilliseconds;
                return returnList;
            }
        }

        /// <summary>
        /// Liefert eine Produktliste anhand der ID-Liste als List&lt;Entity&gt;
        /// </summary>
        /// <param name="productIDs">
        /// Parameter IEnumerable&lt;Guid&gt; der Guids der Produkte.
        /// </param>
        /// <returns>
        /// Liefert IEnumerable&lt;Entity&gt;, kann als object oder als List&lt;Entity&gt;
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<IProduct> GetEntityFromIDList(IEnumerable<Guid> productIDs) {
            using (var context = IoCFactory.Resolve<PvDbContext>()) {
                var results =
                    from a in this.GetEntitySet(context) where productIDs.Contains(a.ID) select a;
                List<IProduct> returnList = results.ToList<IProduct>();
                return returnList;
            }
        }

        /// <summary>
        /// Liefert eine Entity anhand der ID.
        /// </summary>
        /// <param name="productID">
        /// Parameter Guid der Entity.
        /// </param>
        /// <returns>
        /// Entity abgeleitet von Entity.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public IProduct GetEntityFromID(Guid productID) {

            using (var context = IoCFactory.Resolve<PvDbContext>()) {
                var results = from a in this.GetEntitySet(context) where a.ID.Equals(productID) select a;
                // FirstOrDefault returns null when the ID is unknown for this entity type.
                return results.FirstOrDefault();
            }
        }

        /// <summary>
        /// Liefert die FieldInfos des Produkttyps.
        /// </summary>
        /// <returns>
        /// Liste mit FieldInfos.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<ProductFieldInfo> GetFieldInfo() {
            return GetFieldInfoForType();
        }

        /// <summary>
        /// Rückgabewert true, wenn die Firma in den Favoriten eingetragen ist.
        /// </summary>
        /// <param name="companyGuid">
        /// Parameter GUID der Firma
        /// </param>
        /// <returns>
        /// Rückgabe true or false
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool IsCompanyInFavorites(Guid companyGuid) {
            return IFavorites.IsCompanyInFavorites(companyGuid);
        }

        /// <summary>
        /// Rückgabewert true, wenn das Produkt in den Favoriten eingetragen ist.
        /// </summary>
        /// <param name="productGuid">
        /// Parameter GUID des Produkts
        /// </param>
        /// <returns>
        /// Rückgabe true or false
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool IsProductInFavorites(Guid productGuid) {
            return IFavorites.IsProductInFavorites(productGuid);
        }

        /// <summary>
        /// Legt ein neues Produkt aus dem Template des Produkttyps an.
        /// </summary>
        /// <param name="companyGuid">
        /// Der Parameter CompanyGuid der Firma
        /// </param>
        /// <returns>
        /// Liefert ein neues Produkt aus einem bestimmten Template.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public IProduct NewProduct(Guid companyGuid) {
            using (var context = IoCFactory.Resolve<PvDbContext>()) {
                // The new product is a copy of the type's template, created in this context. Its
                // fields start from the template values.
                TEntity p = context.NewProductFromTemplate<TEntity>();
                p.ID = Guid.NewGuid();
                // New products are always marked user-defined and available. This makes them show
                // up in default queries and user-only queries.
                p.IsUserDefined = true;
                p.IsAvailable = true;
                // With Guid.Empty the placeholder company from GetCompany is assigned.
                p.Company = this.GetCompany(companyGuid, context);
                // The localised "new" text is appended to the template name. For example, "Module"
                // becomes "Module (" + RS_Neu + ")".
                p.Name = p.Name + " (" + Resources.RS_Neu + ")";
                // The new product is saved before the context is disposed. The returned object is
                // detached from then on.
                context.SaveChanges();
                return p;
            }
        }

        /// <summary>
        /// Legt eine Kopie des Produkts als neues, benutzerdefiniertes Produkt derselben Firma an.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public IProduct CopyProduct(IProduct source) {
            using (var context = IoCFactory.Resolve<PvDbContext>()) {
                var sourceId = source.ID;
                TEntity s = this.GetEntitySet(context).First(a => a.ID == sourceId);
                TEntity p = context.CopyProduct(s);
                p.ID = Guid.NewGuid();
                p.IsUserDefined = true;
                p.Company = s.Company;
                context.AddToProducts(p);
                context.SaveChanges();
                return p;
            }
        }

        /// <summary>
        /// Löscht eine Firma aus den Favoriten.
        /// </summary>
        /// <param name="companyGuid">
        /// Parameter Guid der Firma.
        /// </param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void RemoveCompanyFromFavorites(Guid companyGuid) {
            IFavorites.RemoveCompany(companyGuid);
        }

        /// <summary>
        /// Löscht ein Produkt aus den Favoriten.
        /// </summary>
        /// <param name="companyGuid">
        /// Parameter Guid der Firma
        /// </param>
        /// <param name="prodGuid">
        /// Parameter Guid des Produkts.
        /// </param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void RemoveProductFromFavorites(Guid companyGuid, Guid prodGuid) {
            IFavorites.RemoveProduct(companyGuid, prodGuid);
        }

        /// <summary>
        /// Liefert eine Firma anhand der GUID.
        /// </summary>
        /// <param name="CompanyGuid">
        /// Parameter Guid der Firma
        /// </param>
        /// <param name="ctx">
        /// Instanz des DB-Kontextes
        /// </param>
        /// <returns>
        /// Firma als EFModel.Company
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected Company GetCompany(Guid CompanyGuid, PvDbContext ctx) {
            IQueryable<Company> q;
            if (CompanyGuid.Equals(Guid.Empty)) {
                // With Guid.Empty the placeholder company is chosen: one whose name contains
                // "Enter" and which is not user-defined.
                q = from ic in ctx.CompanySet
                    where (ic.Name.Contains("Enter") && ic.IsUserDefined.Value == false)
                    select ic;
            }
            else {
                q = from ic in ctx.CompanySet
                    where ic.ID.CompareTo(CompanyGuid) == 0
                    select ic;
            }
            // First throws if no matching company exists. There is no null result.
            return q.First();
        }

        /// <summary>
        /// Liefert die FieldInfos eines bestimmten Produkttyps.
        /// </summary>
        /// <returns>
        /// Liste mit Feldinfos des Produkttyps.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected List<ProductFieldInfo> GetFieldInfoForType() {
            // TEntity must carry AlsavexProduct3Attribute, otherwise p is null and the next line
            // throws.
            var p =
                (AlsavexProduct3Attribute)
                Attribute.GetCustomAttribute(typeof(TEntity), typeof(AlsavexProduct3Attribute));
            return p.GetFieldInfo();
        }
        
        /// <summary>
        /// Hilfsmethode, wird für das Verhindern der Duplizierung von Code verwendet.
        /// </summary>
        /// <param name="context">
        /// Instanz des ProductContext
        /// </param>
        /// <returns>
        /// Liefert je nach der zu verwendenden TEntity die Elementsequenz für die Entity.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private IQueryable<TEntity> GetEntitySet(PvDbContext context) {

            // Eine PV-Modul
            if (typeof(TEntity) == typeof(Products_PVModule)) {
                return
                    context.Products.OfType<Products_PVModule>().Include(b => b.Company).Include(b => b.ProductType).Include(
                        b => b.PV_CellType)
                        .AsQueryable() as IQueryable<TEntity>;
            }

            // Ein Wechselrichter ?
            if (typeof(TEntity) == typeof(Products_PVInvGridConn)) {
                return
                    context.Products.OfType<Products_PVInvGridConn>().Include(b => b.Company).Include(b => b.ProductType).Include(
                        b => b.InvMPP)
                        .AsQueryable() as IQueryable<TEntity>;
            }

            // Eine Batterie ?
            if (typeof(TEntity) == typeof(Products_PVBattery)) {
                return
                    context.Products.OfType<Products_PVBattery>().Include(b => b.Company).Include(b => b.ProductType)
                        .Include(b => b.BatteryApplications)
                        .Include(b => b.BatteryNorms).Include(b => b.BatteryConstructions).Include(b => b.BatteryTypes)
                        .Include(b => b.BatteryFenceConstructions)
                        .Include(b => b.BatterieCapacityCurrentPoints).AsQueryable() as IQueryable<TEntity>;
            }

            // Ein Generator ?
            if (typeof(TEntity) == typeof(Products_Generator)) {
                return
                    context.Products.OfType<Products_Generator>().Include(b => b.Company).Include(b => b.ProductType).Include(
                        b => b.ProductCertificates).Include(b => b.Fuels)
                        .AsQueryable() as IQueryable<TEntity>;
            }

            // Ein bidirektonaler Wechselrichter ?
            if (typeof(TEntity) == typeof(Products_PVInvBidirectional)) {
                return
                    context.Products.OfType<Products_PVInvBidirectional>().Include(b => b.Company).Include(b => b.ProductType)
                        .Include(b => b.InvBiDirectEfficiencyPoints)
                        .AsQueryable() as IQueryable<TEntity>;
            }

            // Any TEntity not listed above yields null. The queries built on GetEntitySet then
            // fail.
            return null;
        }

        #endregion
	}
}
