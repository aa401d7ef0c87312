namespace QuareTix.PV.DB.Version20
{
    using System;
    using System.ComponentModel.DataAnnotations;
    using System.Data.Objects;
    using System.Diagnostics.CodeAnalysis;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Reflection;
    using System.Runtime.Serialization;
    using System.Xml;
    using System.Xml.Linq;
    using QuareTix.Common;
    using QuareTix.PV.Contracts.Model;

    /// <summary>
    /// extensions for the ef project
    /// </summary>
    public static class EntityExtensions
    {
       
        /// <summary>
        /// clones the specified source with serializer
        /// </summary>
        /// <typeparam name="T">the generic type</typeparam>
        /// <param name="source">object to clone</param>
        /// <returns>the cloned object</returns>
        public static T CloneWithSerializer<T>(T source)
        {
            // A null source yields default(T) without touching the serializer, so null in gives
            // null out for reference types.
            if (ReferenceEquals(source, null))
            {
                return default (T);
            }

            // The serializer is built for the static type T, so an instance of a derived type must
            // be a known type of T or WriteObject throws.
            var dcs = new DataContractSerializer(typeof (T));
            using (Stream stream = new MemoryStream())
            {
                dcs.WriteObject(stream, source);
                // The stream must be rewound after writing, or ReadObject starts at the end and
                // finds no data.
                stream.Seek(0, SeekOrigin.Begin);
                // The copy is rebuilt from the serialized form, so only DataMember fields are
                // carried over and the result is detached from any context.
                return (T) dcs.ReadObject(stream);
            }
        }

        /// <summary>
        /// converts an entity from xml
        /// </summary>
        /// <typeparam name="T">generic return type</typeparam>
        /// <param name="context">the current context in use</param>
        /// <param name="parentXML">the xml to convert to entity</param>
        /// <returns>converted entity</returns>
        public static T EntityFromXml<T>(this ObjectContext context, XElement parentXML)
        {
            var dcs = new DataContractSerializer(typeof (T));
            var writer = parentXML.CreateWriter();
            using (new MemoryStream()) 
            {
                // The element is read directly; it must be the root element DataContractSerializer
                // wrote for T, with matching name and namespace.
                var localObj = dcs.ReadObject(parentXML.CreateReader());
                return (T)localObj;
            }
        }

        /// <summary>
        /// converts an object to an xml element
        /// </summary>
        /// <param name="context">the context in use</param>
        /// <param name="inv">the inverter</param>
        /// <param name="parentXML">the parent xml</param>
        [SuppressMessage("StyleCop.CSharp.ReadabilityRules", "SA1119:StatementMustNotUseUnnecessaryParenthesis", Justification = "Reviewed. Suppression is OK here.")]
        public static void EntToXML(this ObjectContext context, PV_InvGridConn inv, XElement parentXML)
        {
            // CompanyReference.Value must be loaded before this call; if it is null, reading its
            // type throws.
            parentXML.Add(
                inv.GetProperties(context),
                new XElement(inv.CompanyReference.Value.GetType().Name, inv.CompanyReference.Value.GetProperties(context))
                );
        }

        /// <summary>
        /// takes a pvmodule and converts this to an xml element
        /// </summary>
        /// <param name="context">the context</param>
        /// <param name="pvm">the pv module to parse to xml element</param>
        /// <param name="parentXML">the parent xml</param>
        [SuppressMessage("StyleCop.CSharp.ReadabilityRules", "SA1119:StatementMustNotUseUnnecessaryParenthesis", Justification = "Reviewed. Suppression is OK here.")]
        public static void EntToXML(this ObjectContext context, PV_Module pvm, XElement parentXML)
        {
            // Both the company and the cell type reference must be loaded; the related records are
            // added as sibling elements named after their runtime type.
            parentXML.Add(
                pvm.GetProperties(context),
                new XElement(pvm.CompanyReference.Value.GetType().Name, pvm.CompanyReference.Value.GetProperties(context)),
                new XElement(pvm.PV_CellTypReference.Value.GetType().Name, pvm.PV_CellTypReference.Value.GetProperties(context))
                );
        }

        /// <summary>
        /// entities to XML via the data contract serializer
        /// </summary>
        /// <param name="context">the odject context</param>
        /// <param name="obj">the object to convert from</param>
        /// <param name="parentXML">the xml to construct</param>
        public static void EntityToXmlViaSerializer(this ObjectContext context, object obj, XElement parentXML)
        {
            // Serializing by the runtime type keeps the derived type's members; obj must not be
            // null.
            var dcs = new DataContractSerializer(obj.GetType());
            using (Stream stream = new MemoryStream())
            {
                dcs.WriteObject(stream, obj);
                // Rewinding is needed before the reader parses what was just written.
                stream.Position = 0;
                var reader = XmlReader.Create(stream);
                // The whole serialized object is loaded into memory as one element and then
                // appended under parentXML.
                XElement ele = XElement.Load(reader);
                parentXML.Add(ele);
            }
        }

        /// <summary>
        /// gets the properties of the obj
        /// </summary>
        /// <param name="obj">enity object to get properties from</param>
        /// <param name="context">the object context</param>
        /// <returns>return xml representaion</returns>
        public static XElement GetProperties(this System.Data.Objects.DataClasses.EntityObject obj, ObjectContext context)
        {
            // Each scalar value becomes a child of an element named "entity", with the child named
            // after the field.
            var entXML = new XElement("entity");

            var objStateEntries = context.ObjectStateManager.GetObjectStateEntries(System.Data.EntityState.Unchanged);
            System.Data.Objects.ObjectStateEntry osEntry = null;
            // The entity must be attached to this context; if it is not, osEntry stays null and
            // the loop below throws.
            context.ObjectStateManager.TryGetObjectStateEntry(obj, out osEntry);

            // Original values are written, not current ones, so unsaved edits to the entity are
            // left out of the XML.
            for (int i = 0; i < osEntry.OriginalValues.FieldCount; i++)
            {
                var ovalue = osEntry.OriginalValues.GetValue(i);
                string eleValue;
                // The invariant culture keeps decimal points and dates independent of machine
                // settings, so ConvertToPropertyType can parse them back; a null value becomes an
                // empty string.
                eleValue = Convert.ToString(ovalue, CultureInfo.InvariantCulture);

                var ovalueElement = new XElement(osEntry.OriginalValues.GetName(i), eleValue);

                entXML.Add(ovalueElement);
            }

            return entXML;
        }

        /// <summary>
        /// serializes source to a stream and reads a copy back from it
        /// </summary>
        /// <param name="source">source to serialize</param>
        /// <typeparam name="T">a generic for behaviour</typeparam>
        /// <returns>serialized T instance</returns>
        public static T SerializeToBinaryStream<T>(T source)
        {
            if (ReferenceEquals(source, null))
            {
                return default(T);
            }

            // The last flag before the surrogate turns on object reference preservation, so shared
            // and cyclic references survive the round trip; int.MaxValue lifts the item count
            // limit.
            var serializer = new DataContractSerializer(source.GetType(), null, int.MaxValue, false, true, null);
            var ms = new MemoryStream();
            serializer.WriteObject(ms, source);
            ms.Seek(0, SeekOrigin.Begin);
            return (T)serializer.ReadObject(ms);
        }

        /// <summary>
        /// changes a type
        /// </summary>
        /// <param name="value">value to convert</param>
        /// <param name="p">type to convert the value to</param>        
        /// <returns>converted value</returns>
        [SuppressMessage("StyleCop.CSharp.ReadabilityRules", "SA1119:StatementMustNotUseUnnecessaryParenthesis", Justification = "Reviewed. Suppression is OK here.")]
        internal static object ConvertToPropertyType(this string value, PropertyInfo p)
        {
            // Types not matched below are returned as the original string.
            object ret = value;
            var type = typeof(double);
            if (p.PropertyType.Equals(typeof(Guid)))
            {
                ret = Converter.ChangeType<Guid>(value);
            }

            if (p.PropertyType.Equals(typeof(double)))
            {
                // Parsing goes through double, so the full precision of the stored value is kept.
                double result = 0;
                bool conversionWorked = double.TryParse(value, System.Globalization.NumberStyles.Number, CultureInfo.InvariantCulture, out result);
                if (conversionWorked)
                {
                    ret = result;
                }
                else
                {
                    // When invariant parsing fails, conversion falls back to Converter with its
                    // own rules.
                    ret = Converter.ChangeType<double>(value);

                }
            }

            if (p.PropertyType.Equals(typeof(Nullable<double>)))
            {
                double result = 0;
                bool conversionWorked = double.TryParse(value, System.Globalization.NumberStyles.Number, CultureInfo.InvariantCulture, out result);
                if (conversionWorked)
                {
                    ret = (Nullable<double>)result;
                }
                else
                {
                    ret = Converter.ChangeType<double?>(value);
                }
            }

            if (p.PropertyType.Equals(typeof(int)))
            {
                ret = Converter.ChangeType<int>(value);
            }

            if (p.PropertyType.Equals(typeof(Nullable<int>)))
            {
                ret = Converter.ChangeType<int?>(value);
            }

            if (p.PropertyType.Equals(typeof(Nullable<bool>)))
            {
                ret = Converter.ChangeType<bool?>(value);
            }

            if (p.PropertyType.Equals(typeof(bool)))
            {
                ret = Converter.ChangeType<bool>(value);
            }

            if (p.PropertyType.Equals(typeof(Nullable<DateTime>)))
            {
                DateTime result;
                // AssumeLocal treats a value with no zone marker as local time.
                bool conversionWorked = DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out result);
                if (conversionWorked)
                {
                    ret = (DateTime?)result;
                }
                else
                {
                    ret = Converter.ChangeType<DateTime?>(value);
                }
            }

            if (p.PropertyType.Equals(typeof(DateTime)))
            {
                DateTime result;
                bool conversionWorked = DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out result);
                if (conversionWorked)
                {
                    // The nullable box unwraps to a plain DateTime when assigned to the property.
                    ret = (DateTime?)result;
                }
                else
                {
                    ret = Converter.ChangeType<DateTime>(value);
                }
            }

            return ret;
        }
    }
}
