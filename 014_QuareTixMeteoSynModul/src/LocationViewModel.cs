/*
 * Wraps a Location for display: most properties read through to it and are read-only, while PCode,
 * DSource, GStart and GEnd are independent settable values.
 */
namespace QuareTix.MeteoSynModul
{
    public class LocationViewModel
    {
        #region private Fields

        /// <summary>
        /// Set once by the constructor; a null argument makes every pass-through getter throw
        /// NullReferenceException.
        /// </summary>
        private readonly Location inner;

        #endregion
        #region Constructor

        public LocationViewModel(Location outer)
        {
            inner = outer;
        }

        #endregion
        #region Properties


        public string Name { get { return inner.Name; } }
        public string Country { get { return inner.Country; } }
        public string State { get { return inner.State; } }

        public double Lat { get { return inner.Lat; } }
        public double Lon { get { return inner.Lon; } }

        /// <summary>
        /// These start as null or 0 and are never copied from the wrapped Location.
        /// </summary>
        public string PCode { get; set; }
        public string DSource { get; set; }

        public int GStart { get; set; }
        public int GEnd { get; set; }

        public double Gm { get { return inner.Gm; } }
        public double Tm { get { return inner.Tm; } }

        public string FileName { get { return inner.FileName; } }

        #endregion
    }
}
