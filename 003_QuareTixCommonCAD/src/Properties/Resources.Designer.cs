namespace QuareTix.Common.CAD.Properties {
    /// <summary>
    ///   Strongly typed access to the layer names in Resources.resx.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {
        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Resources() {
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("QuareTix.Common.CAD.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static string RS_Blocks {
            get { return ResourceManager.GetString("RS_Blocks", resourceCulture); }
        }

        internal static string RS_Beschriftung {
            get { return ResourceManager.GetString("RS_Beschriftung", resourceCulture); }
        }

        internal static string RS_Zeichnungsrahmen {
            get { return ResourceManager.GetString("RS_Zeichnungsrahmen", resourceCulture); }
        }

        internal static string RS_Leitungen {
            get { return ResourceManager.GetString("RS_Leitungen", resourceCulture); }
        }

        internal static string RS_Legende {
            get { return ResourceManager.GetString("RS_Legende", resourceCulture); }
        }
    }
}
