/*
 * Builds a product filter that, when active, admits only battery products whose string voltage
 * fits the battery system voltage a whole number of times. Non-battery products, and every product
 * when the filter is inactive, pass.
 */
using System.Windows.Forms;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Contracts;
using QuareTix.Common;
using System;

namespace QuareTix.PV.Main.Battery
{
    public class BatterySystemControler
    {
        public Func<IProduct, bool> GetBatterieFilter(bool IsActive, BatterySystemModel batterySystem)
        {
            Func<IProduct,bool> filter=delegate(IProduct p)
            {
                if (!IsActive) { 
                    return true; 
                }

                if (! (p is Products_PVBattery)) {
                    return true;
                }

                var g = p as Products_PVBattery; 
                return checkProductAndBatteriesystem3(g, batterySystem);
            }
            ;
            return filter;
        }

        private bool checkProductAndBatteriesystem3(Products_PVBattery g, BatterySystemModel batterySystem)
        {
            // Divides the system voltage by the product's string voltage, which is rated cell
            // voltage times cells in series.
            var result = batterySystem.BatteryVoltage.Value / (g.RatedVoltage.ToDouble() * g.NumberOfCellsSerie.ToDouble());
            // Floor equals ceiling only for a whole ratio: 48 / (2 × 12) = 2 passes, while 48 / (2
            // × 18) ≈ 1.33 fails.
            return (int)Math.Floor(result) == (int)Math.Ceiling(result);
        }
    }
}
