/*
 * Rebuilds the economy model's list of priced products from the current system setup in
 * ModelClass.Instance: PV modules, PV inverters, the battery inverters and batteries of each
 * cluster, and a backup generator if there is one. Each new product first takes the cost and
 * lifetime of the matching entry in the model's previous list, then is merged into the new list,
 * so prices already entered survive a rebuild. The old list is replaced only at the end, after
 * every lookup has read it. Battery lifetimes newly computed by the simulation override the stored
 * ones once, and then the recomputation flag is cleared.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Main.EconomyOffGrid;

namespace QuareTix.PV.Main.EconomyOffGrid.Products
{
    class OffGridProductPriceCollector
    {
        public static bool Initialized = true;

        /// <summary>
        /// model.ProdukteMitPreis must be non-null here, because every product is looked up in it
        /// before it is replaced.
        /// </summary>
        public void UpdateProducts(EconomyOffGridModel model)
        {
            List<ProduktMitPreis> products = new List<ProduktMitPreis>();
            ProduktMitPreis moduleProduct;

            foreach (var moduleArea in ModelClass.Instance.PVModule.Modulfelder)
            {
                moduleProduct = new ProduktMitPreis
                {
                    TypeOfProduct = TypeOfProduct.PvModule,
                    ProductName = moduleArea.Modul.Name,
                    InstalledElements = moduleArea.UsedModulAnzahl
                };

                ApplyExistingPrice(model, moduleProduct);

                AddOrMerge(products, moduleProduct);
            }
            ProduktMitPreis inverterProduct;
            // Verschaltungen holds collections of inverter entries, and each inner entry adds its
            // Haeufigkeit as the installed count.
            foreach (var pvSystem in ModelClass.Instance.InverterData.Verschaltungen)
            {
                foreach (var inverter in pvSystem)
                {
                    inverterProduct = new ProduktMitPreis
                    {
                        TypeOfProduct = TypeOfProduct.Solarwechselrichter,
                        ProductName = inverter.Inverter.DbInverter.Name,
                        InstalledElements = inverter.Haeufigkeit
                    };

                    ApplyExistingPrice(model, inverterProduct);

                    AddOrMerge(products, inverterProduct);
                }
            }

            foreach (var clusterItem in ModelClass.Instance.Clusterkonfiguration.Clusters)
            {
                var cluster = clusterItem;
                ProduktMitPreis batteryInverterProduct = new ProduktMitPreis
                {
                    TypeOfProduct = TypeOfProduct.Batteriewechselrichter,
                    ProductName = cluster.BattWechselrichter.Parameter.Name,
                    InstalledElements = cluster.AnzahlWR.Value
                };

                ApplyExistingPrice(model, batteryInverterProduct);
                
                AddOrMerge(products, batteryInverterProduct);
            }

            // clusterIndex pairs each cluster with the ClusterResults entry at the same position,
            // so the code relies on both lists having the same order.
            int clusterIndex = 0;
            foreach (var clusterItem in ModelClass.Instance.Clusterkonfiguration.Clusters)
            {
                var cluster = clusterItem;
                ProduktMitPreis batteryProduct = new ProduktMitPreis
                {
                    TypeOfProduct = TypeOfProduct.Batterie,
                    ProductName = cluster.Batterie.BatterieDBParameter.Name,
                    InstalledElements = cluster.AnzahlBatt.Value
                };

                ApplyExistingPrice(model, batteryProduct);

                // The simulated lifetime replaces the one copied from the old list only while the
                // flag says lifetimes were just recomputed and results exist.
                if (ModelClass.Instance.Result.SimulationResults.LebensDauernBatterieSindNeuBerechnet && ModelClass.Instance.Result.SimulationResults.ClusterResults.Count > 0)
                {
                    batteryProduct.Lebensdauer = ModelClass.Instance.Result.SimulationResults.ClusterResults[clusterIndex].LebensdauerBatterie.YearlyValueSI;
                }
                clusterIndex++;
                AddOrMerge(products, batteryProduct);
            }

            if (ModelClass.Instance.SystemData.HasBackUpGenerator)
            {
                ProduktMitPreis generatorProduct = new ProduktMitPreis
                {
                    TypeOfProduct = TypeOfProduct.Zusatzgenerator,
                    ProductName = ModelClass.Instance.ZusatzgeneratorData.Parameter.Name,
                    InstalledElements = 1
                };
                ApplyExistingPrice(model, generatorProduct);
                
                AddOrMerge(products, generatorProduct);
            }

            // With the flag cleared, later rebuilds keep the battery lifetimes stored in the list
            // instead of applying the simulated values again.
            ModelClass.Instance.Result.SimulationResults.LebensDauernBatterieSindNeuBerechnet = false;

            model.ProdukteMitPreis = products;
        }

        /// <summary>
        /// Merges a product into the list by key; on a match the counts are summed, the higher cost
        /// is kept and, for non-batteries, the shorter lifetime is kept.
        /// </summary>
        private void AddOrMerge(List<ProduktMitPreis> data, ProduktMitPreis produkt)
        {
            ProduktMitPreis existing;

            if (produkt.TypeOfProduct == TypeOfProduct.Batterie)
            {
                // Batteries also match on lifetime, so the same battery with different lifetimes
                // stays in separate rows; for example, 4 batteries at 10 years and 2 at 12 years
                // give two rows.
                if (data.Any(r => r.TypeOfProduct == produkt.TypeOfProduct && r.ProductName == produkt.ProductName && r.Lebensdauer == produkt.Lebensdauer))
                {

                    existing = data.First(r => r.TypeOfProduct == produkt.TypeOfProduct && r.ProductName == produkt.ProductName && r.Lebensdauer == produkt.Lebensdauer);
                    existing.InstalledElements += produkt.InstalledElements;
                    existing.Kosten = Math.Max(existing.Kosten, produkt.Kosten);
                }
                else
                    data.Add(produkt);
            }
            else
            {
                // For other products, the name is enough: module fields using 10 and 14 of the
                // same module give one row with 24 installed.
                if (data.Any(r => r.TypeOfProduct == produkt.TypeOfProduct && r.ProductName == produkt.ProductName))
                {
                    existing = data.First(r => r.TypeOfProduct == produkt.TypeOfProduct && r.ProductName == produkt.ProductName);
                    existing.InstalledElements += produkt.InstalledElements;
                    existing.Kosten = Math.Max(existing.Kosten, produkt.Kosten);
                    existing.Lebensdauer = Math.Min(existing.Lebensdauer, produkt.Lebensdauer);
                }
                else
                {
                    data.Add(produkt);
                }
            }
        }

        /// <summary>
        /// Copies cost and lifetime from the first old entry with the same type and name. Lifetime
        /// is not part of this match, so for batteries split by lifetime the first such row
        /// supplies the values.
        /// </summary>
        private void ApplyExistingPrice(EconomyOffGridModel model, ProduktMitPreis p)
        {
            if (model.ProdukteMitPreis.Any(r => r.TypeOfProduct == p.TypeOfProduct && r.ProductName == p.ProductName))
            {
                p.Kosten = model.ProdukteMitPreis.First(r => r.TypeOfProduct == p.TypeOfProduct && r.ProductName == p.ProductName).Kosten;
                p.Lebensdauer = model.ProdukteMitPreis.First(r => r.TypeOfProduct == p.TypeOfProduct && r.ProductName == p.ProductName).Lebensdauer;
            }
            else
            {
                // A product with no earlier entry starts at zero cost, with a lifetime equal to
                // the whole observation period.
                p.Kosten = 0;
                p.Lebensdauer = model.Betrachtungszeitraum.Value;
            }
        }
    }
}
