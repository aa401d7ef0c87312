/*
 * Static formulas for the Sandia photovoltaic model. They cover angle conversion, air mass,
 * incidence angle, effective irradiance, module temperature and the current and voltage points of
 * the characteristic curve. Temperature corrections are linear in the difference from T_STC, so
 * inputs to those methods are in Kelvin. GetBackTemperature returns Celsius, and GetThermalVoltage
 * takes Celsius. The coefficient lookups cover module types 0 and 1 with constructions 0 and 1;
 * any other pair returns 0.
 */
using System;

namespace QuareTix.SimulationElectricalSystems
{
    public class SandiaModel
    {
        // Referenztemperatur (STC) in Kelvin
        const double T_STC = 298.15;

        /// <summary>
        /// Scales STC short-circuit current by irradiance relative to 1000 and by a linear
        /// temperature factor. For example, 8·1·800/1000·(1+0.0005·10) = 6.432.
        /// </summary>
        public static double GetIsc(double iscSTC, double f1, double irradiation, double alphaIsc, double temperature)
        {
            return iscSTC * f1 * irradiation / 1000 * (1 + alphaIsc * (temperature - T_STC));
        }

        public static double GetIsc(double iscSTC, double f1, double irradiationHor, double f2, double fd, double irradiationDiff, double alphaIsc, double temperature)
        {
            // Effective irradiance: the beam part weighted by the angle-of-incidence polynomial
            // f2, plus the diffuse part weighted by fd.
            double wirksameStrahlung = irradiationHor * f2 + fd * irradiationDiff;
            return iscSTC * f1 * wirksameStrahlung / 1000 * (1 + alphaIsc * (temperature - T_STC));
        }

        public static double GetEgHor(double irradiationDNI, double thetaDEG)
        {
            double theta = GetAngleRAD(thetaDEG);
            return irradiationDNI * Math.Cos(theta);
        }

        public static double GetAngleRAD(double angleDEG)
        {
            return angleDEG * Math.PI / 180;
        }

        public static double GetAngleDEG(double angleRAD)
        {
            return angleRAD / Math.PI * 180;
        }

        /// <summary>
        /// DeltaT applies in full at 1000 irradiance and proportionally below that.
        /// </summary>
        public static double GetModuleTemperature(double backTemperature, double irradiation, double deltaT)
        {
            return backTemperature + irradiation / 1000 * deltaT;
        }

        public static double GetBackTemperature(double irradiation, double a, double b, double vWind, double Temperature)
        {
            // Ambient temperature enters in Kelvin and is shifted to Celsius, so the result is in
            // Celsius. Since a and b are negative, more wind lowers the irradiance-driven rise.
            return irradiation * Math.Exp(a + b * vWind) + (Temperature - 273.15);
        }

        public static double GetA(int idModuleType, int idConstructionType)
        {
            // Unknown ids fall through and keep 0.
            double result = 0;
            if (idModuleType == 0)
            {
                if (idConstructionType == 0) result = -2.98;
                if (idConstructionType == 1) result = -3.47;
            }
            if (idModuleType == 1)
            {
                if (idConstructionType == 0) result = -2.81;
                if (idConstructionType == 1) result = -3.56;
            }
            return result;
        }

        public static double GetB(int idModuleType, int idConstructionType)
        {
            double result = 0;
            if (idModuleType == 0)
            {
                if (idConstructionType == 0) result = -0.0471;
                if (idConstructionType == 1) result = -0.0594;
            }
            if (idModuleType == 1)
            {
                if (idConstructionType == 0) result = -0.0455;
                if (idConstructionType == 1) result = -0.075;
            }
            return result;
        }

        public static double GetDeltaT(int idModuleType, int idConstructionType)
        {
            double result = 0;
            if (idModuleType == 0)
            {
                if (idConstructionType == 0) result = 3;
                if (idConstructionType == 1) result = 1;
            }
            if (idModuleType == 1)
            {
                if (idConstructionType == 0) result = 3;
                if (idConstructionType == 1) result = 0;
            }
            return result;
        }

        /// <summary>
        /// Quartic polynomial in absolute air mass, evaluated from precomputed powers.
        /// </summary>
        public static double GetF1(double amA, double a0, double a1, double a2, double a3, double a4)
        {
            double am2 = amA * amA;
            double am3 = am2 * amA;
            double am4 = am3 * amA;
            return a0 + a1 * amA + a2 * am2 + a3 * am3 + a4 * am4;
        }

