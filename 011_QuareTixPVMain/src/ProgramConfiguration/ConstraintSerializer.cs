/*
 * Reads a constraints XML file into a ConstraintManager. The manager maps each product type to the
 * companies, products and GUI IDs allowed, forbidden or disabled for it. A missing file gives an
 * empty manager rather than an error. Each top-level entry becomes one ConstraintManagerItem keyed
 * by its parsed GUID, and up to five optional sub-lists are copied into that item in a fixed
 * mapping. Save leaves the file untouched, so changes to a manager are not written back by this
 * class.
 */
using QuareTix.PV.Contracts;
using QuareTix.PV.Serialization;
using System;

namespace QuareTix.PV.Main.ProgramConfiguration
{
    public class ConstraintSerializer
    {
        /// <summary>
        /// Opens the constraints.xml and deserializes it to an IConstraintManager
        /// </summary>
        /// <returns></returns>
        public IConstraintManager Load(string fileName)
        {
            // A missing file means no constraints: callers get an empty manager.
            if (!System.IO.File.Exists(fileName))
            {
                return new ConstraintManager();
            }

            ConfigConst constraints;
            System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(ConfigConst));
            System.Xml.XmlReaderSettings settings = new System.Xml.XmlReaderSettings();
            // DTDs are rejected, and with a null resolver no external resources are fetched while
            // reading. A file that contains a DTD makes deserialization throw.
            settings.DtdProcessing = System.Xml.DtdProcessing.Prohibit;
            settings.XmlResolver = null;
            using (System.IO.TextReader reader = new System.IO.StreamReader(fileName))
            using (System.Xml.XmlReader xmlReader = System.Xml.XmlReader.Create(reader, settings))
            {
                constraints = serializer.Deserialize(xmlReader) as ConfigConst;
            }

            ConstraintManager manager = new ConstraintManager();
            if (constraints.PT != null)
            {
                ConstraintManagerItem firstLevel = null;
                // firstLevel is replaced on each pass; every item is stored in the manager before
                // its sub-lists are filled, so the stored item receives them.
                foreach (ItemsType firstElement in constraints.PT)
                {
                    firstLevel = new ConstraintManagerItem();
                    // new Guid throws FormatException for an ID that is not a valid GUID string,
                    // which aborts the whole load.
                    firstLevel.ProductType = new Guid(firstElement.ID);
                    manager.ConstraintManagerItems.Add(new Guid(firstElement.ID), firstLevel);
                    // SubItems1 to SubItems5 map in order to allowed companies, forbidden
                    // companies, forbidden products, disabled GUI IDs and allowed products; an
                    // absent list is skipped.
                    if (firstElement.SubItems1 != null)
                    {
                        foreach (SubItemsType element in firstElement.SubItems1)
                        {
                            firstLevel.AllowedCompanyList.Add(new Guid(element.ID));
                        }//foreach
                    }

                    if (firstElement.SubItems2 != null)
                    {
                        foreach (SubItemsType element in firstElement.SubItems2)
                        {
                            firstLevel.ForbiddenCompanyList.Add(new Guid(element.ID));
                        }//foreach
                    }

                    if (firstElement.SubItems3 != null)
                    {
                        foreach (SubItemsType element in firstElement.SubItems3)
                        {
                            firstLevel.ForbiddenProductsList.Add(new Guid(element.ID));
                        }//foreach
                    }

                    if (firstElement.SubItems4 != null)
                    {
                        foreach (SubItemsType element in firstElement.SubItems4)
                        {
                            // GUI IDs stay plain strings; unlike the other four lists they are not
                            // parsed as GUIDs.
                            firstLevel.DisabledGuiIDList.Add(element.ID);
                        }//foreach
                    }

                    if (firstElement.SubItems5 != null)
                    {
                        foreach (SubItemsType element in firstElement.SubItems5)
                        {
                            firstLevel.AllowedProductsList.Add(new Guid(element.ID));
                        }//foreach
                    }

                }//foreach
            }//if
            return manager;
        }


        /// <summary>
        /// Not implemented
        /// </summary>
        /// <param name="FileName"></param>
        /// <param name="iConstraintManager"></param>
        public void Save(string FileName, IConstraintManager iConstraintManager)
        {
        }
    }
}
