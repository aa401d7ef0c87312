/*
 * Maps product model types to the database's product type GUIDs and exposes localized category
 * names read from Resource. The map is built once by GetProductTypes and then searched linearly in
 * both directions by the two public lookups.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.DB.Properties;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Contracts;

namespace QuareTix.PV.DB.Version20
{
    public class ProductTypeInfo
    {
        #region Statics

        /// <summary>
        /// Each of these properties reads the resource string anew on every access.
        /// </summary>
        public static string _BatteriesType
        {
            get { return Resource.RS_Batterien; }
        }

        public static string _CompananyType
        {
            get { return Resource.RS_Unternehmen; }
        }

        public static string _GeneratorsType
        {
            get { return Resource.RS_Generatoren; }
        }

        public static string _InverterType
        {
            get { return Resource.RS_Wechselrichter; }
        }

        public static string _PVModuleType
        {
            get { return Resource.RS_PV_Module; }
        }

        public static string _Tarif
        {
            get { return Resource.RS_Tarife; }
        }

        public static string _Evu
        {
            get { return Resource.RS_Energieversorger; }
        }

        public static string _BatterieInverter
        {
            get { return Resource.RS_Batteriewechselricheter; }
        }

        #region product Types

        private static Dictionary<Type, Guid> productTypes;

        private static readonly object productTypesLock = new object();

        public static Guid ProductTypeIDForType(Type type)
        {
            // An unregistered type yields Guid.Empty, the value of the default pair returned when
            // nothing matches.
            return GetProductTypes().FirstOrDefault(kvp => kvp.Key.Equals(type)).Value;
        }

        public static Type TypeFromPRoductTypeID(Guid productTypeId)
        {
            // Two GUIDs are each registered for two types, so for those the returned type is
            // whichever matching entry the dictionary enumerates first; an unknown GUID yields
            // null.
            return GetProductTypes().FirstOrDefault(kvp => kvp.Value.Equals(productTypeId)).Key;
        }

        /// <summary>
        /// The map is built lazily on first use under a lock, so it is built only once.
        /// </summary>
        private static Dictionary<Type, Guid> GetProductTypes()
        {
            // Every call takes the lock, even after the map exists, but callers enumerate the
            // returned map outside it.
            lock (productTypesLock)
            {
                if (productTypes == null)
                {
                    productTypes = new Dictionary<Type, Guid>();
                    // Add throws on a duplicate key, so each type may appear only once, while a
                    // GUID may repeat.
                    productTypes.Add(typeof(PV_Module), DBProductTypeInfo.PvModuleId);
                    productTypes.Add(typeof(PV_InvGridConn), DBProductTypeInfo.InvGridConId);
                    productTypes.Add(typeof(Products_PVInvGridConn), DBProductTypeInfo.InvGridConId);
                    productTypes.Add(typeof(Products_PVModule), DBProductTypeInfo.PvModuleId);
                    productTypes.Add(typeof(Products_PVInvBidirectional), DBProductTypeInfo.PvInvBidirectionalId);
                    productTypes.Add(typeof(Products_PVBattery), DBProductTypeInfo.PvBatterieId);
                    productTypes.Add(typeof(Products_Generator), DBProductTypeInfo.GeneratorId);
                }
                return productTypes;
            }
        }

        #endregion

        #endregion
    }
}
