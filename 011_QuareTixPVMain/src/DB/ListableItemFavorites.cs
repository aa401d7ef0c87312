/*
 * Keeps a list of item Guids tied to one owning Guid and converts it to and from XML. The element
 * names come from the constructor: the parent element uses the first name and an "id" attribute,
 * and each child uses the second name and a "product_id" attribute. AddItem and AddRangeItems keep
 * the list free of repeats, while FromXML reads every child as given.
 */
using System;
using System.Collections.Generic;
using System.Xml.Linq;
namespace QuareTix.PV.Main.DB
{
    public class ListableItemFavorites
    {
        private List<Guid> guidList;

        public Guid ListableItemGuid { get; set; }

        private string FavoriteName { get; set; }
        private string FavoriteNameElement { get; set; }

        public ListableItemFavorites(string xName,string xNameChildren)
        {
            this.guidList = new List<Guid>();
            this.FavoriteName = xName;
            this.FavoriteNameElement = xNameChildren;
        }

        public void AddItem(Guid itemGuid)
        {
            // Duplicates are skipped here, but FromXML appends without this
            // check.
            if (this.guidList.IndexOf(itemGuid) == -1)
            {
                this.guidList.Add(itemGuid);
            }
        }

        public void AddRangeItems(List<Guid> itemGuidList)
        {
            // Each Guid goes through AddItem, so duplicates are skipped.
            itemGuidList.ForEach(a => this.AddItem(a));
        }

        /// <summary>
        /// Any child element is read, whatever its name. A missing attribute or a malformed Guid
        /// string throws, and entries already in the list stay.
        /// </summary>
        public void FromXML(XElement parentNode)
        {
            this.ListableItemGuid = new Guid(parentNode.Attribute("id").Value);

            foreach (XElement child in parentNode.Elements())
            {
                this.guidList.Add(new Guid(child.Attribute("product_id").Value));
            }
        }

        public List<Guid> GetAllItemGuids()
        {
            // Returns the internal list itself, so changes made by the caller change these
            // favorites.
            return this.guidList;
        }


        public void RemoveItem(Guid itemGuid)
        {
            this.guidList.Remove(itemGuid);
        }

        public void RemoveRangeItems(List<Guid> itemGuidList)
        {
            itemGuidList.ForEach(a => this.guidList.Remove(a));
        }


        public XElement ToXML()
        {
            XElement parent = new XElement(this.FavoriteName, new XAttribute("id", this.ListableItemGuid.ToString()));
            foreach (Guid id in this.guidList)
            {
                parent.Add(new XElement(this.FavoriteNameElement, new XAttribute("product_id", id.ToString())));
            }
            return parent;
        }
    }
}
