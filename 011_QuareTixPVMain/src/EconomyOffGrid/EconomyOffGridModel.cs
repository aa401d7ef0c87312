/*
 * Computes off-grid economic figures from user cost inputs and a list of priced products. The
 * constructor seeds each input from ValueForGUIFactory by its GUI id and starts with an empty
 * product list for callers to fill. Gesamtkosten adds each product's lifetime cost to the fixed
 * labor, cable and other costs. SpezKosten walks the years of the period, summing product
 * replacement costs from CostsInYear and escalated fuel costs, discounting them and dividing by
 * total consumption. Both recompute on every get and return 0 if any step throws.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Common;
using QuareTix.PV.Main.Simulation;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.EconomyOffGrid
{
    public class EconomyOffGridModel
    {
        public EconomyOffGridModel()
        {
            Kapitalzins = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.KapitalzinsOffGrid);
            Preissteigerung = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.PreissteigerungOffGrid);
            Arbeitskosten = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.ArbeitskostenOffGrid);
            Brennstoffkosten = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.BrennstoffkostenOffGrid);
            Betrachtungszeitraum = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.BetrachtungszeitraumOffGrid);
            Kabelkosten = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.KabelkostenOffGrid);
            SonstigeKosten = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SonstigeKostenOffGrid);
            // The list starts empty, so the product sums stay 0 until products are added.
            ProdukteMitPreis = new List<ProduktMitPreis>();
            IsEconomyExtended = false;
        }

        /// <summary>
        /// Ist die Wirtschaftlichkeitsanalyse Komplett?
        /// </summary>
        public bool IsEconomyExtended { get; set; }

        /// <summary>
        /// Die Alte Konstante Alterungsrate der Autonomenstromversorgung.
        /// </summary>
        public double AlteLebensdauer { get; set; }

        public ValueForGui<double> Arbeitskosten { get; set; }

        public ValueForGui<int> Betrachtungszeitraum { get; set; }

        public ValueForGui<double> Brennstoffkosten { get; set; }

        /// <summary>
        /// Gesamtkosten
        /// </summary>
        public double Gesamtkosten
        {
            get
            {
                try
                {
                    // Each product adds Kosten times its number of lifetimes, while labor, other
                    // and cable costs are counted once; nothing is discounted here.
                    return ProdukteMitPreis.Sum(a => a.KostenLebensdauer(Betrachtungszeitraum.Value)) +
                            Arbeitskosten.Value + SonstigeKosten.Value + Kabelkosten.Value;
                }
                catch (Exception)
                {
                    // Exceptin wenn Produkte mit Preisen noch nicht berechnet wurden
                    return 0.0;
                }
            }
        }

        /// <summary>
        /// Jahresbrennstoffkosten
        /// </summary>
        public double JahresBrennstoffkosten
        {
            get
            {
                // Multiplies fuel consumption from the ModelClass.Instance simulation results, in
                // the current unit system, by the fuel price. Unlike the other totals this has no
                // catch of its own, so a failure reaches the caller; SpezKosten catches it.
                return (ModelClass.Instance.Result.SimulationResults.ResultsOffGrid.Brennstoffverbrauch.ValueInCurrentUnitSystemAsDouble(
                        Unit2DecPurpose.LargeNumbersDisplay) * Brennstoffkosten.Value).Round(2);
            }
        }

        public ValueForGui<double> Kabelkosten { get;set;}

        public ValueForGui<double> Kapitalzins { get; set; }

        public ValueForGui<double> Preissteigerung { get; set; }

        public List<ProduktMitPreis> ProdukteMitPreis { get; set; }

        public ValueForGui<double> SonstigeKosten { get; set; }

        /// <summary>
        /// Spezifische Kosten
        /// </summary>
        public double SpezKosten
        {
            get
            {

                try
                {
                    int jahre = Betrachtungszeitraum.Value;
                    // SpezKosten = ∑(Investkosten + Brennstoffkosten(x) * ((1 + b * 0.01) ^ x))/ (1 + i * 0.01)^x    /(Jahresstrombedarf in kWh/m² *10(20,30..))
                    double gesamtkosten = Arbeitskosten.Value + SonstigeKosten.Value + Kabelkosten.Value;
                    double kostenProJahr;
                    // Years run from 0 to jahre-1. At i = 0 both powers are 1, so the installation
                    // costs from CostsInYear(0) and the base fuel cost enter undiscounted.
                    for (int i = 0; i < jahre; i++)
                    {
                        kostenProJahr = ProdukteMitPreis.Sum(item => item.CostsInYear(i, jahre));
                        // Fuel cost grows by Preissteigerung percent per year, e.g. 1000 at 2 %
                        // becomes 1000 · 1.02^3 ≈ 1061.21 in year 3.
                        kostenProJahr += JahresBrennstoffkosten*(Math.Pow(1.0 + Preissteigerung.Value/100.0, i));
                        // Each year is discounted by the capital rate, e.g. 5 % at i = 2 gives the
                        // factor 1/1.1025 ≈ 0.907.
                        gesamtkosten += kostenProJahr*(1.0/Math.Pow(1.0 + Kapitalzins.Value/100.0, i));
                    }
                    var stromverbrauch = ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.VerbrauchGeregelt;
                    // Annual consumption times the number of years is the divisor, so the result
                    // is cost per consumed unit over the whole period.
                    double jahresstromdarf = stromverbrauch.ValueInCurrentUnitSystemAsDouble(default(Unit2DecPurpose)) * jahre;
                    return (gesamtkosten / jahresstromdarf).Round(2);
                }
                catch (Exception)
                {
                    // Exceptin wenn Produkte mit Preisen noch nicht berechnet wurden
                    return 0.0;
                }
            }
        }
    }

    public class ProduktMitPreis
    {
        public ProduktMitPreis()
        {

        }

        public ProduktMitPreis(TypeOfProduct komponente, string typ, double kosten, double lebensdauer)
        {
            TypeOfProduct = komponente;
            ProductName = typ;
            Kosten = kosten;
            Lebensdauer = lebensdauer;
        }

        public ProduktMitPreis(TypeOfProduct komponente, string typ, double kosten, double lebensdauer, int installedElements)
        {
            TypeOfProduct = komponente;
            ProductName = typ;
            Kosten = kosten;
            Lebensdauer = lebensdauer;
            InstalledElements = installedElements;
        }

        /// <summary>
        /// Gesamtkosten dieses Produktepreises (alle installierten Teile)
        /// </summary>
        public double Installationskosten
        {
            get
            {
                // Stays 0 for products made with the four-argument constructor, because that
                // constructor leaves InstalledElements at 0.
                return InstalledElements*Kosten;
            }
        }

        public int InstalledElements { get; set; }

        public double Kosten { get; set; }

        /// <summary>
        /// Konstante Klasse Lebensdauer.
        /// </summary>
        public double Lebensdauer { get; set; }

        public string ProductName { get; set; }

        public TypeOfProduct TypeOfProduct { get; set; }

        /// <summary>
        /// Anzahl der Lebensdauern im Betrachtungszeitraum
        /// </summary>
        /// <param name="betrachtungszeitraum"></param>
        /// <returns></returns>
        public int AnzahlLebensdauer(int betrachtungszeitraum)
        {
            // A zero or negative lifetime counts as no lifetimes, which also keeps the division
            // below from dividing by zero.
            if (Lebensdauer <= 0.0)
            {
                return 0;
            }
            // Each installed element is bought once per started lifetime, e.g. period 20,
            // Lebensdauer 8 and 2 elements give 2 · ceil(2.5) = 6.
            return Convert.ToInt32(InstalledElements * Math.Ceiling(betrachtungszeitraum / Lebensdauer));
        }

        /// <summary>
        /// Returns the purchase cost of all elements in year 0 and again in each year in which a
        /// lifetime ends, otherwise 0; replacements that would fall after the period are not
        /// charged.
        /// </summary>
        public double CostsInYear(int year, int betrachtungszeitraum)
        {
            if (year == 0)
            {
                return Installationskosten;
            }
            if (Lebensdauer <= 0.0)
            {
                return 0.0;
            }
            double lebensdauerSum = Lebensdauer;
            // A replacement is due when year lies in [k·Lebensdauer, k·Lebensdauer + 1). With
            // Lebensdauer 8 and period 20, years 8 and 16 match, while year 17 steps on to 24,
            // which exceeds 20, and returns 0. With Lebensdauer 7.5, year 8 matches because 8 -
            // 7.5 = 0.5.
            while (lebensdauerSum <= year)
            {
                if (year - lebensdauerSum < 1 && year - lebensdauerSum >= 0)
                {
                    return Installationskosten;
                }
                lebensdauerSum += Lebensdauer;
                if(lebensdauerSum > betrachtungszeitraum)
                {
                    return 0.0;
                }
            }
            return 0;
        }

        /// <summary>
        /// Kostenumlage der Lebensdauer.
        /// </summary>
        /// <param name="betrachtungszeitraum"></param>
        /// <returns></returns>
        public double KostenLebensdauer(int betrachtungszeitraum)
        {
            // Undiscounted total for this product over the period, e.g. a count of 6 at Kosten 500
            // gives 3000.
            return Kosten*AnzahlLebensdauer(betrachtungszeitraum);
        }
    }
}
