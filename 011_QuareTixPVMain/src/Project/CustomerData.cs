#region using

using System;
using System.Xml.Serialization;
using QuareTix.PV.Main.Properties;

#endregion

namespace QuareTix.PV.Main.Project
{
    /// <summary>
    /// Kundendaten
    /// </summary>
    [Serializable]
    public class CustomerData
    {
        #region constructors and destructors

        /// <summary>
        /// Each field gets its GUI value from the factory, so every property is set right after
        /// construction and the text helpers below can read Value directly.
        /// </summary>
        public CustomerData()
        {
            Kundennummer = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.KundenNr);
            Ansprechpartner = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.Ansprechpartner);
            Unternehmen = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.Unternehmen);
            Telefon = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.Telefon);
            Telefax = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.Telefax);
            Mail = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.Mail);
        }

        #endregion
        #region helper properties

        /// <summary>
        /// Beschriftung und Wert fuer Telefonnummer ist nur vorhanden wenn das Valu gesetzt ist
        /// </summary>
        public string TelefonText
        {
            get
            {
                // Only an exact empty string counts as unset. Any other value, including
                // whitespace, yields the caption together with the number.
                return (Telefon.Value != "") ? Telefon.GetCaptionAndValue() : "";
            }
        }
        /// <summary>
        /// Beschriftung und Wert fuer Faxnummer ist nur vorhanden wenn das Valu gesetzt ist
        /// </summary>
        public string FaxText
        {
            get
            {
                // This follows the same rule as TelefonText: an empty fax value gives an empty
                // string, so no lone caption is printed.
                return (Telefax.Value != "") ? Telefax.GetCaptionAndValue() : "";
            }
        }
        /// <summary>
        /// Beschriftung und Wert fuer Mailadresse ist nur vorhanden wenn das Valu gesetzt ist
        /// </summary>
        public string MailText
        {
            get
            {
                // This follows the same rule for the mail address.
                return (Mail.Value != "") ? Mail.GetCaptionAndValue() : "";
            }
        }
        /// <summary>
        /// Ansprechpartner ist nur vorhanden wenn das Valu gesetzt ist
        /// </summary>
        public string AnsprechpartnerText
        {
            get
            {
                // Unlike the other helpers, this returns only the label and a trailing space, not
                // the value. A caller must append the contact name itself, and it gets "" when no
                // contact is set.
                return (Ansprechpartner.Value != "") ? Resources.RS_Ansprechpartner + " " : "";
            }
        }
        #endregion
        #region helper Member


        /// <summary>
        /// Kundennummer
        /// </summary>
        public ValueForGui<string> Kundennummer { get; set; }

        /// <summary>
        /// Ansprechpartner
        /// </summary>
        public ValueForGui<string> Ansprechpartner { get; set; }

        /// <summary>
        /// Unternehmen
        /// </summary>
        public ValueForGui<string> Unternehmen { get; set; }

        /// <summary>
        /// Telefon
        /// </summary>
        public ValueForGui<string> Telefon { get; set; }

        /// <summary>
        /// Telefax
        /// </summary>
        public ValueForGui<string> Telefax { get; set; }

        /// <summary>
        /// offizielle Emailadresse
        /// </summary>
        public ValueForGui<string> Mail { get; set; }
        #endregion


    }
}
