/*
 * Orders two grid cells by their text read as invariant-culture numbers, falling back to
 * case-insensitive text order when either text does not convert.
 */
using System;
using System.Collections;
using System.Globalization;

namespace QuareTix.MeteoSynModul
{
    internal class DoubleComparer : IComparer
    {
        
        #region IComparer Members

        public int Compare(object x, object y)
        {
            var ux = (Infragistics.Win.UltraWinGrid.UltraGridCell)x;
            var uy = (Infragistics.Win.UltraWinGrid.UltraGridCell)y;
            
            string tx = ux.Text;
            string ty = uy.Text;
            try
            {

                // Numeric order puts "9" before "10", which text order reverses. A NaN difference
                // makes Math.Sign throw and also lands in the text fallback.
                var difference  = Convert.ToDouble(tx, CultureInfo.InvariantCulture) - Convert.ToDouble(ty, CultureInfo.InvariantCulture);
               return  Math.Sign(difference) ;
               
            }
            catch (Exception)
            {
                return String.Compare(tx, ty, true);
            }
        }

        #endregion
    }
}
