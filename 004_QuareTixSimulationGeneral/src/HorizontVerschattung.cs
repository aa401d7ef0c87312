using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using QuareTix.Simulation;
using QuareTix.SimulationLibrary;
using System.Linq;

namespace QuareTix.SimulationGeneral
{	
    public class HorizontVerschattung : Component
    {
        private double cosInfluence;
        private double averageShadingFromObstacles;
        private List<Obstacle> obstacleIndex;

        /// <summary>
        /// The list of the obstacles in absolut angles.
        /// the order is to the south, to the east, to the west or to the north. 
        /// Azimut is from the south (0°) counterclockwise, i.e. -90°, +90°
        /// </summary>
        public ParameterArray<double> HorizontWinkel;
        /// <summary>
        /// HoehenWinkel: elevation of the obstacle from north to south 
        /// </summary>
        public ParameterArray<double> HoehenWinkel;
        /// <summary>
        /// festerAusrichtungsWinkel: the chosen azimuth angle of the collector 
        /// </summary>
        public Parameter<double> festerAusrichtungsWinkel;
        /// <summary>
        /// festerAufstellWinkel: the chosen elevation angle of the collector
        /// </summary>
        public Parameter<double> festerAufstellWinkel;

        /// <summary>
        /// Azimut of the sun, counterclockwise from the pole (pole is zero (i.e. 90° towards west, +-180°, -90° towards the East))
        /// </summary>
        public Port<double> azimutSonneIn;
        /// <summary>
        /// Elevation of the sun, with 0 at the horizon, pi/2 overhead, -pi/2 -> -90° is below the horizon
        /// </summary>
        public Port<double> hoehenWinkelSonneIn;

        public AveragePort einstrahlungIsotropIn;
        /// <summary>
        /// only the anisotrop part is used from the split
        /// </summary>
        public AveragePort einstrahlungAnisotropIn;

        /// <summary>
        /// purely isotrop part from the input. Should be filled at an outside port with the respective energy
        /// </summary>
        public AveragePort einstrahlungIsotropOut;
        /// <summary>
        /// is the anisotrop part that was not covered by the obstacles
        /// </summary>
        public AveragePort einstrahlungAnisotropOut;
        /// <summary>
        /// is the sum of isotrop and anisotrop. Should be filled with the energy for further calculation.
        /// </summary>
        public AveragePort einstrahlungBruttoOut;
        /// <summary>
        /// at the energy outport of the collector. Required to convert Watt to Watt*hours.
        /// </summary>
        public SumPort strahlungsEnergieBruttoOut;

