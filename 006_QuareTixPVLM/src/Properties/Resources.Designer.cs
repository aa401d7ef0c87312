namespace QuareTix.PV.LM.Properties {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;

        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources() {
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if ((object.ReferenceEquals(resourceMan, null))) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("QuareTix.PV.LM.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        public static string RS_NoMailApplicationFoundMessage {
            get {
                return ResourceManager.GetString("RS_NoMailApplicationFoundMessage", resourceCulture);
            }
        }

        public static string RS_SupportInfoEmailAdress {
            get {
                return ResourceManager.GetString("RS_SupportInfoEmailAdress", resourceCulture);
            }
        }

        public static string RS_SupportInfoPhoneNumber {
            get {
                return ResourceManager.GetString("RS_SupportInfoPhoneNumber", resourceCulture);
            }
        }

        public static string RS_SupportInfoServiceLabel {
            get {
                return ResourceManager.GetString("RS_SupportInfoServiceLabel", resourceCulture);
            }
        }

        public static string RS_TimeRemainingForActivation {
            get {
                return ResourceManager.GetString("RS_TimeRemainingForActivation", resourceCulture);
            }
        }
    }
}
