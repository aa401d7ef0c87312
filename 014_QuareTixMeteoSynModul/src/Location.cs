/*
 * Implements ILocation as a serializable data class of virtual auto-properties with no validation;
 * only ToString has logic, joining PCode and Name into a short label.
 */
using System;

namespace QuareTix.MeteoSynModul
{
    [Serializable]
    public class Location : ILocation
    {
        #region Properties

        /// <summary>
        /// Every member is virtual, so a subclass can override any getter or setter.
        /// </summary>
        public virtual Guid ID { get; set; }
        public virtual string WmoId { get; set; }

        public virtual string Name { get; set; }
        public virtual string Country { get; set; }
        public virtual string State { get; set; }

        public virtual double Lat { get; set; }
        public virtual double Lon { get; set; }
        public virtual double Alt { get; set; }

        public virtual double TZone { get; set; }
        public virtual string PCode { get; set; }
        public virtual string DSource { get; set; }

        public virtual int TStart { get; set; }
        public virtual int TEnd { get; set; }
        public virtual int GStart { get; set; }
        public virtual int GEnd { get; set; }

        public virtual double Gm { get; set; }
        public virtual double Tm { get; set; }
        public virtual double Fm { get; set; }

        public virtual string FileName { get; set; }

        #endregion
        #region Overrides


        /// <summary>
        /// String.Format writes null as empty text, so PCode null and Name "Bern" give " Bern",
        /// with a leading space.
        /// </summary>
        public override string ToString()
        {
            return String.Format("{0} {1}", PCode, Name);
        }

        #endregion
    }
}
