// Texts the code reads that no other piece of Resources declares (plain keys; texts in Resources.resx).
namespace QuareTix.PV.Main.Properties {
    public partial class Resources {

        public static string RS_PVSOL => ResourceManager.GetString("RS_PVSOL", resourceCulture);

        public static string RS_Design3D => ResourceManager.GetString("RS_Design3D", resourceCulture);

        public static string RS_Batteriesystem => ResourceManager.GetString("RS_Batteriesystem", resourceCulture);

        public static string RS_Benutzerdaten_eingeben => ResourceManager.GetString("RS_Benutzerdaten_eingeben", resourceCulture);

        public static string RS_Ansprechpartner => ResourceManager.GetString("RS_Ansprechpartner", resourceCulture);

        public static string LSK_Hover => ResourceManager.GetString("LSK_Hover", resourceCulture);

        public static string LSK_Pressed => ResourceManager.GetString("LSK_Pressed", resourceCulture);

        public static string RS_ArtDerAnlage => ResourceManager.GetString("RS_ArtDerAnlage", resourceCulture);

        public static string RS_3D_Planung => ResourceManager.GetString("RS_3D_Planung", resourceCulture);
    }
}
