using System;
using System.Globalization;
using System.Linq;
using QuareTix.Common;
using QuareTix.PV.Calculation.Simulation;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Simulation
{
    /// <summary>
    /// Plant for the search of the best orientation of one module area: the horizontal weather
    /// components once, and the inclined chain (tracking, inclined irradiation, shading,
    /// reflection) once per tilt/azimuth pair of the probing grid. Tilt runs from
    /// baseGammaSondierungX to baseGammaSondierungY, azimuth from baseAlphaSondierungX to
    /// baseAlphaSondierungY, both ends included, in steps of ...Z.
    /// </summary>
    public class BestOrientationPlantBuilder : SimulationFrameworkPlantBuilder
    {
        public double baseGammaSondierungX;
        public double baseGammaSondierungY;
        public double baseGammaSondierungZ;
        public double baseAlphaSondierungX;
        public double baseAlphaSondierungY;
        public double baseAlphaSondierungZ;

        private Guid modulFeldId;

        public void BestOrientationInit(Guid modulFeldId)
        {
            this.modulFeldId = modulFeldId;
        }

        public override Plant BuildPlant(ModelClass model)
        {
            this.plant = new Plant();
            ModuleArea area = model.PVModule.Modulfelder.First(a => a.ModulfeldId == modulFeldId);

            AddMeteoComponentsHorizontal(model.Meteo.GetMeteoFile, model.Meteo.VerlusteDurchSpektrumsAbweichung.Value.ToInvString());
            foreach (double[] orientation in Orientations(baseGammaSondierungX, baseGammaSondierungY, baseGammaSondierungZ,
                baseAlphaSondierungX, baseAlphaSondierungY, baseAlphaSondierungZ))
            {
                AddMeteoComponentsInclined(OrientationName(orientation[0], orientation[1]), area, orientation[0], orientation[1]);
            }
            return plant;
        }

        /// <summary>
        /// The probing grid: {tilt, azimuth} pairs, tilt-major, both ends of each range included.
        /// </summary>
        internal static System.Collections.Generic.List<double[]> Orientations(double gammaFrom, double gammaTo, double gammaStep,
            double alphaFrom, double alphaTo, double alphaStep)
        {
            var list = new System.Collections.Generic.List<double[]>();
            for (double gamma = gammaFrom; gamma <= gammaTo + 1e-9; gamma += gammaStep)
            {
                for (double alpha = alphaFrom; alpha <= alphaTo + 1e-9; alpha += alphaStep)
                {
                    list.Add(new[] { gamma, alpha });
                }
            }
            return list;
        }

        /// <summary>
        /// "x-tilt-azimuth": the suffix of the components of one orientation and the start of its
        /// signal name, which SimulationFrameworkController.SimulateBestOrientation splits at '-'
        /// and parses in the current culture.
        /// </summary>
        internal static string OrientationName(double gamma, double alpha)
        {
            return "x-" + gamma.ToString(CultureInfo.CurrentCulture) + "-" + alpha.ToString(CultureInfo.CurrentCulture);
        }
    }
}
