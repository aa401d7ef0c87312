using System.Drawing;
using QuareTix.PV.Serialization;

namespace QuareTix.PV.Main.PvField
{
    /// <summary>
    /// The 2D roof layout of the PV field page (PvFieldPresenter.Filemanager) under the names the
    /// presenter calls: the work is done by RoofGraf.
    /// </summary>
    class PhotoPlanPictureGenerator : RoofGraf
    {
        public PhotoPlanPictureGenerator(string tempFileName)
            : base(tempFileName)
        {
        }

        /// <summary>The default roof of a new module area (from the project template).</summary>
        public Roof2D BuildModulAreaName()
        {
            return GetProjectDefaultValues();
        }

        /// <summary>Opens the roof dialog on the area's roof; returns the edited roof.</summary>
        public Roof2D InitialiseRoof(ModuleArea area)
        {
            return GetRoof2D(area);
        }

        /// <summary>The roof picture shown on the page.</summary>
        public Bitmap GenerateHauptseitenBild(ModuleArea area)
        {
            return CreateRoofGraph(area);
        }

        /// <summary>Fills the roof with the module fields and modules placed by the photo plan.</summary>
        public void UpdateModulesPattern(Roof2D roof2D, double moduleHeight, double moduleWidth, string[] roofFields, string[] modules)
        {
            BelegungenErzeugen(roof2D, moduleHeight, moduleWidth, roofFields, modules);
        }
    }
}
