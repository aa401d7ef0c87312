/*
 * Converts product and tariff entities of an Entity Framework object context to flat XML and back,
 * using a DataContractSerializer for every single entity. Writing starts from a root element named
 * by one of the tag properties; addIt then serializes the related entities and the main entity as
 * sibling children under it. addIt detaches each object from the assigned context while writing
 * it, so context must be set before any ToXML call. Reading looks up children of the given element
 * whose local name equals an entity's type name, deserializes them with XElementToObject and
 * rebuilds collections and references in memory. The _3_1 readers instead point lookup references
 * at existing rows through EntityKeys built from integer ids in the XML, and TestIfDb_3_5 renames
 * model names in older exports before they are read.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml.Linq;
using System.Runtime.Serialization;
using System.Data;
using System.Data.Objects;
using System.Data.Objects.DataClasses;
using System.Diagnostics;
using System.IO;
using QuareTix.PV.DB.Infrastructure;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Contracts;
using QuareTix.Common;

namespace QuareTix.PV.DB {
    public class DBEntitySerializer : IDisposable {
        private const string PV_DB_NAMESPACE = "QuareTix.PV.DB";
        private const string PV_MODEL_NAMESPACE = "QuareTix.PV.Contracts.Model";
        /// <summary>
        /// EntityKey expects a qualified name of the form "Container.EntitySet", so this prefix
        /// must equal the entity container's name for the keys built below to resolve.
        /// </summary>
        private const string STR_Context = "PvDbContext";

        #region Tags

        /// <summary>
        /// Root element names used by the ToXML methods. The readers never check the name of the
        /// element they are given; they only look at its children.
        /// </summary>
        public string TagBattery { get { return "Products_PVBattery"; } }
        public string TagGenerator { get { return "Products_Generator"; } }
        public string TagInverter { get { return "Products_PVInvGridConn"; } }
        public string TagInverterOffGrid { get { return "Products_PVInvBidirectional"; } }
        public string TagPvModule { get { return "Products_PVModule"; } }
        public string TagTarif { get { return "Tariff"; } }

        /// <summary>
        /// Field names in the inverter entries of a project file of the older format: the field that
        /// holds the inverter's GUID, and the one that holds its type name (the columns "GUID" and
        /// "Typ" of the version 2.0 database).
        /// </summary>
        public const string INVERTER_ID_TAG = "GUID";
        public const string INVERTER_GUID_TAG = "Typ";

        #endregion Tags

        public QuareTix.PV.Contracts.AlsavexEventHandlerWithConfirmation UpdateConfirmation {
            get;
            set;
        }

        /// <summary>
        /// Required by addIt, which detaches and re-attaches every written object through it; any
        /// ToXML call throws while it is null. The reading methods do not use it.
        /// </summary>
        public QuareTix.PV.Contracts.Model.PvDbContext context { get; set; }


        /// <summary>
        /// Reads the Company element from the parentXML and builds the Company object from it.
        /// </summary>
        /// <param name="parentXML"> The xml element holding the Company element</param>
        public Company CompanyFromXml(XElement parentXML) {
            // Matches on the local name only, so any XML namespace is accepted, and takes the
            // first match. If no Company child exists, null is passed on and XElementToObject
            // fails with a NullReferenceException.
            XElement aCompXML = (from XElement xel in parentXML.Elements()
                                 where xel.Name.LocalName.Equals("Company")
                                 select xel).FirstOrDefault();
            Company aCompany = this.XElementToObject<Company>(aCompXML);
            return aCompany;
        }

        /// <summary>
        /// Builds a Products_Generator with its fuel consumptions and certificates from the parentXML.
        /// </summary>
        /// <param name="parentXML"> The xml element holding the entire tree of the generator</param>
        public Products_Generator GeneratorFromXml(XElement parentXML) {
            var aGenerators = GetObjectFromXML<Products_Generator>(parentXML);
            // The fuel consumptions are siblings of the generator element under parentXML, not
            // nested inside it, which is the flat layout Products_GeneratorToXML writes; zero
            // matches leave the collection unchanged.
            foreach (XElement theXml in
                (from XElement xel in parentXML.Elements()
                 where xel.Name.LocalName.Equals(typeof(QuareTix.PV.Contracts.Model.GeneratorFuelConsumptions).Name)
                 select xel)) {
                 QuareTix.PV.Contracts.Model.GeneratorFuelConsumptions aFuelConsumption = this.XElementToObject<QuareTix.PV.Contracts.Model.GeneratorFuelConsumptions>(theXml);
                aGenerators.GeneratorFuelConsumptions.Add(aFuelConsumption);
            }
            addProducts(parentXML, aGenerators);
            return aGenerators;
        }

        /// <summary>
        /// Retrieves an XML-element and converts it to an instance of type 'T'.
        /// 
        /// Important:!!!
        /// The first element of xmlElement with the name 'T' will be retrieved.
        /// Therefore the XML should only contain one element of this type.
        /// </summary>
        /// <typeparam name="T">The type into which the XML is converted.</typeparam>
        /// <param name="xmlElement">The XML-element that is to be parsed.</param>
        public T GetObjectFromXML<T>(XElement xmlElement) {
            // Uses the short type name without namespace, so for Products_PVModule the child
            // element must be named "Products_PVModule".
            var elementName = typeof(T).Name;
            var aComp = xmlElement.Elements()
                .Where(x => x.Name.LocalName.Equals(elementName))
                .FirstOrDefault();

            // When no child matches, aComp is null and the conversion throws instead of returning
            // a default value.
            return XElementToObject<T>(aComp);
        }

        /// <summary>
        /// Builds only the battery, its capacity/current points and its certificates; Company and
        /// the five lookup entities are added by the Products_PVBatterie... wrappers.
        /// </summary>
        public Products_PVBattery PVBatteryFromXml(XElement parentXML) {
            var aBsAdptr = GetObjectFromXML<Products_PVBattery>(parentXML);
            foreach (XElement thePts in
                (from XElement xel in parentXML.Elements()
                 where xel.Name.LocalName.Equals(typeof(QuareTix.PV.Contracts.Model.BatterieCapacityCurrentPoints).Name)
                 select xel)) {
                QuareTix.PV.Contracts.Model.BatterieCapacityCurrentPoints aBatteryCap = this.XElementToObject<QuareTix.PV.Contracts.Model.BatterieCapacityCurrentPoints>(thePts);
                aBsAdptr.BatterieCapacityCurrentPoints.Add(aBatteryCap);
            }
            addProducts(parentXML, aBsAdptr);
            return aBsAdptr;
        }

        public Products_PVInvBidirectional PVInvBidirectionalFromXml(XElement parentXML) {
            var aBsAdptr = GetObjectFromXML<Products_PVInvBidirectional>(parentXML);
            foreach (XElement thePts in
                (from XElement xel in parentXML.Elements()
                 where xel.Name.LocalName.Equals(typeof(QuareTix.PV.Contracts.Model.InvBiDirectEfficiencyPoints).Name)
                 select xel)) {
                QuareTix.PV.Contracts.Model.InvBiDirectEfficiencyPoints aInvBiDirEfficiencyPts = this.XElementToObject<QuareTix.PV.Contracts.Model.InvBiDirectEfficiencyPoints>(thePts);
                aBsAdptr.InvBiDirectEfficiencyPoints.Add(aInvBiDirEfficiencyPts);
            }
            addProducts(parentXML, aBsAdptr);
            return aBsAdptr;
        }

        /// <summary>
        /// Reads two independent sibling groups, InvMPP and InvEfficiencyPoint elements, each in
        /// document order.
        /// </summary>
        public Products_PVInvGridConn PVInvGridConnFromXml(XElement parentXML) {
            var aBsAdptr = GetObjectFromXML<Products_PVInvGridConn>(parentXML);
            foreach (XElement thePts in
                (from XElement xel in parentXML.Elements()
                 where xel.Name.LocalName.Equals(typeof(QuareTix.PV.Contracts.Model.InvMPP).Name)
                 select xel)) {
                QuareTix.PV.Contracts.Model.InvMPP anInvMPP = this.XElementToObject<QuareTix.PV.Contracts.Model.InvMPP>(thePts);
                aBsAdptr.InvMPP.Add(anInvMPP);
            }
            foreach (XElement thePts in
                (from XElement xel in parentXML.Elements()
                 where xel.Name.LocalName.Equals(typeof(QuareTix.PV.Contracts.Model.InvEfficiencyPoint).Name)
                 select xel)) {
                QuareTix.PV.Contracts.Model.InvEfficiencyPoint anInvMPP = this.XElementToObject<QuareTix.PV.Contracts.Model.InvEfficiencyPoint>(thePts);
                aBsAdptr.InvEfficiencyPoints.Add(anInvMPP);
            }
            addProducts(parentXML, aBsAdptr);
            return aBsAdptr;
        }

        /// <summary>
        /// A module has no child collection besides its certificates.
        /// </summary>
        public Products_PVModule PVModuleFromXml(XElement parentXML) {
            var aGeneric = GetObjectFromXML<Products_PVModule>(parentXML);
            addProducts(parentXML, aGeneric);
            return aGeneric;
        }

        /// <summary>
        /// Adds every ProductCertificate sibling to the product's certificate collection; with none
        /// present, the collection stays as deserialized.
        /// </summary>
        private void addProducts(XElement parentElement, Product parentProduct) {
            var elementName = typeof(QuareTix.PV.Contracts.Model.ProductCertificate).Name;
            var certificates = parentElement.Elements().Where(x => x.Name.LocalName.Equals(elementName));
            foreach (var cert in certificates) {
                var certificate = XElementToObject<QuareTix.PV.Contracts.Model.ProductCertificate>(cert);
                parentProduct.ProductCertificates.Add(certificate);
            }
        }

        #region ver 3x, Products_....

        /// <summary>
        /// Full-graph form: Company and PV_CellType are deserialized as whole objects from the
        /// siblings that Products_PVModuleToXML writes.
        /// </summary>
        public Products_PVModule Products_PVModuleFromXML(XElement parentXML) {
            var aModule = PVModuleFromXml(parentXML);
            addCompany(aModule, parentXML);
            aModule.PV_CellType = GetObjectFromXML<PV_CellType>(parentXML);
            return aModule;
        }

        /// <summary>
        /// Reads no Company and sets the cell type only as a key. The module element's
        /// PVCellTypReference child holds a serialized EntityKey, whose integer value is mapped to
        /// a GUID.
        /// </summary>
        public Products_PVModule Products_PVModuleFromXML_3_1(XElement parentXML) {
            Products_PVModule pvModule = PVModuleFromXml(parentXML);
            XElement moduleXML_deSer = (from XElement xel in parentXML.Elements()
                                        where xel.Name.LocalName.Equals(typeof(Products_PVModule).Name)
                                        select xel).FirstOrDefault();

            // moduleXML_deSer is null if no Products_PVModule child exists, and this query then
            // throws.
            XElement pvCellXML_deSer = (from XElement xel in moduleXML_deSer.Elements()
                                        where xel.Name.LocalName.Equals("PVCellTypReference")
                                        select xel).FirstOrDefault();

            XElement keyXML_deSer = getKeyValueXML(pvCellXML_deSer);
            // ToInt turns the Value element's text into an integer, and PVCellTypNames maps that
            // integer to the GUID under which the cell type row is stored.
            var aGUID = PVCellTypNames.GetGuidForCellType(keyXML_deSer.Value.ToInt());
            // The key names the entity set of the product context, "PvDbContext.PV_CellTypeSet".
            var anEntityKey = new EntityKey(STR_Context + ".PV_CellTypeSet", "ID", aGUID);
            // Setting only the EntityKey links the module to an existing cell type row without
            // loading or creating that entity.
            pvModule.PV_CellTypeReference.EntityKey = anEntityKey;
            return pvModule;
        }

        /// <summary>
        /// Serializes a given instance of Products_PVModule to XML.
        /// </summary>
        /// <param name="pvModule">The object to be serialized.</param>
        public XElement Products_PVModuleToXML(Products_PVModule pvModule) {
            // Writes the cell type, then Company and certificates, and the module itself last; the
            // readers find elements by name, so this order does not affect them.
            XElement aModule = new XElement(TagPvModule);
            addIt(pvModule.PV_CellType, aModule);
            addProductsIt(pvModule, aModule);
            addIt(pvModule, aModule);
            return aModule;
        }

        /// <summary>
        /// Writes Company and then every certificate as siblings under anElement.
        /// </summary>
        private void addProductsIt(Product aProduct, XElement anElement) {
            addIt(aProduct.Company, anElement);

            var anotherList = new List<ProductCertificate>();
            // Load queries through the product's context, so the product must be attached; this
            // ensures certificates not fetched yet are written too.
            if (!aProduct.ProductCertificates.IsLoaded) {
                aProduct.ProductCertificates.Load();
            }
            // The certificates are copied into a separate list first, so the loop does not
            // enumerate the entity collection while addIt detaches and re-attaches each
            // certificate.
            aProduct.ProductCertificates.ToList().ForEach(item => anotherList.Add(item));
            foreach (var aCert in anotherList) {
                addIt(aCert, anElement);
            }
        }

        /// <summary>
        /// Replaces any existing Company with a new object deserialized from the "Company" sibling.
        /// </summary>
        private void addCompany(Product aProduct, XElement parentXML) {
            aProduct.Company = this.CompanyFromXml(parentXML);
        }

        public Products_PVInvGridConn Products_PVInvGridConnFromXML(XElement parentXML) {
            var anInverter = this.PVInvGridConnFromXml(parentXML);
            addCompany(anInverter, parentXML);
            return anInverter;
        }

        /// <summary>
        /// Unlike Products_PVInvGridConnFromXML, no Company is read; the inverter holds only what
        /// PVInvGridConnFromXml builds.
        /// </summary>
        public Products_PVInvGridConn Products_PVInvGridConnFromXML_3_1(XElement parentXML) {
            var anInverter = this.PVInvGridConnFromXml(parentXML);
            return anInverter;
        }

        public XElement Products_PVInvGridConnToXML(Products_PVInvGridConn anObj) {
            // TickCount is in milliseconds, so elapsed becomes the duration of the export.
            // Debug.WriteLine produces output only in builds with DEBUG defined.
            var elapsed = Environment.TickCount;
            XElement anInv = new XElement(this.TagInverter);
            addProductsIt(anObj, anInv);
            var theMPP = new List<InvMPP>();
            // The MPP entries and efficiency points are snapshotted into lists before addIt
            // handles each one.
            anObj.InvMPP.ToList().ForEach(item => { theMPP.Add(item); });
            foreach (var anMPP in theMPP) {
                addIt(anMPP, anInv);
            }
            var theEffPts = new List<InvEfficiencyPoint>();
            anObj.InvEfficiencyPoints.ToList().ForEach(item => { theEffPts.Add(item); });
            foreach (var anEffPoint in theEffPts) {
                addIt(anEffPoint, anInv);
            }
            // The inverter itself is written after all its dependents.
            addIt(anObj, anInv);
            elapsed = Environment.TickCount - elapsed;
            Debug.WriteLine("TimeToSaveInv: " + elapsed);
            return anInv;
        }

        public Products_PVInvBidirectional Products_PVInvBidirectionalFromXML(XElement parentXML) {
            var anInverter = this.PVInvBidirectionalFromXml(parentXML);
            addCompany(anInverter, parentXML);
            return anInverter;
        }

        public Products_PVInvBidirectional Products_PVInvBidirectionalFromXML_3_1(XElement parentXML) {
            var anInverter = this.PVInvBidirectionalFromXml(parentXML);
            return anInverter;
        }

        public XElement Products_PVInvBidirectionalToXML(Products_PVInvBidirectional anObj) {
            XElement anInv = new XElement(this.TagInverterOffGrid);
            addProductsIt(anObj, anInv);
            // ToArray takes a snapshot of the efficiency points before each one is detached and
            // re-attached by addIt.
            foreach (var anPt in anObj.InvBiDirectEfficiencyPoints.ToArray()) {
                addIt(anPt, anInv);
            }
            addIt(anObj, anInv);
            return anInv;
        }

        public Products_Generator Products_GeneratorFromXML(XElement parentXML) {
            var gn = GeneratorFromXml(parentXML);
            addCompany(gn, parentXML);
            // Fuels is read from the first Fuels sibling, which Products_GeneratorToXML writes.
            gn.Fuels = GetObjectFromXML<QuareTix.PV.Contracts.Model.Fuels>(parentXML);
            return gn;
        }

        public Products_Generator Products_GeneratorFromXML_3_1(XElement parentXML) {
            return GeneratorFromXml(parentXML);
        }

        public XElement Products_GeneratorToXML(Products_Generator anObj) {
            XElement aGenerator = new XElement(this.TagGenerator);
            addProductsIt(anObj, aGenerator);
            foreach (var aGenObj in anObj.GeneratorFuelConsumptions.ToArray()) {
                addIt(aGenObj, aGenerator);
            }
            // A null Fuels would throw here, because addIt calls GetType on its argument.
            addIt(anObj.Fuels, aGenerator);
            addIt(anObj, aGenerator);
            return aGenerator;
        }

        public Products_PVBattery Products_PVBatterieFromXML(XElement parentXML) {
            var aBsAdptr = PVBatteryFromXml(parentXML);
            addCompany(aBsAdptr, parentXML);
            // Each lookup entity is deserialized as a whole object from the first sibling with its
            // type name; a missing one throws.
            aBsAdptr.BatteryApplications = GetObjectFromXML<QuareTix.PV.Contracts.Model.BatteryApplications>(parentXML);
            aBsAdptr.BatteryConstructions = GetObjectFromXML<QuareTix.PV.Contracts.Model.BatteryConstructions>(parentXML);
            aBsAdptr.BatteryFenceConstructions = GetObjectFromXML<QuareTix.PV.Contracts.Model.BatteryFenceConstructions>(parentXML);
            aBsAdptr.BatteryNorms = GetObjectFromXML<QuareTix.PV.Contracts.Model.BatteryNorms>(parentXML);
            aBsAdptr.BatteryTypes = GetObjectFromXML<QuareTix.PV.Contracts.Model.BatteryTypes>(parentXML);
            return aBsAdptr;
        }

        public Products_PVBattery Products_PVBatterieFromXML_3_1(XElement parentXML) {
            // Variant for exports in which the five battery lookups are stored as references: each
            // sits under a "Products" child element and holds an EntityKey whose integer value is
            // mapped to a GUID.
            var aBsAdptr = this.PVBatteryFromXml(parentXML);

            // batterytypes ref
            XElement batData = (from XElement xel in parentXML.Elements() where xel.Name.LocalName.Equals("Products") select xel).FirstOrDefault();
            // batData is the "Products" child; if it or its "BatteryTypes" child is missing, the
            // next query or getKeyValueXML throws.
            XElement batnorm = (from XElement xel in batData.Elements() where xel.Name.LocalName.Equals("BatteryTypes") select xel).FirstOrDefault();
            XElement keyXML_deSer = getKeyValueXML(batnorm);
            var aGUID = BatteryTypesNames.GetGuidForBatteryType(keyXML_deSer.Value.ToInt());
            // These entity set names carry no "Set" suffix, unlike PV_CellTypeSet; each must match
            // the set name in the model or the key will not resolve.
            aBsAdptr.BatteryTypesReference.EntityKey = new EntityKey(STR_Context + ".BatteryTypes", "ID", aGUID);

            // batteryapplications ref
            batnorm = (from XElement xel in batData.Elements() where xel.Name.LocalName.Equals("BatteryApplications") select xel).FirstOrDefault();
            keyXML_deSer = getKeyValueXML(batnorm);
            aGUID = BatteryApplicationsNames.GetGuidForIntId(keyXML_deSer.Value.ToInt());
            aBsAdptr.BatteryApplicationsReference.EntityKey = new EntityKey(STR_Context + ".BatteryApplications", "ID", aGUID);

            // batteryconst ref
            batnorm = (from XElement xel in batData.Elements() where xel.Name.LocalName.Equals("BatteryConstructions") select xel).FirstOrDefault();
            keyXML_deSer = getKeyValueXML(batnorm);
            aGUID = BatteryConstructionsNames.GetGuidForIntId(keyXML_deSer.Value.ToInt());
            aBsAdptr.BatteryConstructionsReference.EntityKey = new EntityKey(STR_Context + ".BatteryConstructions", "ID", aGUID);

            // batteryfenceconst ref
            batnorm = (from XElement xel in batData.Elements() where xel.Name.LocalName.Equals("BatteryFenceConstructions") select xel).FirstOrDefault();
            keyXML_deSer = getKeyValueXML(batnorm);
            aGUID = BatteryFenceConstructionsNames.GetGuidForIntId(keyXML_deSer.Value.ToInt());
            aBsAdptr.BatteryFenceConstructionsReference.EntityKey = new EntityKey(STR_Context + ".BatteryFenceConstructions", "ID", aGUID);

            // batterynorms ref
            batnorm = (from XElement xel in batData.Elements() where xel.Name.LocalName.Equals("BatteryNorms") select xel).FirstOrDefault();
            keyXML_deSer = getKeyValueXML(batnorm);
            // Types and norms use their own mapping methods; the other three use GetGuidForIntId.
            // Each turns the stored integer into the GUID of the row.
            aGUID = BatteryNormsNames.GetGuidForBatteryNorm(keyXML_deSer.Value.ToInt());
            aBsAdptr.BatteryNormsReference.EntityKey = new EntityKey(STR_Context + ".BatteryNorms", "ID", aGUID);
            return aBsAdptr;
        }

        /// <summary>
        /// The lookup entities are written as whole objects, the form that
        /// Products_PVBatterieFromXML reads back.
        /// </summary>
        public XElement Products_PVBatteryToXML(Products_PVBattery anObj) {
            XElement aBatAdaptr = new XElement(TagBattery);
            addProductsIt(anObj, aBatAdaptr);
            foreach (var aBatPt in anObj.BatterieCapacityCurrentPoints.ToArray()) {
                addIt(aBatPt, aBatAdaptr);
            }
            addIt(anObj.BatteryApplications, aBatAdaptr);
            addIt(anObj.BatteryConstructions, aBatAdaptr);
            addIt(anObj.BatteryFenceConstructions, aBatAdaptr);
            addIt(anObj.BatteryNorms, aBatAdaptr);
            addIt(anObj.BatteryTypes, aBatAdaptr);
            addIt(anObj, aBatAdaptr);
            return aBatAdaptr;
        }

        /// <summary>
        /// Serializes a given Tariff to XML.
        /// </summary>
        public XElement TariffToXml(Tariff tariff) {
            var aTarifRoot = new XElement(TagTarif);
            // The tariff entity is the first child; the readers find it by its type name.
            addIt(tariff, aTarifRoot);

            // The references are loaded before their navigation properties are read, because an
            // unloaded reference yields null and addIt would then throw on GetType.
            if (!tariff.UtilityCompanyReference.IsLoaded)
                tariff.UtilityCompanyReference.Load();
            addIt(tariff.UtilityCompany, aTarifRoot);

            if (!tariff.StateReference.IsLoaded)
                tariff.StateReference.Load();
            addIt(tariff.State, aTarifRoot);

            if (!tariff.CountryReference.IsLoaded) {
                tariff.CountryReference.Load();
            }
            // Up to three Country elements are written here: the tariff's own and those of the
            // state and the utility company, which may be the same country. TariffFromXml resolves
            // each one by ID.
            addIt(tariff.Country, aTarifRoot);

            // double but ok ?! :
            addIt(tariff.State.Country, aTarifRoot);
            addIt(tariff.UtilityCompany.Country, aTarifRoot);

            // Ref are done, now to the tarifConcepts ...
            foreach (var concept in tariff.TariffConcepts.ToList()) {
                // Concepts and their range values are flattened into siblings; each concept's
                // range values follow it, but reading links them by ConceptID, not by position.
                addIt(concept, aTarifRoot);

                // andsubconcepts again
                foreach (var subCon in concept.TariffRangeValues.ToList()) {
                    addIt(subCon, aTarifRoot);
                }
            }

            return aTarifRoot;
        }

        /// <summary>
        /// Fetches a complete Tariff with its TariffConcepts from a given XML-element.
        /// </summary>
        /// <param name="parentXML"></param>
        /// <returns></returns>
        public Tariff TariffFromXml(XElement parentXML) {
            // Tariff, State and UtilityCompany each come from the first sibling with their type
            // name; a missing State or UtilityCompany leads to a NullReferenceException a few
            // lines below.
            var aTariff = GetObjectFromXML<Tariff>(parentXML);
            aTariff.State = GetObjectFromXML<State>(parentXML);
            aTariff.UtilityCompany = GetObjectFromXML<UtilityCompany>(parentXML);

            var cEntities = from XElement xel in parentXML.Elements()
                            where xel.Name.LocalName.Equals(typeof(QuareTix.PV.Contracts.Model.Country).Name)
                            select xel;

            var aCountries = new List<Country>();
            // Every Country sibling is collected, since the file can hold several of them, some of
            // them duplicates.
            foreach (var cEntity in cEntities) {
                var aCo = this.XElementToObject<QuareTix.PV.Contracts.Model.Country>(cEntity);
                aCountries.Add(aCo);
            }

            // Example: if tariff, state and utility company all have the same CountryID and three
            // equal Country elements were written, all three lookups pick the first one, so the
            // three references share one object. An ID without a matching element leaves that
            // reference null.
            aTariff.Country = aCountries.FirstOrDefault(c => c.ID.Equals(aTariff.CountryID));
            aTariff.State.Country = aCountries.FirstOrDefault(c => c.ID.Equals(aTariff.State.CountryID));
            aTariff.UtilityCompany.Country = aCountries.FirstOrDefault(c => c.ID.Equals(aTariff.UtilityCompany.CountryID));

            var tcEntities = from XElement xel in parentXML.Elements()
                             where xel.Name.LocalName.Equals(typeof(QuareTix.PV.Contracts.Model.TariffConcept).Name)
                             select xel;

            // All concepts must be attached before the range values are read, because the loop
            // below looks each range value's concept up in TariffConcepts.
            foreach (var tcEntity in tcEntities) {
                var aConcept = this.XElementToObject<QuareTix.PV.Contracts.Model.TariffConcept>(tcEntity);
                aTariff.TariffConcepts.Add(aConcept);
            }

            var trvEntities = from XElement xel in parentXML.Elements()
                              where xel.Name.LocalName.Equals(typeof(QuareTix.PV.Contracts.Model.TariffRangeValue).Name)
                              select xel;


            foreach (var trvEntity in trvEntities) {
                var aValue = this.XElementToObject<QuareTix.PV.Contracts.Model.TariffRangeValue>(trvEntity);
                // Each range value goes to the concept whose ID equals its ConceptID. If none
                // matches, aTc is null and Add throws.
                var aTc = aTariff.TariffConcepts.FirstOrDefault(t => t.ID.Equals(aValue.ConceptID));
                aTc.TariffRangeValues.Add(aValue);
            }
            return aTariff;
        }


        /// <summary>
        /// Renames the model names inside the given XML to the current context and tells
        /// whether the XML comes from a 3.5 database (root element with attributes).
        /// </summary>
        /// <param name="xel"></param>
        /// <returns></returns>
        public XElement TestIfDb_3_5(XElement xel, out bool isDb_3_5) {
            // Example: ":PV.DB3Model.Store.Products" becomes ":PvDbContext.Products", and
            // ":PV.DB3Model.Products" becomes the same; a match needs a preceding colon and a
            // following dot.
            Regex re = new Regex("(?<=:)PV.DB3Model(.Store)?(?=\\.)");
            // The replacement runs on the whole serialized text, so text content and attribute
            // values that contain the pattern are changed as well as names.
            string result = re.Replace(xel.ToString(), typeof(PvDbContext).Name);
            // Whether the root has attributes is decided on the original element, before any
            // renaming.
            var atts = xel.HasAttributes;
            // A root element without attributes is read as a NewDataSet export. Its opening and
            // closing tags are renamed to the model context, and the result counts as not being a 3.5 database.
            if (!atts) { 
                // The opening and closing tags are both replaced, so the parse below sees matching tags.
                re = new Regex(@"<NewDataSet>");
                isDb_3_5 = false;
                result = re.Replace(result, @"<QuareTix.PV.Contracts.Model.PvDbContext>");
                result = Regex.Replace(result, @"</NewDataSet>", @"</QuareTix.PV.Contracts.Model.PvDbContext>");
            } else {
                isDb_3_5 = true;
            }
            // A new tree is parsed from the text and the input element is left unchanged, so
            // callers must continue with the returned element.
            return XElement.Parse(result);
        }


        #endregion ver 3x, Products_....

        /// <summary>
        /// Holds no resources of its own; the assigned context is not disposed here, so whoever
        /// assigned it still owns it.
        /// </summary>
        public void Dispose() {
        }

        /// <summary>
        /// Descends EntityKey, then EntityKeyValues, then EntityKeyValue, then Value, taking the
        /// first child with each name, and returns the Value element whose text the callers turn
        /// into an integer. A missing level leaves null, and the next query throws.
        /// </summary>
        private static XElement getKeyValueXML(XElement referenceXML) {
            var aKeysXML = (from XElement xel in referenceXML.Elements() where xel.Name.LocalName.Equals("EntityKey") select xel).FirstOrDefault();
            var aKeyCollXML = (from XElement xel in aKeysXML.Elements() where xel.Name.LocalName.Equals("EntityKeyValues") select xel).FirstOrDefault();
            var aKeyItemXML = (from XElement xel in aKeyCollXML.Elements() where xel.Name.LocalName.Equals("EntityKeyValue") select xel).FirstOrDefault();
            var keyXML_deSer = (from XElement xel in aKeyItemXML.Elements() where xel.Name.LocalName.Equals("Value") select xel).FirstOrDefault();
            return keyXML_deSer;
        }

        /// <summary>
        /// performes the De-Serialization for a given XELement and makes it an Object of type T
        /// </summary>
        /// <param name="xmlElement">The XML element to process.</param>
        /// <returns></returns>
        private T XElementToObject<T>(XElement xmlElement) {
            // A new serializer is created for each call. ReadObject requires the element's name
            // and namespace to match the data contract of T; otherwise it throws a
            // SerializationException.
            var reader = new XmlConvertReader(xmlElement.CreateReader());
            var deCompany = new DataContractSerializer(typeof(T));
            var anObject = (T)deCompany.ReadObject(reader);
            return anObject;
        }

        /// <summary>
        /// Serializes processo with a contract for its runtime type, so a derived entity is written
        /// with its own contract, and appends the result as the last child of parentElement. The
        /// order of calls therefore sets the order of elements in the document.
        /// </summary>
        private void addIt(Object processo, XElement parentElement) {
            System.Runtime.Serialization.DataContractSerializer aPS = new System.Runtime.Serialization.DataContractSerializer(processo.GetType());
            using (System.IO.Stream aPStr = new System.IO.MemoryStream()) {
                // This check runs before any change, so a missing context leaves the object
                // attached as it was.
                if (this.context == null) {
                    throw new Exception("To Serialize even subObjects, a 'context' is required. Assign one to the serializer instance.");
                }

                // The object is written while detached from the context and re-attached right
                // after, so it is expected to be tracked by this context when passed in. If
                // WriteObject throws, Attach is not reached and the object stays detached.
                this.context.Detach(processo);
                aPS.WriteObject(aPStr, processo);
                this.context.Attach(processo as EntityObject);
                // The stream is rewound so that the reader starts at the written XML rather than
                // at the end of the stream.
                aPStr.Position = 0;
                System.Xml.XmlReader aPXmlReader = System.Xml.XmlReader.Create(aPStr);
                System.Xml.Linq.XElement aPXEle = System.Xml.Linq.XElement.Load(aPXmlReader);
                parentElement.Add(aPXEle);
            }
        }
    }
}
