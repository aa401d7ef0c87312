/*
 * Loads one battery-system product by ID through the inherited context, eagerly including its
 * company, batteries and product type.
 */
using AutoMapper;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using System;
using System.Linq;
using QuareTix.PV.DB;
using System.Linq.Expressions;

namespace QuareTix.PV.Calculation
{
    public class BatterySystemService : ProductService
    {
        public BatterySystemService()
        {
        }

        public Products_PVBatterieSystem GetBatterySystemFromId(Guid id)
        {
            // OfType filters out other product subtypes first; the method returns null when no
            // battery system has this ID.
            var result = Context.Products.OfType<Products_PVBatterieSystem>()
                        .Include(a => a.Company)
                        .Include(a => a.Products_PVBatteries)
                        .Include(a => a.ProductType)
                        .FirstOrDefault(p=>p.ID.Equals(id));

            return result;
        }
    }
}
