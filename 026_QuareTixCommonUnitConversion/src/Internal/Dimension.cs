using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace QuareTix.Common.UnitConversion.Internal
{
    /// <summary>
    /// Holds the exponents over the seven base dimensions in the index order given below; for
    /// example, speed would be 1 for Laenge and -1 for Zeit, with all others 0.
    /// </summary>
    public class Dimension
    {
        #region Indizes

        /// <summary>
        /// Anzahl der Dimensionsfaktoren im Array
        /// </summary>
        public const int DimensionCount = 7;
        /// <summary>
        /// Index für Längendimension
        /// </summary>
        public const int Laenge = 0;
        /// <summary>
        /// Index für Massendimension
        /// </summary>
        public const int Masse = 1;
        /// <summary>
        /// Index für Zeitdimension
        /// </summary>
        public const int Zeit = 2;
        /// <summary>
        /// Index für Stromstärkedimension
        /// </summary>
        public const int Stromstaerke = 3;
        /// <summary>
        /// Index für Temperaturdimension
        /// </summary>
        public const int Temperatur = 4;
        /// <summary>
        /// Index für Stoffmengendimension
        /// </summary>
        public const int Stoffmenge = 5;
        /// <summary>
        /// Index für Lichtstärkedimension
        /// </summary>
        public const int Lichtstaerke = 6;

        #endregion


        private readonly IList<int> fFaktoren;

        public Dimension(string text, char delimiter)
        {
            fFaktoren = new List<int>(DimensionCount);
            Parse(text, delimiter);
        }

        public Dimension(IEnumerable<int> faktoren)
        {
            // No length check: a list with other than seven entries is kept as given, and ToString
            // or this[] may then throw.
            fFaktoren = new List<int>(faktoren);
        }

        public int this[int i]
        {
            get { return fFaktoren[i]; }
        }

        private void Parse(string text, char delimiter)
        {
            // Seven parts are read; extra parts are ignored, and a missing part or one that is not
            // an integer (such as the bracketed texts of the static catalogues) counts as 0.
            var parts = text.Split(new [] {delimiter});
            for (int index = 0; index < DimensionCount; index++)
            {
                // Invariant culture, so parsing matches the stored text whatever the current
                // culture is.
                int faktor;
                int.TryParse(index < parts.Length ? parts[index] : null, NumberStyles.Integer, CultureInfo.InvariantCulture, out faktor);
                fFaktoren.Add(faktor);
            }
        }

        public string ToString(char delimiter)
        {
            var sb = new StringBuilder();
            for (var i = 0; i < DimensionCount; i++)
            {
                // Formatted with the invariant culture; the result is read back with
                // invariant parsing.
                sb.Append(fFaktoren[i].ToString(CultureInfo.InvariantCulture));
                if (i < (DimensionCount-1) ) sb.Append(delimiter);
            }
            return sb.ToString();
        }

        public bool Equals(Dimension other)
        {
            if (ReferenceEquals(null, other)) return false;
            if (ReferenceEquals(this, other)) return true;
            // Equal when the exponents match in order, which is what lets the unit filter compare
            // dimensions by value.
            return other.fFaktoren.SequenceEqual(fFaktoren);
        }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            // The exact type must match, so subclasses are never equal to a Dimension.
            if (obj.GetType() != typeof(Dimension)) return false;
            return Equals((Dimension)obj);
        }

        public override int GetHashCode()
        {
            unchecked
            {
                var hash = 17;
                // The hash is combined in order from the same exponents that Equals compares, so
                // equal dimensions hash alike; unchecked lets it wrap on overflow.
                foreach (var faktor in fFaktoren) hash = hash * 31 + faktor;
                return hash;
            }
        }
    }
}
