/*
 * Convert angles between degrees and radians.
 */
namespace QuareTix.PV.Main.Visual3D
{
    using System;
    using System.Runtime.CompilerServices;

    public static class MathHelpMeth
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static double DegToRad(double degValue)
        {
            // Multiplies by π/180, so 180 gives π; in the other direction, RadToDeg(π/2) gives 90.
            return (degValue * (Math.PI / 180.0));
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static double RadToDeg(double radValue)
        {
            return (radValue * (180.0 / Math.PI));
        }
    }
}
