/*
 * Imports PV_Module and PV_InvGridConn products, with their companies, from XML settings data into
 * the database, and answers date and existence queries over the stored rows. The instance
 * EntFromXML overloads look up the product by its GUID, insert it when absent or, when the XML is
 * newer and the handler returns mergeIt as false, copy the XML values onto it, then link a stored
 * or new company and save. The static EntFromXML20 overloads build detached entities from the same
 * XML without querying the database. Both paths depend on the private generic EntFromXML, which
 * copies child elements onto same-named properties by reflection. GetNewestEntry combines the
 * GetNewest queries into one latest UpdatedAt value.
 */
namespace QuareTix.PV.DB.Version20 {
    using System;
    using System.Collections.Generic;
    using System.Data.Objects;
    using System.Data.Objects.DataClasses;
    using System.Data.EntityClient;
    using System.Globalization;
    using System.IO;
    using System.Reflection;
    using System.Runtime.Serialization;
    using System.Xml.Linq;
    using System.Linq;
    using QuareTix.PV.Contracts;
    
    /// <summary>
    /// There are no comments for PVEntities in the schema.
    /// </summary>
    public partial class PVEntities : ObjectContext, QuareTix.PV.Contracts.IQueryableContext {
        // to convert from xml data, which is imported from settingsfile to the right type
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public static void EntFromXML20(XElement parentXML, ref PV_InvGridConn inv)
        {

            // The XML holds a child element named after the entity type, whose children carry the
            // property values, as in <PV_InvGridConn><ID>…</ID>…</PV_InvGridConn>.
            Guid guid = new Guid(parentXML.Element(typeof(PV_InvGridConn).Name).Element("ID").Value);
            Boolean isUserDefined = Convert.ToBoolean(parentXML.Element(typeof(PV_InvGridConn).Name).Element("IsUserDefined").Value);
            DateTime updatedAt = Convert.ToDateTime(parentXML.Element(typeof(PV_InvGridConn).Name).Element("UpdatedAt").Value, CultureInfo.InvariantCulture);

            // Creation stamps are set first; EntFromXML then overwrites any property that also
            // appears in the XML, UpdatedAt included.
            inv = new PV_InvGridConn();
            inv.ID = guid;
            inv.CreatedAt = DateTime.Now;
            inv.CreatedBy = Environment.UserName;
            inv.UpdatedAt = DateTime.Now;

            EntFromXML<PV_InvGridConn>(parentXML, ref inv);

            // Company data is nested twice, <Company><Company>…</Company></Company>, so the outer
            // element is passed on and EntFromXML<Company> reads the inner one.
            XElement parentXME2 = parentXML.Element(typeof(Company).Name);

            guid = new Guid(parentXME2.Element(typeof(Company).Name).Element("ID").Value);
            isUserDefined = Convert.ToBoolean(parentXME2.Element(typeof(Company).Name).Element("IsUserDefined").Value);

            Company comp = new Company();
            comp.Name = parentXME2.Element(typeof(Company).Name).Element("Name").Value;
            comp.ID = guid;

            EntFromXML<Company>(parentXME2, ref comp);

            if (!isUserDefined)
            {
                comp.IsUserDefined = true;
            }

            // The returned inverter and its company are new objects that this method does not
            // attach to any context.
            inv.Company = comp;
        }
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public static void EntFromXML20(XElement parentXML, ref PV_Module mod)
        {
            Guid guid = new Guid(parentXML.Element(typeof(PV_Module).Name).Element("ID").Value);
            Boolean isUserDefined = Convert.ToBoolean(parentXML.Element(typeof(PV_Module).Name).Element("IsUserDefined").Value);
            DateTime updatedAt = Convert.ToDateTime(parentXML.Element(typeof(PV_Module).Name).Element("UpdatedAt").Value, CultureInfo.InvariantCulture);

            mod = new PV_Module();
            mod.ID = guid;
            mod.CreatedAt = DateTime.Now;
            mod.CreatedBy = Environment.UserName;
            mod.UpdatedAt = DateTime.Now;

            EntFromXML<PV_Module>(parentXML, ref mod);

            // When the XML flag is false, the module is returned without a Company or PV_CellTyp.
            if (!isUserDefined)
            {
                return;
            }

            XElement parentXME2 = parentXML.Element(typeof(Company).Name);

            guid = new Guid(parentXME2.Element(typeof(Company).Name).Element("ID").Value);
            isUserDefined = Convert.ToBoolean(parentXME2.Element(typeof(Company).Name).Element("IsUserDefined").Value);


            Company comp = new Company();
            comp.ID = guid;
            comp.Name = parentXME2.Element(typeof(Company).Name).Element("Name").Value;
            EntFromXML<Company>(parentXME2, ref comp);

            if (!isUserDefined)
            {
                comp.IsUserDefined = true;
            }

            mod.Company = comp;


            // The cell type is a new object carrying only the XML ID, not a row loaded from
            // PV_CellTypes.
            PV_CellTyp PVceltyp = new PV_CellTyp();
            PVceltyp.ID = Convert.ToInt32(parentXML.Element(typeof(PV_CellTyp).Name).Element(typeof(PV_CellTyp).Name).Element("ID").Value);
            mod.PV_CellTyp = PVceltyp;

        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public T DataContractSerialization<T>(T obj)
        {
            // The original is detached while it is serialized and reattached afterwards, so it is
            // tracked again when the method returns.
            this.Detach(obj);

            // Writing and then reading the object through a MemoryStream gives a separate copy
            // built from the data-contract members only.
            DataContractSerializer dcs = new DataContractSerializer(obj.GetType());

            MemoryStream stream1 = new MemoryStream();
            dcs.WriteObject(stream1, obj);
            stream1.Position = 0;
            T obj2 = (T)dcs.ReadObject(stream1);
            this.Attach(obj as EntityObject);
            (obj2 as EntityObject).EntityKey = null;
            return obj2;
        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void DeleteAllDatasets()
        {
            ((Companies.Select(c => c)).ToList()).ForEach(c => DeleteObject(c));
            ((Products.Select(c => c)).ToList()).ForEach(c => DeleteObject(c));

            // Every company and product is loaded into a list and then marked deleted, so the
            // queries have finished before any DeleteObject call; one SaveChanges then issues all
            // the deletes.
            SaveChanges();
        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        /// <summary>
        /// Method to read xml data. it insert a new record to the database,if the record not exist in the database.
        /// In the other case, it ask the user about merging and depending on the answer updates the record from the xml-data.
        /// </summary>
        /// <param name="parentXML"></param>
        /// <param name="inv"></param>
        /// <param name="evth">Event to interact with the system, .e.g.
        /// for Logging and</param>
        public void EntFromXML(XElement parentXML, PV_InvGridConn inv, QuareTix.PV.Contracts.AlsavexEventHandlerWithConfirmation evth)
        {
            // Imports one inverter. If it is not in the database it is inserted. If the project
            // data is newer, the user is asked whether to merge.
            Guid guid;
            Boolean isUserDefined;
            DateTime updatedAtDB;
            // Stays true unless the handler is called and sets it to false, which is the only
            // route to copying XML values onto an existing inverter.
            Boolean mergeIt = true;

            //read the inv-data from the XML
            guid = new Guid(parentXML.Element(typeof(PV_InvGridConn).Name).Element("ID").Value);
            isUserDefined = Convert.ToBoolean(parentXML.Element(typeof(PV_InvGridConn).Name).Element("IsUserDefined").Value);
            updatedAtDB = Convert.ToDateTime(parentXML.Element(typeof(PV_InvGridConn).Name).Element("UpdatedAt").Value, CultureInfo.InvariantCulture);


            try 
            {
                // Products holds every product subclass, and OfType narrows it to inverters before
                // the GUID is matched. The inv argument is replaced by the query result.
                inv = 
                    (from wr in this.Products.OfType<PV_InvGridConn>()
                    where wr.ID == guid
                    select wr)
                    .FirstOrDefault();

            } 
            catch (Exception ex)
            {
                string str = ex.Message;
            }

            //if the record not exist insert the record to the database
            if (inv == null)
            {
                // The new inverter gets creation stamps and the inverter product type, and then
                // the XML overwrites every property it names.
                inv = NewPV_InvGridConn(guid);
                EntFromXML<PV_InvGridConn>(parentXML, ref inv);

                if (!isUserDefined)
                {
                    inv.IsUserDefined = true;
                }

                // Queued here and written by the SaveChanges at the end, together with the company
                // link.
                this.AddToProducts(inv);
            }
            else // in the other case, update the record or ask the user about merging
            {
                // The stored value's millisecond part is added to the XML time. For example, XML
                // 10:00:00.000 with stored 10:00:00.250 becomes 10:00:00.250, so the two compare
                // equal and no prompt is shown when the XML text has no milliseconds.
                Int32 ms = Convert.ToDateTime(inv.UpdatedAt).Millisecond;
                updatedAtDB = updatedAtDB.AddMilliseconds(ms);
                
                // The prompt appears only when a handler is given and the XML timestamp is
                // strictly later than the stored one.
                if (evth != null
                    && updatedAtDB.CompareTo(inv.UpdatedAt) > 0)
                {
                    // The handler gets four resource strings, with the inverter Description placed
                    // in the first, and may change mergeIt through the ref argument.
                    evth(null,
                            new QuareTix.PV.Contracts.AlsavexEventArgs(
                            new List<string> { 
                                    String.Format(QuareTix.PV.DB.Properties.Resource.RS_DieDatenbankdateneinesWechselrichtersMitDerBezeichnungx0AreOlderAsTheOnesFromTheProject, inv.Description),
                                    QuareTix.PV.DB.Properties.Resource.RS_IstInDerDatenbankBereitsVorhanden,
                                    QuareTix.PV.DB.Properties.Resource.RS_MochchtenSieDieWerteAusDemProjektMitDerDatenbankAbgleichen,
                                    QuareTix.PV.DB.Properties.Resource.RS_BeiAbbrechenWerdenDieWerteAusDerDatenbankVerwendet

                                }),
                                    ref mergeIt);

                    // Only a false answer writes the XML values onto the stored inverter. When the
                    // answer is true, or no prompt is shown, the database values stay as they are.
                    if (!mergeIt)
                    {
                        EntFromXML<PV_InvGridConn>(parentXML, ref inv);
                        XElement xmlelefromProduct = parentXML.Element(typeof(PV_CellTyp).Name);
                       EntFromXML<PV_InvGridConn>(parentXML, ref inv);
                    }
                }
            }
            
            // Gesellschaft einfügen oder aktueller Datenbankeintrag nehmen
            XElement parentXME2 = parentXML.Element(typeof(Company).Name);

            // Uses the same nested Company layout as the static import; the company GUID replaces
            // the product GUID in the reused variable.
            guid = new Guid(parentXME2.Element(typeof(Company).Name).Element("ID").Value);
            isUserDefined = Convert.ToBoolean(parentXME2.Element(typeof(Company).Name).Element("IsUserDefined").Value);

            // An existing company is reused as stored, and its XML values are not applied.
            Company comp = (
                from c in this.Companies
                where c.ID == guid
                select c).FirstOrDefault();

            if (comp == null)
            {
                comp = new Company();

                comp.ID = guid;
                EntFromXML<Company>(parentXME2, ref comp);

                if (!isUserDefined)
                {
                    comp.IsUserDefined = true;
                }               
            }

            // A new company is not added to Companies explicitly; EF brings it into the context
            // through this relationship on the tracked product.
            inv.Company = comp;

            // Saves the inserted or updated product and any new company in one call.
            SaveChanges();
        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void EntFromXML(XElement parentXML, PV_Module pvm, QuareTix.PV.Contracts.AlsavexEventHandlerWithConfirmation evth)
        {
            Guid guid;
            Boolean isUserDefined;
            DateTime updatedAtDB;
            int id;
            Boolean mergeIt = true;


            guid = new Guid(parentXML.Element(typeof(PV_Module).Name).Element("ID").Value);
            isUserDefined = Convert.ToBoolean(parentXML.Element(typeof(PV_Module).Name).Element("IsUserDefined").Value);
            updatedAtDB = Convert.ToDateTime(parentXML.Element(typeof(PV_Module).Name).Element("UpdatedAt").Value, CultureInfo.InvariantCulture);

            // Stays 0 unless a cell type ID is read from the XML.
            id = 0;
            pvm =
                (
                    from wr in this.Products.OfType<PV_Module>()
                    where wr.ID == guid
                    select wr
                )
                .FirstOrDefault();

            if (pvm == null)
            {
                // NewPV_Module requires a product type row with PvModuleId; First throws if there
                // is none.
                pvm = NewPV_Module(guid);
                
                XElement xmlelefromProduct = parentXML.Element(typeof(PV_CellTyp).Name);
                EntFromXML<PV_Module>(parentXML, ref pvm);

                if (!isUserDefined)
                {
                    pvm.IsUserDefined = true;
                }

                // The cell type ID is read from the nested <PV_CellTyp><PV_CellTyp><ID> element
                // and resolved against PV_CellTypes. An unknown ID leaves PV_CellTyp null.
                id = Convert.ToInt32(xmlelefromProduct.Element(typeof(PV_CellTyp).Name).Element("ID").Value);
                pvm.PV_CellTyp = (from wr in this.PV_CellTypes
                                  where wr.ID == id
                                  select wr)
                                    .FirstOrDefault();

                this.AddToProducts(pvm);

            }
            else
            {
                // Same millisecond alignment as for inverters, so timestamps that are equal to the
                // second do not trigger the prompt.
                Int32 ms = Convert.ToDateTime(pvm.UpdatedAt).Millisecond;                
                updatedAtDB = updatedAtDB.AddMilliseconds(ms);

                if (evth != null
                    && updatedAtDB.CompareTo(pvm.UpdatedAt) > 0)
                {
                    // The handler receives the same four prompt strings as for inverters, with the
                    // module Description placed in the first.
                    evth(null,
                            new QuareTix.PV.Contracts.AlsavexEventArgs(
                            new List<string> { 
                                    String.Format(QuareTix.PV.DB.Properties.Resource.RS_DieDatenbankdateneinesWechselrichtersMitDerBezeichnungx0AreOlderAsTheOnesFromTheProject, pvm.Description),
                                    QuareTix.PV.DB.Properties.Resource.RS_IstInDerDatenbankBereitsVorhanden,
                                    QuareTix.PV.DB.Properties.Resource.RS_MochchtenSieDieWerteAusDemProjektMitDerDatenbankAbgleichen,
                                    QuareTix.PV.DB.Properties.Resource.RS_BeiAbbrechenWerdenDieWerteAusDerDatenbankVerwendet

                                }),
                                    ref mergeIt);
                    if (!mergeIt)
                    {
                        EntFromXML<PV_Module>(parentXML, ref pvm);
                        XElement xmlelefromProduct = parentXML.Element(typeof(PV_CellTyp).Name);
                        EntFromXML<PV_Module>(parentXML, ref pvm);
                        pvm.PV_CellTyp = (from wr in this.PV_CellTypes
                                          where wr.ID == id
                                          select wr)
                                        .FirstOrDefault();
                        // The cell type ID from the XML is looked up here, and this result is the
                        // one the module keeps.
                        id = Convert.ToInt32(xmlelefromProduct.Element(typeof(PV_CellTyp).Name).Element("ID").Value);
                        pvm.PV_CellTyp = (from wr in this.PV_CellTypes
                                          where wr.ID == id
                                          select wr)
                                        .FirstOrDefault();

                    }
                }
            }

            // Gesellschaft einfügen oder aktueller Datenbankeintrag nehmen
            XElement parentXME2 = parentXML.Element(typeof(Company).Name);

            // The company is resolved exactly as in the inverter import: a stored row if the GUID
            // exists, otherwise a new Company filled from the XML.
            guid = new Guid(parentXME2.Element(typeof(Company).Name).Element("ID").Value);
            isUserDefined = Convert.ToBoolean(parentXME2.Element(typeof(Company).Name).Element("IsUserDefined").Value);

            Company comp = (
                from c in this.Companies
                where c.ID == guid
                select c).FirstOrDefault();

            if (comp == null)
            {
                comp = new Company();

                comp.ID = guid;
                EntFromXML<Company>(parentXME2, ref comp);

                if (!isUserDefined)
                {
                    comp.IsUserDefined = true;
                }
            }

            pvm.Company = comp;

            SaveChanges();
        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static void EntFromXML<T>(XElement c, ref T e)
        {
            // Works on the runtime type of e, so derived properties are included, while the XML
            // element is chosen by the static type T.
            FieldInfo[] FIs = e.GetType().GetFields(BindingFlags.Public | BindingFlags.Instance | BindingFlags.SetProperty);
            PropertyInfo[] PIs = e.GetType().GetProperties();

            // The entity's values sit under the child element named after T; if that element is
            // absent, the element lookup below throws.
            XElement rootXML = c.Element(typeof(T).Name);
            foreach (PropertyInfo item in PIs)
            {
                // EntityState has no public setter on EntityObject, so it is skipped.
                if (item.Name.Equals("EntityState"))
                {
                    continue;
                }

                // Matches the element name to the property name exactly, case included, and takes
                // the first match.
                XElement subxml = rootXML.Elements()
                    .Where(x => x.Name.ToString().Equals(item.Name))
                    .Select(x => x)
                    .FirstOrDefault();

                if (subxml != null)
                {
                    // Properties with no matching element keep their current values. Text is
                    // converted to the property's type by EntityExtensions.ConvertToPropertyType.
                    item.SetValue(e, EntityExtensions.ConvertToPropertyType(subxml.Value, item), null);
                }
            }
        }


        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public List<T> GetEntitiesByDateTime<T>(DateTime dt, Type aEntityType)
        {
            // The entity container name comes from this class's name and the set name from the
            // given type, giving Entity SQL of the form "SELECT VALUE Entity FROM
            // PVEntities.<TypeName> AS Entity WHERE Entity.UpdatedAt >= @dt". The bound is
            // inclusive.
            string strEntitySetName = typeof(PVEntities).Name;
            List<T> list = new List<T>();
            // Entity SQL of the form "SELECT VALUE Entity FROM PVEntities.<TypeName> AS Entity
            // WHERE Entity.UpdatedAt >= @dt". The bound is inclusive.
            ObjectQuery<T> query = this.CreateQuery<T>("SELECT VALUE Entity FROM " + strEntitySetName + "." + aEntityType.Name + " AS Entity WHERE (Entity.UpdatedAt >= @dt)", new ObjectParameter("dt", dt));

            // The query runs on enumeration, and each row is copied into the list.
            foreach (T c in query)
            {
                list.Add(c);
            }

            return list;
        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public DateTime GetNewestCompanyDate()
        {
            List<DateTime> dlist = new List<DateTime>();
            // Fixed floor, so an empty or fully user-defined Companies set still yields a date.
            dlist.Add(new DateTime(1990, 01, 01));

            // The IsUserDefined filter runs in the query, and ordering is done in memory on the
            // result.
            var ce = (from c in this.Companies
                      where c.IsUserDefined == false
                      select c
                      ).ToList();
            ce = ce.OrderBy(c => c.UpdatedAt).ToList();

            Company ceTmp = (from c in ce
                             select c).LastOrDefault();

            if (ceTmp != null)
                dlist.Add(Convert.ToDateTime(ceTmp.UpdatedAt));

            // Returns the later of the floor and the newest company date.
            return (from d in dlist
                    orderby d
                    select d
                    ).Last();

        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public DateTime GetNewestEntry()
        {
            // The list starts with the floor, so the result is never earlier than it, even if a
            // product query returns an earlier date.
            List<DateTime> d = new List<DateTime> {
                new DateTime(1990,01,01),
                this.GetNewestCompanyDate(),
                this.GetNewestProductType<PV_Module>(),
                this.GetNewestProductType<PV_InvGridConn>()
            };

            return (from d2 in d
                    orderby d2
                    select d2).Last();
        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public DateTime GetNewestProductType<T>()
            where T: Product
        {
            Type obje = typeof(T);
            List<DateTime> dlist = new List<DateTime>();
            dlist.Add(new DateTime(1990, 01, 01));

            // Only types whose direct base is Product are queried; for any other T, the floor date
            // is returned.
            if (obje.BaseType.Equals(typeof(Product)))
            {
                var pe1 = (from pv in this.Products.OfType<T>()
                           where pv.IsUserDefined == false
                           select pv
                          ).ToList();

                // mit LastOrDefault kann ich mir im Code die INK-Verzweigung sparen ...
                var pe1T = ((pe1.OrderBy(pv => pv.UpdatedAt)
                             )).LastOrDefault();

                if (pe1T != null)
                    dlist.Add(Convert.ToDateTime(pe1T.UpdatedAt));
            }

            // Returns the last list entry rather than the maximum, so a product date earlier than
            // the floor is returned unchanged.
            return dlist.Last();
        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool HasCompany(Guid id)
        {
            // Loads all matching companies and reports whether at least one exists.
            var e = (
                     from c in this.Companies
                     where c.ID.Equals(id)
                     select c
                     ).ToList();

            return e.Count() > 0;
        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool HasProduct(Guid id)
        {
            // Products covers every product subclass, so the GUID is checked across all of them.
            var e = (
                     from c in this.Products
                     where c.ID.Equals(id)
                     select c
                     ).ToList();

            return e.Count() > 0;
        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public Company NewCompany(Guid id)
        {
            // The company is only built, not added to the context, and all creation stamps use the
            // local time and the current user.
            return new Company
            {
                ID = id,
                CreatedAt = DateTime.Now,
                CreatedBy = Environment.UserName,
                UpdatedAt = DateTime.Now,
            };
        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public PV_InvGridConn NewPV_InvGridConn(Guid id)
        {
            PV_InvGridConn i =  new PV_InvGridConn
            {
                ID = id,
                CreatedAt = DateTime.Now,
                CreatedBy = Environment.UserName,
                UpdatedAt = DateTime.Now
            };

            // First throws InvalidOperationException if no product type with InvGridConId is
            // stored.
            i.ProductType = this.ProductTypes.First(x =>             
                 x.ID == DBProductTypeInfo.InvGridConId);


            return i;
        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public PV_Module NewPV_Module(Guid id)
        {
            PV_Module i = new PV_Module
            {
                ID = id,
                CreatedAt = DateTime.Now,
                CreatedBy = Environment.UserName,
                UpdatedAt = DateTime.Now,
            };

            // The module product type row must exist, or First throws.
            i.ProductType = this.ProductTypes.First(x =>
                x.ID == DBProductTypeInfo.PvModuleId);

            return i;
        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public IObjectSet<TEntity> CreateObjectSet<TEntity>()
            where TEntity : class,new()
        {
            // Each call creates a new set typed as IObjectSet. Nothing is cached here, unlike the
            // lazy properties, which call base.CreateObjectSet directly.
            return base.CreateObjectSet<TEntity>();
        }
    }
}
