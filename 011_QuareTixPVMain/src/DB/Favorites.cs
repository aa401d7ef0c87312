/*
 * Keeps two favourite lists in memory and mirrors them to a settings section: companies with their
 * product Guids, and countries with their tarif Guids. Each list holds ListableItemFavorites
 * entries, one entry per company or country Guid. The constructor loads the lists and the two
 * "only favourites" flags from the stored XML. Every add, remove or clear edits a list and then
 * calls WriteToConfigFile, which rebuilds the whole XML section and saves it. Queries read only
 * the in-memory lists, so what a caller sees matches the stored section after each write.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Main.ProgramConfiguration;
using System.Xml.Linq;
using QuareTix.PV.Contracts;
using QuareTix.Simulation;
using QuareTix.Common;


namespace QuareTix.PV.Main.DB
{
    public class Favorites : IFavorites
    {
        /// <summary>
        /// Entries for companies, each carrying product Guids; serialized as Company elements with
        /// Product items.
        /// </summary>
        private List<ListableItemFavorites> company_list = new List<ListableItemFavorites>();
        /// <summary>
        /// Entries for countries, each carrying tarif Guids; serialized as Country elements with
        /// Tarif items.
        /// </summary>
        private List<ListableItemFavorites> country_list = new List<ListableItemFavorites>();
        private bool onlyFavInv = false;
        private bool onlyFavPvModule = false;

        private const string Company = "Company";
        private const string Country = "Country";
        private const string Favoriten = "Favoritenverwaltung";
        private const string OnlyfavInv = "OnlyfavInv";
        private const string OnlyfavPvModule = "OnlyfavPvModule";
        private const string Product = "Product";
        private const string Tarif = "Tarif";

        /// <summary>
        /// Loading runs only here, so the lists start filled from whatever XML the settings object
        /// holds when the instance is created.
        /// </summary>
        public Favorites()
        {
            //Read favorite config
            ReadFromConfigFile(IniObj.Instance.Favoriten.AlleFavoriten);
        }

        /// <summary>
        /// Setting either flag only changes memory; the value reaches storage with the next
        /// WriteToConfigFile call.
        /// </summary>
        public bool OnlyWithFavoritesInv
        {
            get { return onlyFavInv; }
            set { onlyFavInv = value; }
        }

        public bool OnlyWithFavoritesPvModule
        {
            get { return onlyFavPvModule; }
            set { onlyFavPvModule = value; }
        }

        #region IFavorite - Members

        public void AddProduct(Guid companyGuid, Guid prodGuid)
        {
            //Check ProdGuid not yet in list, otherwise can't add
            AddInternal(companyGuid, prodGuid, company_list, Company, Product);
        }

        public void AddTarif(Guid countryGuid, Guid tarifGuid)
        {
            //Check TarifGuid not yet in list, otherwise can't add
            AddInternal(countryGuid, tarifGuid, country_list, Country, Tarif);
        }

        /// <summary>
        /// Only the two lists are reset; the two flags keep their values and are written back along
        /// with the now empty lists.
        /// </summary>
        public void ClearAllFavorites()
        {
            country_list = new List<ListableItemFavorites>();
            company_list = new List<ListableItemFavorites>();
            WriteToConfigFile();
        }

        /// <summary>
        /// A null section leaves both lists empty and both flags false. Entries are appended to the
        /// existing lists, and child elements named neither Company nor Country are ignored. A
        /// missing flag attribute keeps the current flag value.
        /// </summary>
        private void ReadFromConfigFile(XElement x)
        {
            if (null == x) return;
            //Create all company objects and all related product GUIDs           
            if (x.Attribute(OnlyfavPvModule) != null)
                OnlyWithFavoritesPvModule = x.Attribute(OnlyfavPvModule).Value.ToBool();
            if (x.Attribute(OnlyfavInv) != null)
                OnlyWithFavoritesInv = x.Attribute(OnlyfavInv).Value.ToBool();
            foreach (XElement elem in x.Elements())
            {
                //Create company objects from XML
                ListableItemFavorites li = null;
                if (elem.Name.LocalName.Equals(Company))
                {
                    li = new ListableItemFavorites(Company, Product);
                    li.FromXML(elem);
                    company_list.Add(li);
                }

                //Create country objects from XML
                if(elem.Name.LocalName.Equals(Country)){                    
                    li = new ListableItemFavorites(Country, Tarif);
                    li.FromXML(elem);
                    country_list.Add(li);
                }
            }
        }

        /// <summary>
        /// Returns the entry Guids in list order, with no filtering by whether an entry still has
        /// items.
        /// </summary>
        public List<Guid> GetAllCompanies()
        {
            return LiToListDevCsGui(company_list);
        }

        public List<Guid> GetAllCountries()
        {
            return LiToListDevCsGui(country_list);
        }

        /// <summary>
        /// Passing Guid.Empty returns the products of every company, since the helper treats the
        /// empty Guid as "all".
        /// </summary>
        public List<Guid> GetAllProductsFromCompany(Guid companyGuid)
        {
            return GetListFromCompanyOrCountry(companyGuid, company_list);
        }

        public List<Guid> GetAllProductsInFavorites()
        {
            return FlattenFavoritenList(company_list);
        }

        public List<Guid> GetAllTarifsFromCountry(Guid companyGuid)
        {
            return GetListFromCompanyOrCountry(companyGuid, country_list);
        }

        public List<Guid> GetAllTarifsInFavorites()
        {
            return FlattenFavoritenList(country_list);
        }

        /// <summary>
        /// Same lookup as GetAllTarifsFromCountry; both go through GetListFromCompanyOrCountry with
        /// the country list.
        /// </summary>
        public List<Guid> GetTarifsFromCountry(Guid countryGuid)
        {
            return GetListFromCompanyOrCountry(countryGuid, country_list);
        }

        /// <summary>
        /// True only if the company entry holds at least one product; an entry with no items counts
        /// as absent. With Guid.Empty this is true as soon as any company has any product.
        /// </summary>
        public bool IsCompanyInFavorites(Guid companyGuid)
        {
            if (GetAllProductsFromCompany(companyGuid).Count > 0)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Unlike IsCompanyInFavorites, this is true for any matching entry, even one with no
        /// tarifs.
        /// </summary>
        public bool IsCountryInFavorites(Guid companyGuid)
        {
            //Find country in country list
            if (country_list.FirstOrDefault(li => li.ListableItemGuid.Equals(companyGuid)) == null)
                return false;
            else
                return true;
        }

        /// <summary>
        /// Searches the products of all companies together, so a product listed under any company
        /// gives true.
        /// </summary>
        public bool IsProductInFavorites(Guid productGuid)
        {
            if (GetAllProductsInFavorites().Where(g => g.Equals(productGuid)).Select(g => g).Count() > 0)
                return true;
            else
                return false;
        }

        public bool IsTarifInFavorites(Guid tarifGuid)
        {
            if (GetAllTarifsInFavorites().Where(g => g.Equals(tarifGuid)).Select(g => g).Count() > 0)
                return true;
            else
                return false;
        }

        public void RemoveCompany(Guid companyGuid)
        {
            RemoveCompanyOrCountry(companyGuid, company_list);
        }

        public void RemoveCountry(Guid countryGuid)
        {
            RemoveCompanyOrCountry(countryGuid, country_list);
        }

        public void RemoveProduct(Guid companyGuid, Guid prodGuid)
        {
            RemoveProductOrTarif(companyGuid, prodGuid, company_list);
        }

        /// <summary>Removes product in all companies</summary>       
        /// <param name="prodGuid"> product ID</param>
        public void RemoveProduct(Guid prodGuid)
        {
            RemoveProductOrTarifInAll(prodGuid, company_list);
        }

        public void RemoveTarif(Guid countryGuid, Guid tarifGuid)
        {
            RemoveProductOrTarif(countryGuid, tarifGuid, country_list);
        }

        /// <summary>Removes tarif in all countries</summary>       
        /// <param name="tarifGuid"> tarif ID</param>
        public void RemoveTarif(Guid tarifGuid)
        {
            RemoveProductOrTarifInAll(tarifGuid, country_list);
        }

        #endregion

        /// <summary>Returns XML which shall be saved in Favoriten.ini</summary>      
        /// <returns> XML to be saved</returns>
        private XElement CreateFavoritenList()
        {

            // The root element carries both flags as attributes, which are the same names
            // ReadFromConfigFile looks for, so a written section loads back the same way.
            XElement xml = new XElement(Favoriten, new XAttribute(OnlyfavPvModule, OnlyWithFavoritesPvModule.ToInvString()),
                                                new XAttribute(OnlyfavInv, OnlyWithFavoritesInv.ToInvString()));
            ListableItemFavorites li;

            //Creates xml subelements for companies and products
            foreach (ListableItemFavorites li_tmp in company_list)
            {
                li = li_tmp;
                xml.Add(li.ToXML());
            }

            //Creates xml subelements for countries and tarifs
            foreach (ListableItemFavorites li_tmp in country_list)
            {
                li = li_tmp;
                xml.Add(li.ToXML());
            }

            return xml;
        }

        /// <summary>
        /// Shared by AddProduct and AddTarif; the list and the element names passed in choose which
        /// kind of favourite is edited.
        /// </summary>
        private void AddInternal(Guid id, Guid productId, List<ListableItemFavorites> listableItemList, string listableItemName, string itemListName)
        {
            //Check id not yet in list, otherwise can't add
            List<ListableItemFavorites> selectedLI = listableItemList.Where(li => li.ListableItemGuid.CompareTo(id) == 0).Select(li => li).ToList();
            // The item goes into an existing entry only when the product id is non-empty.
            // Otherwise a new entry with this id is appended, unless one already exists.
            if (selectedLI.Count() > 0)
            {
                // For an existing entry, an empty product Guid adds nothing, but the section is
                // still written.
                if (!productId.Equals(Guid.Empty))
                    selectedLI.First().AddItem(productId);
                WriteToConfigFile();
            }
            else
            {
                //Create new ListableItem with the given id and add the item
                ListableItemFavorites li = new ListableItemFavorites(listableItemName, itemListName);
                li.ListableItemGuid = id;
                // A new entry receives productId even when it is Guid.Empty.
                li.AddItem(productId);
                listableItemList.Add(li);
                WriteToConfigFile();
            }
        }

        /// <summary>Returns Guids of the items of a company or country from internal list</summary>
        /// <param name="listableItemGuid"> Guid of the company or country, whose items are requested</param>
        /// <param name="list">list with all currently saved favorites</param>
        /// <returns> list with found item Guids</returns>
        private List<Guid> GetListFromCompanyOrCountry(Guid listableItemGuid, List<ListableItemFavorites> list)
        {
            // Guid.Empty acts as a wildcard: the items of all entries are joined in list order,
            // the same result FlattenFavoritenList gives.
            if (Guid.Empty.Equals(listableItemGuid))
            {//Return the items of all entries when no guid is given
                var liList = new List<Guid>();
                foreach (ListableItemFavorites li in list)
                {
                    liList.AddRange(li.GetAllItemGuids());
                }
                return liList;
            }

            // Only the first match is used if several entries share the Guid, for example after
            // loading XML that repeats an entry.
            var selectedLI = list.Where(li => li.ListableItemGuid.CompareTo(listableItemGuid) == 0).Select(li => li);

            //If company not found
            if (selectedLI.Count() == 0)
            {

                //No error handling
                return new List<Guid>();
            }
            else
                return selectedLI.First().GetAllItemGuids();
        }

        private List<Guid> FlattenFavoritenList(List<ListableItemFavorites> list)
        {
            var productList = new List<Guid>();

            foreach (ListableItemFavorites li in list)
            {
                productList.AddRange(li.GetAllItemGuids());
            }
            return productList;
        }

        private List<Guid> LiToListDevCsGui(List<ListableItemFavorites> list)
        {
            return list.Select(li => li.ListableItemGuid).ToList();
        }

        /// <summary>
        /// For example, removing the last product of a company leaves its entry empty, so the entry
        /// itself is dropped too; a company with two products keeps its entry after one is removed.
        /// </summary>
        private void RemoveProductOrTarif(Guid listableItemId, Guid productOrTarifGuid, List<ListableItemFavorites> list)
        {
            var selectedLI = list.Where(c => c.ListableItemGuid.CompareTo(listableItemId) == 0).Select(c => c);
            // selectedLI is a deferred query, so each Count() and First() below runs the search
            // again over the current list.
            if (selectedLI.Count() > 0)
            {
                selectedLI.First().RemoveItem(productOrTarifGuid);
            }

            // The empty check runs after RemoveItem, so it sees the entry as it is after the
            // removal.
            if (selectedLI.Count() > 0 && selectedLI.First().GetAllItemGuids().Count == 0)
            {
                // RemoveCompanyOrCountry writes on its own when it removes something, so in that
                // case the section is saved twice.
                RemoveCompanyOrCountry(listableItemId, list);
            }
            // The write runs even when no entry matched listableItemId.
            WriteToConfigFile();

        }



        /// <summary>
        /// Entries left with no items here are kept, unlike in RemoveProductOrTarif, so
        /// IsCountryInFavorites can still return true for such a country.
        /// </summary>
        private void RemoveProductOrTarifInAll(Guid productOrTarifGuid, List<ListableItemFavorites> list)
        {
            foreach (ListableItemFavorites li in list.Where(li => li.GetAllItemGuids().Contains(productOrTarifGuid)))
            {
                // Only the items inside each entry change; the list being filtered is not modified
                // while it is enumerated.
                li.RemoveItem(productOrTarifGuid);
            }
            WriteToConfigFile();
        }

        /// <summary>
        /// Writes only when an entry was actually removed; an empty list or an unknown Guid returns
        /// without saving.
        /// </summary>
        private void RemoveCompanyOrCountry(Guid itemGuid, List<ListableItemFavorites> list)
        {
            //If empty there is nothing to remove
            if (0 == list.Count) return;

            //Remove entry with all its items from the list
            ListableItemFavorites li = list.Where(c => c.ListableItemGuid.Equals(itemGuid)).Select(c => c).FirstOrDefault();
            if (li == null) return;
            list.Remove(li);
            WriteToConfigFile();
        }

        /// <summary>
        /// Replaces the whole favourites section with a freshly built element instead of merging
        /// into it, then saves all settings.
        /// </summary>
        public void WriteToConfigFile()
        {
            IniObj.Instance.Favoriten.AlleFavoriten = CreateFavoritenList();
            IniObj.Instance.Save();
        }
    }
}