        /// <summary>
        /// IO.
        /// 	HorizontWinkel 	ParameterArray<double>    	
        /// 	HoehenWinkel 	ParameterArray<double>    	
        /// 	festerAusrichtungsWinkel 	Parameter<double>    	
        /// 	festerAufstellWinkel 	Parameter<double>    	
        /// 	azimutSonneIn 	Port<double>    	
        /// 	hoehenWinkelSonneIn 	Port<double>    	
        /// 	einstrahlungIsotropIn 	AveragePort    	[←]
        /// 	einstrahlungAnisotropIn 	AveragePort    	[←]
        /// 	einstrahlungIsotropOut 	AveragePort    	[→]
        /// 	einstrahlungAnisotropOut 	AveragePort    	[→]
        /// 	einstrahlungBruttoOut 	AveragePort    	[→]
        /// 	strahlungsEnergieBruttoOut 	SumPort   	[→]
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public HorizontVerschattung(string name, SimulationInfo info) : base(name, info)
		{
			   HorizontWinkel = new ParameterArray<double>(this, "Horizont Winkel (°)", AngleContext.Instance);
			   HoehenWinkel = new ParameterArray<double>(this, "Höhenwinkel (°)", AngleContext.Instance);
			   festerAusrichtungsWinkel = new Parameter<double>(this, "Ausrichtung (°, 180 Süden)", AngleContext.Instance);
			   festerAufstellWinkel = new Parameter<double>(this, "Aufstellwinkel (°, 0 oben)", AngleContext.Instance);
			   azimutSonneIn = new Port<double>(this, "azimutSonneIn", info, AngleContext.Instance, PortClassification.Input);
			   hoehenWinkelSonneIn = new Port<double>(this, "hSonneIn", info, AngleContext.Instance, PortClassification.Input);
			   einstrahlungIsotropIn = new AveragePort(this, "EIsotropIn", info, RadiationContext.Instance, PortClassification.Input);
			   einstrahlungAnisotropIn = new AveragePort(this, "EAnIsotropIn", info, RadiationContext.Instance, PortClassification.Input);
			   einstrahlungIsotropOut = new AveragePort(this, "EIsotropOut", info, RadiationContext.Instance, PortClassification.Output);
			   einstrahlungAnisotropOut = new AveragePort(this, "EAnIsotropOut", info, RadiationContext.Instance, PortClassification.Output);
			   einstrahlungBruttoOut = new AveragePort(this, "EBruttoOut", info, RadiationContext.Instance, PortClassification.Output);
			   strahlungsEnergieBruttoOut = new SumPort(this, "strahlungsEnergieBruttoOut", info, RadiationEnergyContext.Instance, PortClassification.Output);
		}

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            if (!azimutSonneIn.NewValueAvailable || !hoehenWinkelSonneIn.NewValueAvailable || !einstrahlungAnisotropIn.NewValueAvailable || !einstrahlungIsotropIn.NewValueAvailable)
                return SimulationStatus.NoNewDataAvailable;
            else
            {
                // Picks the last obstacle whose start azimuth is below the sun azimuth, so
                // HorizontWinkel must be given in ascending order. If no entry lies below the sun
                // azimuth, Last throws InvalidOperationException, so the first angle has to cover
                // the lowest sun azimuth that can occur.
                Obstacle obstacleBehindSun = obstacleIndex.Last(o => o.azimut1Absolut < azimutSonneIn.NewValue);
                // The sun counts as hidden when its elevation is below the larger of the obstacle
                // height and the collector-projected angle. The direct part is then cut
                // completely, with no partial shading.
                bool sunShadedByFrontObstacle = obstacleBehindSun.obstacleMoreThanThisTH() > hoehenWinkelSonneIn.NewValue;
                double radiationAniostropeOutUpdate = einstrahlungAnisotropIn.NewValue;
                einstrahlungAnisotropOut.NewValue = sunShadedByFrontObstacle ? 0 : radiationAniostropeOutUpdate;
                // Only the diffuse part is scaled, by constants fixed in Initialise. For example,
                // a 30° tilt gives cosInfluence = pi/(pi - pi/6) = 1.2, and an average shading of
                // 0.9 passes 1.08 times the input.
                einstrahlungIsotropOut.NewValue = cosInfluence * averageShadingFromObstacles * einstrahlungIsotropIn.NewValue;

                einstrahlungBruttoOut.NewValue = einstrahlungAnisotropOut.NewValue + einstrahlungIsotropOut.NewValue;
                // Converts the average power into energy for this step, so the unit of the result
                // follows the unit of info.StepSize.
                strahlungsEnergieBruttoOut.NewValue = einstrahlungBruttoOut.NewValue * info.StepSize;

                return SimulationStatus.Success;
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise()
        {
            base.Initialise();
            
            // The capacity of 360 is only a preallocation. The list grows with HorizontWinkel, and
            // HoehenWinkel must have at least as many entries or the indexing below throws.
            obstacleIndex = new List<Obstacle>(360);
            // Beginning: Obstacles saved in a list
            for (int i = 0; i < HorizontWinkel.Value.Length; ++i)
            {
                // Pairs each horizon angle with the elevation at the same index. The list order is
                // the parameter order, and the Last lookup in SimulateTimeStep relies on that
                // order.
                obstacleIndex.Add(new Obstacle { azimut1Absolut = HorizontWinkel.Value[i], elevation = HoehenWinkel.Value[i] });
            }

            // for now: only the horizon is taken into account, no other offsetting angles. each angle has its obstacle for the projection to the plane.
            foreach (Obstacle obstacle in obstacleIndex)
            {
                // This must run before influenceOnSkyShading is computed, because
                // obstacleMoreThanThisTH reads modifiedObstacleAngle.
                calculateModifiedObstecleAngleAzimut(obstacle);
            }
            // the shading influence is calculated for each obstacle by scaling it in its angle in respect to the horizotal projection 
            // The sin of the shadow angle is subtracted from 1, giving the part of the isotropic light that can enter
            foreach (Obstacle obstacle in obstacleIndex)
            {
                // An obstacle at 0° leaves a factor of 1, an obstacle at 30° leaves 0.5, and one
                // at 90° leaves 0. A negative effective angle gives a factor above 1.
                obstacle.influenceOnSkyShading = 1 - Math.Sin(obstacle.obstacleMoreThanThisTH());
            }
            // Every obstacle gets equal weight regardless of how wide its azimuth span is. An
            // empty parameter array makes Average throw.
            averageShadingFromObstacles = obstacleIndex.Average(o => o.influenceOnSkyShading);
           
            // influence of the panel inclination towards the sky
            cosInfluence = Math.PI / (Math.PI - festerAufstellWinkel.Value);
            List<string> obstList = obstacleIndex.Select(o => o.modifiedObstacleAngle.ToString()).ToList();
            
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void calculateModifiedObstecleAngleAzimut(Obstacle currentObstacle)
        {
            // if the inclination is smaller than 90 there is a modification of the obstacle shadow cast
            if (festerAufstellWinkel.Value < Math.PI/2)
            {
                // tan(collector angle) * cos(azimut obstacle - azimut angle of collector (+180°))
                double tmpAngle = Math.Tan(festerAufstellWinkel.Value) * Math.Cos(currentObstacle.azimut1Absolut - festerAusrichtungsWinkel.Value + Math.PI);
                // The effective horizon is the angle of the collector plane in the obstacle's
                // direction. For example, with a 45° tilt and an obstacle straight behind the
                // collector (cos = 1), the angle is atan(1) = 45°. In the facing direction it is
                // -45°.
                currentObstacle.modifiedObstacleAngle = Math.Atan(tmpAngle);
            }
            else
            {   // need to handle the case that the collector is vertical to the ground 
                // At 90° or more, tan would blow up or change sign, so only the side counts:
                // behind the plane is fully blocked (+90°), and in front is open (-90°).
                if (Math.Cos(currentObstacle.azimut1Absolut - festerAusrichtungsWinkel.Value + Math.PI) > 0)
                {
                    currentObstacle.modifiedObstacleAngle = Math.PI/2;
                }
                else
                {
                    currentObstacle.modifiedObstacleAngle = -Math.PI/2;
                }
            }
        }

        // This is just a administrative class for easier calcualtion
        private class Obstacle
        {
            public double elevation;                    // elevation of the obstacle from north to south 
            public double azimut1Absolut;               // azimut obstacle in respect to a fixed inclination of the roof from 0 to 360 degree
            public double modifiedObstacleAngle;        // modified obstacle casting shadow due to inclination of the collector
            public double influenceOnSkyShading;    // influence on the isotrope radiation: (1 - sin(max(elevation, modified angle)))

            [MethodImpl(MethodImplOptions.NoInlining)]
            public Obstacle()
            {
                //empty
            }

            /// <summary>
            /// The effective shading angle is whichever is larger: the terrain obstacle or the
            /// collector's own plane.
            /// </summary>
            [MethodImpl(MethodImplOptions.NoInlining)]
            public double obstacleMoreThanThisTH() { return Math.Max(elevation, modifiedObstacleAngle); }
        }
    }
}
