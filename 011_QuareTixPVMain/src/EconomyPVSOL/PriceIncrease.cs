/*
 * Builds one compounded price factor per month for the whole duration.
 */
namespace QuareTix.PV.Main.EconomyPVSOL
{
    using System;
    using System.Collections.Generic;

    public class PriceIncrease
    {
        public List<double> Monthly { get; private set; }

        public PriceIncrease(int startingMonth, int duration, double increase)
        {
            Monthly = new List<double>(duration);
            var year = 0;
            for (var monthCounter = 0; monthCounter < duration; monthCounter++)
            {
                // Example with startingMonth 10 and increase 0.02: months 0–2 keep year 0 (factor
                // 1); month 3 gives ceil(1/12)=1 (factor 1.02); month 15 gives ceil(13/12)=2
                // (factor 1.0404).
                if (monthCounter > 12 - startingMonth) 
                    year = (int)Math.Ceiling((monthCounter - (12 - startingMonth)) / 12.0);
                Monthly.Add(Math.Round(Math.Pow(1 + increase, year), 6));
            }
        }
    }
}
