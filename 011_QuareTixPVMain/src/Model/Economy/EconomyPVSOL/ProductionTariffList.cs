/*
 * Keeps the production tariff models, starting with one default model. It can stamp one
 * start-of-use date on every model and check whether any model's consumption tariff is an expense.
 */
namespace QuareTix.PV.Main.Model.Economy.EconomyPVSOL
{
    using System;
    using System.Collections.Generic;
    using QuareTix.PV.Main.EconomyPVSOL;

    public class ProductionTariffList
    {
        public ProductionTariffList()
        {
            ProductionTariffModels = new List<ProductionTariffModel>() { new ProductionTariffModel() };
            NeedToSelectTariff = false;
        }

        public List<ProductionTariffModel> ProductionTariffModels { get; set; }
        public Boolean NeedToSelectTariff { get; set; }

        /// <summary>
        /// With the flag false the list stays unchanged; otherwise every model gets the same date.
        /// </summary>
        public void UpdateTariffGueltigkeit(Boolean setTariffGueltigkeitAsInbetriebnahmedatum, DateTime date)
        {
            if (setTariffGueltigkeitAsInbetriebnahmedatum)
            {
                foreach (var ptm in ProductionTariffModels)
                {
                    ptm.InUseFrom = date;
                }
            }
        }

        /// <summary>
        /// Returns true at the first expense found; an empty list gives false.
        /// </summary>
        public bool HasIsExpense()
        {
            foreach (var ptm in ProductionTariffModels)
            {
                if (ptm.ConsumptionTariff.IsExpense)
                {
                    return true;
                }
            }
            return false;
        }
    }
}
