/*
 * Derives read-only status flags for the 3D view by combining the Visual3DModel held by the model
 * singleton with its system and meteo data.
 */
namespace QuareTix.PV.Main.Visual3D
{
    using System.IO;
    using System.Windows.Forms;

    public static class Visual3DController
    {
        #region Properties

        private static Visual3DModel Model
        {
            get { return ModelClass.Instance.Visual3DModel; }
        }

        public static bool EmptyProjectAnd3D
        {
            get { return ModelClass.Instance.SystemData.Has3D && Model.LeereAnlage; }
        }

        public static bool NewMeteo
        {
            get
            {
                // Compares only the file names, so the same meteo file in a different folder
                // counts as unchanged.
                return Path.GetFileName(Model.MeteoName.Value) != Path.GetFileName(ModelClass.Instance.Meteo.MeteoName);
            }
        }

        public static bool HasNoAbschattung
        {
            // An empty system is never reported as missing shading, even when the shading flag is
            // set.
            get { return !Model.LeereAnlage && Model.AbschattungFehlt; }
        }

        public static bool HasKabel
        {
            get { return ModelClass.Instance.SystemData.Has3D && Model.KabelVollstaendig; }
        }

        #endregion
    }
}
