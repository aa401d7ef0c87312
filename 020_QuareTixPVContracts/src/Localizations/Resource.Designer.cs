namespace QuareTix.PV.Contracts.Localizations
{
    /// <summary>
    ///   Strongly typed access to the cell-type names (Localizations/Resource.resx).
    /// </summary>
    internal class Resource
    {
        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("QuareTix.PV.Contracts.Localizations.Resource", typeof(Resource).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        /// <summary>
        ///   Looks up a localized string similar to Apex.
        /// </summary>
        internal static string RS_Apex {
            get {
                return ResourceManager.GetString("RS_Apex", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to CIS.
        /// </summary>
        internal static string RS_CIS {
            get {
                return ResourceManager.GetString("RS_CIS", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to CdTe.
        /// </summary>
        internal static string RS_CdTe {
            get {
                return ResourceManager.GetString("RS_CdTe", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to EFG.
        /// </summary>
        internal static string RS_EFG {
            get {
                return ResourceManager.GetString("RS_EFG", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to HIT.
        /// </summary>
        internal static string RS_HIT {
            get {
                return ResourceManager.GetString("RS_HIT", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Microcrystalline.
        /// </summary>
        internal static string RS_Microcrystalline {
            get {
                return ResourceManager.GetString("RS_Microcrystalline", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Ribbon.
        /// </summary>
        internal static string RS_Ribbon {
            get {
                return ResourceManager.GetString("RS_Ribbon", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Si amorphous.
        /// </summary>
        internal static string RS_SiAmorph {
            get {
                return ResourceManager.GetString("RS_SiAmorph", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Si monocrystalline.
        /// </summary>
        internal static string RS_SiMonokristallin {
            get {
                return ResourceManager.GetString("RS_SiMonokristallin", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Si polycrystalline.
        /// </summary>
        internal static string RS_SiPolykristallin {
            get {
                return ResourceManager.GetString("RS_SiPolykristallin", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Other.
        /// </summary>
        internal static string RS_Sonstiges {
            get {
                return ResourceManager.GetString("RS_Sonstiges", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Triple a-Si.
        /// </summary>
        internal static string RS_TripleASi {
            get {
                return ResourceManager.GetString("RS_TripleASi", resourceCulture);
            }
        }
    }
}