        /// <summary>
        /// Fifth-order polynomial in the incidence angle, in whatever unit the caller passes.
        /// </summary>
        public static double GetF2(double theta, double b0, double b1, double b2, double b3, double b4, double b5)
        {
            double theta2 = theta * theta;
            double theta3 = theta2 * theta;
            double theta4 = theta3 * theta;
            double theta5 = theta4 * theta;
            return b0 + b1 * theta + b2 * theta2 + b3 * theta3 + b4 * theta4 + b5 * theta5;
        }

        public static double GetP2P0(double height)
        {
            // Pressure ratio falls exponentially with height: for example, 1000 gives e^−0.1187 ≈
            // 0.888.
            return Math.Exp(-0.0001187 * height);
        }

        public static double GetAMa(double p2p0, double am)
        {
            return p2p0 * am;
        }

        public static double GetAM(double gammaSDEG)
        {
            double gammaS = GetAngleRAD(gammaSDEG);
            // The angle must stay below 96.08, or Math.Pow of a negative base gives NaN. At 0 the
            // result is ≈ 0.9997, and at 60 it is ≈ 1.994.
            return 1 / (Math.Cos(gammaS) + 0.5057 * Math.Pow(96.08 - gammaSDEG, -1.634));
        }

        public static double GetTheta(double alphaMDEG, double gammaMDEG, double alphaSDEG, double gammaSDEG)
        {
            double alphaM = GetAngleRAD(alphaMDEG);
            double gammaM = GetAngleRAD(gammaMDEG);
            double alphaS = GetAngleRAD(alphaSDEG);
            double gammaS = GetAngleRAD(gammaSDEG);
            // Cosine of the angle between the module normal and the sun direction, where gamma is
            // the angle from vertical and alpha is the azimuth.
            double cosTheta = Math.Cos(gammaM) * Math.Cos(gammaS) + Math.Sin(gammaM) * Math.Sin(gammaS) * Math.Cos(alphaS - alphaM);
            return GetAngleDEG(Math.Acos(cosTheta));
        }

        public static double GetImpp(double imppSTC, double c0, double eE, double c1, double alphaImpp, double temperature)
        {
            // Quadratic in effective irradiance Ee, with a temperature correction by alphaImpp.
            return imppSTC * (c0 * eE + c1 * eE * eE) * (1 + alphaImpp * (temperature - T_STC));
        }

        public static double GetEe(double isc, double iscSTC, double alphaIsc, double temperature)
        {
            // Inverts the temperature-corrected Isc to recover the effective irradiance ratio: Ee
            // = 1 means STC conditions.
            return isc / (iscSTC * (1 + alphaIsc * (temperature - T_STC)));
        }

        public static double GetUmpp(double umppSTC, double c2, double c3, double nS, double ut, double temperature, double eE, double betaUmpp)
        {
            // Ee must be positive for the logarithm. At Ee = 1 both logarithmic terms vanish and
            // only the temperature shift remains.
            double lnEe = Math.Log(eE);
            return umppSTC + c2 * nS * ut * lnEe + c3 * nS * ut * ut * lnEe * lnEe + betaUmpp * (temperature - T_STC);
        }

        public static double GetBetaUmpp(double betaUmppSTC, double mBetaUmpp, double eE)
        {
            // Voltage temperature coefficient varies linearly with irradiance and equals its STC
            // value at Ee = 1.
            return betaUmppSTC + mBetaUmpp * (1 - eE);
        }

        public static double GetUoc(double uocSTC, double nS, double ut, double temperature, double eE, double betaUoc)
        {
            return uocSTC + nS * ut * Math.Log(eE) + betaUoc * (temperature - T_STC);
        }

        public static double GetBetaUoc(double betaUocSTC, double mBetaUoc, double eE)
        {
            return betaUocSTC + mBetaUoc * (1 - eE);
        }

        public static double GetIx(double ixSTC, double eE, double c4, double c5, double alphaIsc, double temperature)
        {
            // Same form as GetImpp, using c4/c5 and alphaIsc.
            return ixSTC * (c4 * eE + c5 * eE * eE) * (1 + alphaIsc * (temperature - T_STC));
        }

        public static double GetIxx(double ixxSTC, double eE, double c6, double c7, double alphaImpp, double temperature)
        {
            return ixxSTC * (c6 * eE + c7 * eE * eE) * (1 + alphaImpp * (temperature - T_STC));
        }

        public static double GetThermalVoltage(double temperature, double diodeFactor)
        {
            // Boltzmann-Konstante und Elementarladung
            return diodeFactor * 1.3806488e-23 * (temperature + 273.15) / 1.602176565e-19;
        }
    }
}
