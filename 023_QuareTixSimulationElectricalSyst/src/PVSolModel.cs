/*
 * Static helpers that build a module's current-voltage curve from rated values at two points:
 * irradiance 1000 (STC) and a lower irradiance GTL (TL). CalcutateStandardParameters derives the
 * TL point into the shared static fields of ModelParameter and overwrites them on every call. The
 * other helpers are pure functions, and their parameter names match one another's outputs.
 * Two-point blends give U0, I0 and the MPP ratios at a given irradiance, and temperature terms
 * then scale them. The Kv/Mv/Bv and Kn/Mn/Bn constants shape the two exponential curve pieces that
 * GetIvonU evaluates.
 */
using System;
using System.Runtime.CompilerServices;

namespace QuareTix.SimulationElectricalSystems
{
	public class PVSolModel
	{
		[MethodImpl(MethodImplOptions.NoInlining)]
		private static double[] GetCellTypeParameters(int cellId)
		{
			// Ids outside 0..11 fall back to row 3. CalcutateStandardParameters unpacks each row
			// in order as gTL, g0, a starting current multiplier and a fill-factor correction.
			if (cellId > 11 || cellId < 0)
			{
				cellId = 3;
			}
			return (new double[12][]
			{
				new double[4] { 200.0, 0.0001, 1.0, 1.05 },
				new double[4] { 200.0, 0.0001, 1.0, 1.05 },
				new double[4] { 250.0, 5E-08, 1.03, 1.0 },
				new double[4] { 300.0, 0.1, 1.0, 1.05 },
				new double[4] { 200.0, 0.0001, 1.0, 1.05 },
				new double[4] { 300.0, 0.1, 1.0, 1.05 },
				new double[4] { 200.0, 0.0001, 1.0, 1.05 },
				new double[4] { 200.0, 1E-07, 1.04, 1.04 },
				new double[4] { 300.0, 0.1, 1.051, 1.1 },
				new double[4] { 200.0, 1E-07, 1.0, 1.03 },
				new double[4] { 150.0, 2.2E-06, 0.9685, 1.03 },
				new double[4] { 200.0, 0.0001, 1.0, 1.05 }
			})[cellId];
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public static bool CalcutateStandardParameters(double UocSTC, double IscSTC, double UmppSTC, double ImppSTC, int cellId)
		{
			double[] cellParameters = GetCellTypeParameters(cellId);
			double gTL = cellParameters[0];
			double g0 = cellParameters[1];
			double currentMultiplier = cellParameters[2];
			double fillFactorCorrection = cellParameters[3];
			ModelParameter.GTL = gTL;
			double fillFactor = fillFactorCorrection * ImppSTC * UmppSTC / (IscSTC * UocSTC);
			// Open-circuit voltage scales with ln(G/g0), normalised to its value at 1000. E.g. gTL
			// 200, g0 0.0001 and UocSTC 40 give 40·ln(2e6)/ln(1e7) ≈ 36.0.
			ModelParameter.UocTL = UocSTC * Math.Log(gTL / g0) / Math.Log(1000.0 / g0);
			ModelParameter.IscTL = gTL / 1000.0 * IscSTC;
			// Seeding UmppTL above UocTL forces at least one pass of the loop.
			ModelParameter.UmppTL = 1.1 * ModelParameter.UocTL;
			ModelParameter.ImppTL = 0.0;
			// Each pass sets ImppTL from the scaled STC current ratio and UmppTL from the fill
			// factor. While UmppTL stays at or above UocTL, the multiplier is raised to 1.1 times
			// their ratio, which lifts ImppTL and lowers UmppTL. The loop ends when UmppTL drops
			// below UocTL or the multiplier reaches 2. A non-positive IscSTC gives ImppTL and
			// UmppTL of 0, which ends the loop with a true result.
			while (ModelParameter.UmppTL > ModelParameter.UocTL && currentMultiplier < 2.0)
			{
				if (IscSTC > 0.0)
				{
					ModelParameter.ImppTL = currentMultiplier * ImppSTC / IscSTC * ModelParameter.IscTL;
				}
				else
				{
					ModelParameter.ImppTL = 0.0;
				}
				if (ModelParameter.ImppTL > 0.0)
				{
					ModelParameter.UmppTL = fillFactor * ModelParameter.IscTL * ModelParameter.UocTL / ModelParameter.ImppTL;
				}
				else
				{
					ModelParameter.UmppTL = 0.0;
				}
				if (ModelParameter.UmppTL >= ModelParameter.UocTL)
				{
					currentMultiplier = ModelParameter.UmppTL / ModelParameter.UocTL * 1.1;
				}
			}
			// False means no multiplier below 2 brought the MPP voltage below the open-circuit
			// voltage. Either way, the fields keep the values from the last pass.
			if (ModelParameter.UmppTL >= ModelParameter.UocTL)
			{
				return false;
			}
			return true;
		}

		/// <summary>
		/// Slope of the straight line through (GTL, I0TLReal) and (1000, I0STCReal); GetBI0 gives
		/// that line's intercept at zero irradiance.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetMI0(double I0STCReal, double I0TLReal, double GTL)
		{
			return (I0STCReal - I0TLReal) / (1000.0 - GTL);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetBI0(double I0STCReal, double mI0)
		{
			return I0STCReal - mI0 * 1000.0;
		}

		/// <summary>
		/// Slope of the line from the origin to the TL point.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetMI0TL(double I0TLReal, double GTL)
		{
			return I0TLReal / GTL;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetVImppI0STC(double ImppSTCReal, double I0STCReal)
		{
			return ImppSTCReal / I0STCReal;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetVImppI0TL(double ImppTLReal, double I0TLReal)
		{
			return ImppTLReal / I0TLReal;
		}
		/// <summary>
		/// Same two-point line as GetMI0/GetBI0, applied to the Impp/I0 ratio.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetMvImppI0(double vImppI0STC, double vImppI0TL, double GTL)
		{
			return (vImppI0STC - vImppI0TL) / (1000.0 - GTL);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetBvImppI0(double vImppI0STC, double mvImppI0)
		{
			return vImppI0STC - mvImppI0 * 1000.0;
		}

		/// <summary>
		/// Solves for G0 so that U0STC·ln(G/G0)/ln(1000/G0), as used in GetU0, gives U0STC at 1000
		/// and U0TL at GTL.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetG0(double U0STC, double U0TL, double GTL)
		{
			return Math.Exp((U0STC * Math.Log(GTL) - U0TL * Math.Log(1000.0)) / (U0STC - U0TL));
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetFFSTC(double U0STC, double UmppSTC, double I0STCReal, double ImppSTCReal)
		{
			return UmppSTC * ImppSTCReal / (U0STC * I0STCReal);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetFFTL(double U0TL, double UmppTL, double I0TLReal, double ImppTLReal)
		{
			return UmppTL * ImppTLReal / (U0TL * I0TLReal);
		}
		/// <summary>
		/// Returns a, b and c such that GetFF = G/(aG²+bG+c) = 1/(a(G−g1)²/G + 1/ff1), where g1 is
		/// the point with the larger fill factor. The curve passes through ff1 at g1 and ff2 at g2,
		/// because a(g2−g1)²/g2 = 1/ff2 − 1/ff1. When the two fill factors differ by less than
		/// 1e-6, a = c = 0 and b = 1/ffSTC, which gives a constant FF.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double[] GetFFValues(double ffSTC, double ffTL, double GTL)
		{
			double g1 = default(double);
			double ff1 = default(double);
			double ff2 = default(double);
			double g2 = default(double);
			double a = default(double);
			double b = default(double);
			double c = default(double);
			double[] coefficients = new double[3];
			if (Math.Abs(ffSTC - ffTL) < 1E-06)
			{
				a = 0.0;
				b = 1.0 / ffSTC;
				c = 0.0;
			}
			else if (ffSTC > ffTL)
			{
				g1 = 1000.0;
				ff1 = ffSTC;
				g2 = GTL;
				ff2 = ffTL;
				a = g2 * (ff1 - ff2) / ff1 / ff2 / Math.Pow(g1 - g2, 2.0);
				b = (1.0 - 2.0 * a * g1 * ff1) / ff1;
				c = a * g1 * g1;
			}
			else
			{
				g1 = GTL;
				ff1 = ffTL;
				g2 = 1000.0;
				ff2 = ffSTC;
				a = g2 * (ff1 - ff2) / ff1 / ff2 / Math.Pow(g1 - g2, 2.0);
				b = (1.0 - 2.0 * a * g1 * ff1) / ff1;
				c = a * g1 * g1;
			}
			coefficients[0] = a;
			coefficients[1] = b;
			coefficients[2] = c;
			return coefficients;
		}

		/// <summary>
		/// Zeros all four outputs and returns false when irradiation or FF is not positive, or when
		/// the U0 that GetU0 would return is at most 0. The test multiplies through by ln(1000/G0),
		/// which keeps its sign only while G0 is below 1000.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static bool CheckAmAnfang(ref double U0, ref double Umpp, ref double I0, ref double Impp, double U0STC, double irradiation, double G0, double FF, double DU0)
		{
			if (irradiation <= 0.0 || FF <= 0.0 || Math.Log(irradiation / G0) * U0STC <= 0.0 - Math.Log(1000.0 / G0) * DU0)
			{
				U0 = 0.0;
				I0 = 0.0;
				Umpp = 0.0;
				Impp = 0.0;
				return false;
			}
			return true;
		}
		/// <summary>
		/// Temperatures are in kelvin, offset from 298.15 (25 °C); e.g. dU_dT of −0.12 at 318.15
		/// gives DU0 = −2.4.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetDU0(double dU_dT, double modulTemperatur)
		{
			return dU_dT * (modulTemperatur - 298.15);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetDI0(double dI_dT, double modulTemperatur)
		{
			return dI_dT * (modulTemperatur - 298.15);
		}
		/// <summary>
		/// Divides the efficiency change from dEta_dT by the change that the temperature offsets
		/// alone cause in U0·I0. GetUmpp and GetImpp each multiply by its square root, so their
		/// product picks up the whole fEta.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetFEta(double U0STC, double I0STCReal, double DU0, double DI0, double dEta_dT, double modulTemperatur)
		{
			double num = (U0STC + DU0) * (I0STCReal + DI0) / (U0STC * I0STCReal);
			double num2 = 1.0 + dEta_dT * (modulTemperatur - 273.15 - 25.0);
			return num2 / num;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetSqrtFEta(double fEta)
		{
			return Math.Sqrt(fEta);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetFF(double irradiation, double[] FFvalues)
		{
			return irradiation / ((FFvalues[0] * irradiation + FFvalues[1]) * irradiation + FFvalues[2]);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetU0(double U0STC, double G0, double DU0, double irradiation)
		{
			return U0STC * Math.Log(irradiation / G0) / Math.Log(1000.0 / G0) + DU0;
		}
		/// <summary>
		/// Above GTL, I0 follows the STC–TL line. Below GTL it follows a parabola through the
		/// origin that meets the line at GTL with the same value and slope; at GTL, −bI0 + mI0·GTL
		/// + 2bI0 = bI0 + mI0·GTL. The DI0 term is scaled by G/1000 in both branches.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetI0(double mI0, double bI0, double GTL, double DI0, double irradiation)
		{
			if (irradiation > GTL)
			{
				return bI0 + mI0 * irradiation + DI0 * irradiation / 1000.0;
			}
			double num = (0.0 - bI0) / (GTL * GTL);
			double num2 = mI0 + 2.0 * bI0 / GTL;
			return num * irradiation * irradiation + num2 * irradiation + 0.0 + DI0 * irradiation / 1000.0;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetUmpp(double U0, double vUmppU0, double sqrtFEta)
		{
			return U0 * vUmppU0 * sqrtFEta;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetImpp(double I0, double vImppI0, double sqrtFEta)
		{
			return I0 * vImppI0 * sqrtFEta;
		}
		/// <summary>
		/// The ratio is linear in irradiance. Below GTL, an intercept outside 0..1 is replaced by a
		/// line from 0 (or from 1) at zero irradiance to the TL ratio at GTL, which keeps the ratio
		/// between those bounds.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetVImppI0(double bvImppI0, double mvImppI0, double GTL, double irradiation, double I0TLReal, double ImppTLReal, double sqrtFEta)
		{
			double num = bvImppI0 + mvImppI0 * irradiation;
			if (irradiation < GTL)
			{
				if (bvImppI0 <= 0.0)
				{
					num = ImppTLReal / I0TLReal * irradiation / GTL;
				}
				if (bvImppI0 >= 1.0)
				{
					num = 1.0 - (1.0 - ImppTLReal / I0TLReal) * irradiation / GTL;
				}
			}
			return num * sqrtFEta;
		}
		/// <summary>
		/// Since FF = (Umpp·Impp)/(U0·I0), dividing FF by the current ratio gives the voltage
		/// ratio.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetVUmppU0(double FF, double vImppI0, double sqrtFEta)
		{
			return FF / vImppI0 * sqrtFEta;
		}
		/// <summary>
		/// Caps each ratio at 0.99 by moving the excess onto the other ratio; e.g. vUmppU0 1.05 and
		/// vImppI0 0.8 become 0.99 and 0.8316. The last step caps vImppI0·sqrtFEta, because GetImpp
		/// multiplies by sqrtFEta.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static void AdjustVImppI0VUmppU0(ref double vImppI0, ref double vUmppU0, double sqrtFEta)
		{
			if (vUmppU0 >= 1.0)
			{
				vImppI0 = vImppI0 * vUmppU0 * 0.99;
				vUmppU0 = 0.99;
			}
			if (vImppI0 >= 1.0)
			{
				vUmppU0 = vUmppU0 * vImppI0 * 0.99;
				vImppI0 = 0.99;
			}
			if (vImppI0 * sqrtFEta >= 1.0)
			{
				vUmppU0 = vUmppU0 * vImppI0 * 0.99 / sqrtFEta;
				vImppI0 = 0.99 / sqrtFEta;
			}
		}

		/// <summary>
		/// Zeros the whole characteristic when U0 or I0 is not positive, or when the MPP current or
		/// voltage is at most half of I0 or U0.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static void CheckKennlinieZumSchluss(ref double U0, ref double Umpp, ref double I0, ref double Impp)
		{
			if (U0 <= 0.0 || I0 <= 0.0 || Impp <= I0 / 2.0 || Umpp <= U0 / 2.0)
			{
				I0 = 0.0;
				U0 = 0.0;
				Impp = 0.0;
				Umpp = 0.0;
			}
		}

		/// <summary>
		/// Piecewise-linear inverse lookup: yTable falls as xTable rises, so x is interpolated
		/// between the bracketing pairs. A y within 1e-6 of 1 gives 0, y of 10 or more gives −10, y
		/// between yTable[0] and 10 gives −y, and y below yTable[15] gives 10. E.g. y = 2.0 stops
		/// at index 3 with fraction (2−2.3130)/(1.9308−2.3130) ≈ 0.819, so x ≈ −2 + 0.819·0.5 ≈
		/// −1.59.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double Invers(double y)
		{
			double[] yTable = new double[16]
			{
				5.03391827, 4.07462944, 3.15718709, 2.31303529, 1.93082538, 1.58197671, 1.27074704, 1.0, 0.77074704, 0.58197671,
				0.43082538, 0.31303529, 0.15718709, 0.07462944, 0.03391827, 0.00045402
			};
			double[] xTable = new double[16]
			{
				-5.0, -4.0, -3.0, -2.0, -1.5, -1.0, -0.5, 0.0, 0.5, 1.0,
				1.5, 2.0, 3.0, 4.0, 5.0, 10.0
			};
			double x = 0.0;
			if (Math.Abs(y - 1.0) < 1E-06)
			{
				x = 0.0;
			}
			else if (y > 1.0)
			{
				if (y >= 10.0)
				{
					x = -10.0;
				}
				else if (y >= yTable[0])
				{
					x = 0.0 - y;
				}
				else
				{
					int index = 0;
					while (y < yTable[index + 1])
					{
						index++;
					}
					double fraction = (y - yTable[index]) / (yTable[index + 1] - yTable[index]);
					x = xTable[index] + fraction * (xTable[index + 1] - xTable[index]);
				}
			}
			else if (y < yTable[15])
			{
				x = xTable[15];
			}
			else
			{
				// Values below 1 start the search at index 6, because yTable[7] is 1.
				int index = 6;
				while (y < yTable[index + 1])
				{
					index++;
				}
				double fraction = (y - yTable[index]) / (yTable[index + 1] - yTable[index]);
				x = xTable[index] + fraction * (xTable[index + 1] - xTable[index]);
			}
			return x;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetExpKvUmpp(double kv, double Umpp)
		{
			return Math.Exp(kv * Umpp);
		}
		/// <summary>
		/// Slope of the linear term that GetIBelowMpp and GetIAboveMpp both apply on either side of
		/// the MPP.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetRho(double I0, double Impp, double Umpp)
		{
			return (I0 - Impp) / 2.0 / Umpp;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetKv(double I0, double Impp, double Umpp, double irm)
		{
			return 0.0 - Invers((Impp + irm) / (I0 - (Impp + irm))) / Umpp;
		}
		/// <summary>
		/// Mv and Bv make bv + mv·exp(kv·u) equal I0 at u = 0 and Impp + irm at u = Umpp, with
		/// ExpKvUmpp = exp(kv·Umpp) from GetExpKvUmpp. GetIBelowMpp then subtracts rho·u.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetMv(double I0, double Impp, double ExpKvUmpp, double irm)
		{
			return (Impp + irm - I0) / (ExpKvUmpp - 1.0);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetBv(double I0, double Impp, double ExpKvUmpp, double irm)
		{
			return (I0 * ExpKvUmpp - (Impp + irm)) / (ExpKvUmpp - 1.0);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetKn(double U0, double Umpp)
		{
			return Invers(U0 / Umpp - 1.0) / (U0 - Umpp);
		}
		/// <summary>
		/// Mn and Bn make bn + mn·exp(kn·u) equal 0 at u = U0 and Impp − ird at u = Umpp.
		/// GetIAboveMpp adds rho·(U0 − u), which is also 0 at U0.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetMn(double U0, double Umpp, double Impp, double ird, double kn)
		{
			return (0.0 - (Impp - ird)) / (Math.Exp(kn * U0) - Math.Exp(kn * Umpp));
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetBn(double U0, double Umpp, double Impp, double ird, double kn)
		{
			return (Impp - ird) / (1.0 - Math.Exp(kn * (Umpp - U0)));
		}
		/// <summary>
		/// Outside 0..U0 the current is 0; Umpp is the switch point between the two exponential
		/// pieces.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetIvonU(double bv, double mv, double kv, double bn, double mn, double kn, double rho, double U0, double Umpp, double u)
		{
			if (u < 0.0 || u > U0)
			{
				return 0.0;
			}
			if (u < Umpp)
			{
				return GetIBelowMpp(bv, mv, kv, rho, u);
			}
			return GetIAboveMpp(bn, mn, kn, rho, U0, u);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		private static double GetIBelowMpp(double bv, double mv, double kv, double rho, double u)
		{
			return bv + mv * Math.Exp(u * kv) - rho * u;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		private static double GetIAboveMpp(double bn, double mn, double kn, double rho, double U0, double u)
		{
			return bn + mn * Math.Exp(u * kn) - rho * u + rho * U0;
		}

		/// <summary>
		/// Voltage from current: ut·ln((iph − i + i0)/i0) minus the drop i·rpv. At i = 0 this is
		/// ut·ln((iph + i0)/i0).
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double GetUvonI(double ut, double iph, double i0, double rpv, double i)
		{
			return ut * Math.Log((iph - i + i0) / i0) - i * rpv;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public PVSolModel()
		{
		}

		/// <summary>
		/// The static fields are shared by every caller and hold the TL point from the latest
		/// CalcutateStandardParameters call; instances carry no state.
		/// </summary>
		public class ModelParameter
		{
			public static double UocTL;

			public static double IscTL;

			public static double UmppTL;

			public static double ImppTL;

			public static double GTL;

			[MethodImpl(MethodImplOptions.NoInlining)]
			public ModelParameter()
			{
			}
		}
	}
}
