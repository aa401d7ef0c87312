// The generated core of the string resources (the pieces Resources.Designer.cs, Resources.<FirstKey>To<LastKey>.cs,
// one alphabetical range of keys each, and Resources.Added.cs hold only the properties): resource manager over
// Properties/Resources.resx and the culture override. Every plain key has its text there; a key
// without a text gives the key itself, so texts whose keys are hidden (placeholders of the absent
// decoders) read as their placeholder.
namespace QuareTix.PV.Main.Properties {
    using System.Globalization;
    using System.Reflection;
    using System.Resources;

    public partial class Resources {

        private static ResourceManager resourceMan;

        private static CultureInfo resourceCulture;

        internal Resources() {
        }

        public static ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new KeyFallbackResourceManager("QuareTix.PV.Main.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        public static CultureInfo Culture {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        private sealed class KeyFallbackResourceManager : ResourceManager {
            public KeyFallbackResourceManager(string baseName, Assembly assembly)
                : base(baseName, assembly) {
            }

            public override string GetString(string name, CultureInfo culture) {
                return base.GetString(name, culture) ?? name;
            }
        }
    }
}
