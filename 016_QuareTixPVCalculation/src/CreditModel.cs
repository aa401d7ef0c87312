/*
 * Holds the parameters of one credit as mutable properties: a name string, eight doubles and one
 * boolean. There is no validation and no computation, and each setter stores its value unchanged
 * for the getter to return. The constructor gives every member a non-null start value, so the name
 * of a fresh instance can be read without a null check.
 */
using System;


namespace QuareTix.PV.Calculation
{
    public class CreditModel
    {
        #region default constructor
        public CreditModel()
        {
            //Strings
            Kreditname = String.Empty;

            //Floats
            Kreditsumme = 0.0f;
            Kreditzins = 0.0f;
            KreditLaufzeit = 0.0f;
            Fremdkapital = 0.0f;
            Auszahlungsrate = 0.0f;
            Fremdkapitalspezifisch = 0.0f;

            //Boolean
            AnnuitaetenKredit = false;

            //Floats
            Anlaufjahre = 0;
            Tilgungsfrist = 0;
        }
        #endregion

        #region fields
        #region strings

        private String m_kreditname;
        #endregion

        #region floats

        private double m_kreditsumme;

        private double m_kreditzins;

        private double m_kreditLaufzeit;

        private double m_fremdkapital;

        private double m_auszahlungsrate;

        private double m_fremdkapitalspezifisch;
        #endregion

        #region boolean

        private bool m_annuitaetenKredit;
        #endregion

        #region floats

        /// <summary>
        /// This second floats region holds doubles just like the first group. The split into two
        /// regions has no effect on storage or behavior.
        /// </summary>
        private double m_anlaufjahre;

        private double m_tilgungsfrist;
        #endregion
        #endregion

        #region properties
        /// <summary>
        /// The setter takes any string, including null, which replaces the empty start value set by
        /// the constructor.
        /// </summary>
        public String  Kreditname
        {
            get
            {
                return m_kreditname;
            }
            set
            {
                m_kreditname = value;
            }
        }

        public double Kreditsumme
        {
            get
            {
                return m_kreditsumme;
            }
            set
            {
                m_kreditsumme = value;
            }
        }

        public double Kreditzins
        {
            get
            {
                return m_kreditzins;
            }
            set
            {
                m_kreditzins = value;
            }
        }

        public double KreditLaufzeit
        {
            get
            {
                return m_kreditLaufzeit;
            }
            set
            {
                m_kreditLaufzeit = value;
            }
        }

        public double Fremdkapital
        {
            get
            {
                return m_fremdkapital;
            }
            set
            {
                m_fremdkapital = value;
            }
        }

        public double Auszahlungsrate
        {
            get
            {
                return m_auszahlungsrate;
            }
            set
            {
                m_auszahlungsrate = value;
            }
        }

        public double Fremdkapitalspezifisch
        {
            get
            {
                return m_fremdkapitalspezifisch;
            }
            set
            {
                m_fremdkapitalspezifisch = value;
            }
        }

        /// <summary>
        /// Stored as given. Nothing in this class reacts to the flag, so the other properties keep
        /// their values whichever way it is set.
        /// </summary>
        public bool AnnuitaetenKredit
        {
            get
            {
                return m_annuitaetenKredit;
            }
            set
            {
                m_annuitaetenKredit = value;
            }
        }

        public double Anlaufjahre
        {
            get
            {
                return m_anlaufjahre;
            }
            set
            {
                m_anlaufjahre = value;
            }
        }

        public double Tilgungsfrist
        {
            get
            {
                return m_tilgungsfrist;
            }
            set
            {
                m_tilgungsfrist = value;
            }
        }
        #endregion
    }
}
