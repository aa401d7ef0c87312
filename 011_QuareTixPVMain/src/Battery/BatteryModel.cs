/*
 * Wraps a battery type record and derives two things from it: a spline fitted through its
 * capacity-current curve, and the total voltage of the cells in series. The constructor builds the
 * spline, and SetCapacityCurrentCurve rebuilds it whenever the curve is replaced, so the spline
 * and the stored curve stay in step. C10 and C100 read the spline at fixed points.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.Battery;
using QuareTix.PV.Main.Units;
using System;
using QuareTix.Common.UnitConversion;
using QuareTix.Common;
using QuareTix.Simulation.MathHelpers;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.Battery
{
    public class BatteryModel
    {
        private BatterieDb2Calc _batteryType;
        public QuareTix.Simulation.MathHelpers.Spline CapacitySpline;

        public double C10
        {
            // Evaluates the spline at x = 10, where x is the first value (Value1) of each curve
            // point.
            get { return CapacitySpline.GetY(10); }
        }
        public double C100
        {
            get { return CapacitySpline.GetY(100); }
        }

        public BatterieDb2Calc BatteryType
        {
            get { return _batteryType; }
        }

        public BatteryModel(QuareTix.PV.ViewModels.BatterieDb2Calc batteryType)
        {
            _batteryType = batteryType;
            CapacitySpline = InitialiseCapacitySpline(_batteryType.CapacityCurrentCurve1);
        }

        public QuareTix.Simulation.MathHelpers.Spline InitialiseCapacitySpline(List<QuareTix.PV.ViewModels.TupelViewModel<double,double>> capacityCurrentCurve)
        {
            // An empty curve gives no spline, so CapacitySpline is null in that case.
            if (capacityCurrentCurve.Count == 0)
                return null;

            double[] x = new double[capacityCurrentCurve.Count];
            double[] y = new double[capacityCurrentCurve.Count];

            for (int i = 0; i < x.Count(); i++)
            {
                var point = capacityCurrentCurve.ElementAt(i);
                // Value1 of each point becomes the spline's x and Value2 its y, kept in list
                // order.
                x[i] = point.Value1;
                y[i] = point.Value2;
            }

            return new Spline(x, y);
        }

        public void SetCapacityCurrentCurve(List<QuareTix.PV.ViewModels.TupelViewModel<double, double>> CapacityCurrentCurve)
        {
            // The new curve is also written back into the shared battery type object, so later
            // readers of BatteryType see the same curve the spline was built from.
            _batteryType.CapacityCurrentCurve1 = CapacityCurrentCurve;
            CapacitySpline = this.InitialiseCapacitySpline(_batteryType.CapacityCurrentCurve1);
        }

        public double BatteryVoltage
        {
            // Example: a rated voltage of 2 per cell with 6 cells in series gives 12.
            get { return _batteryType.RatedVoltage * _batteryType.NumberOfCellsSerie;}
        }

        public string BatteryVoltageText
        {
            // Formatted as a voltage with zero decimal places.
            get { return BatteryVoltage.ToUserValueAndUnitWithDecimalPlaces(0, QuareTix.Common.UnitConversion.Quantity.Spannung); }
        }
    }
}
