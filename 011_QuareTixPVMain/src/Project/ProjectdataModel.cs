/*
 * Holds project master data and addresses as serializable objects whose fields are GUI-bound
 * values, each created by ValueForGUIFactory with its own GUIValueIds key. ProjectdataModel nests
 * customer data, a customer address and a separate site address, and builds LocationData from the
 * site address.
 */
using System;
using System.Drawing;

namespace QuareTix.PV.Main.Project
{
    [Serializable]
    public class Adresse
    {
        public Adresse()
        {
            // The constructor creates every field, so none is null after construction unless a
            // setter later replaces it.
            RoadAndNumber = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.RoadAndNumber);
            ZIPCode = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.Plz);
            City = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.Stadt);
            State = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.Bundesland);
            Country = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.Staat);
            Anschrift = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.Anschrift);
        }
        public ValueForGui<string> RoadAndNumber { get; set; }

        public ValueForGui<string> Country { get; set; }

        public ValueForGui<string> ZIPCode { get; set; }

        public ValueForGui<string> City { get; set; }

        public ValueForGui<string> State { get; set; }

        public ValueForGui<string> Anschrift { get; set; }
        public string ZIPCodeAndCity
        {
            get
            {
                // Example: ZIP code 80331 and city Munich give "80331 Munich"; this throws if
                // ZIPCode or City has been set to null.
                return String.Format("{0} {1}",ZIPCode.Value, City.Value);
            }
        }

    }
    [Serializable]
    public class ProjectdataModel
    {
        #region constructors
        
        public ProjectdataModel()
        {
            Projekttitel = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.ProjektTitel); 
            Projektnummer = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.Projektnummer);
            Bearbeiterin = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.BearbeiterIn);
            InbetriebnahmeDatum = ValueForGUIFactory.GenerateValueForGUI<DateTime>(GUIValueIds.InbetriebnahmeDatum);
            Projektbeschreibung = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.Projektbeschreibung);
            Projektabbildung = ValueForGUIFactory.GenerateValueForGUI<Image>(GUIValueIds.Projektabbildung);
            this.CustomerDetails = new CustomerData();
            // Customer and site get separate Adresse instances, so editing one does not change the
            // other.
            KundenAdresse = new Adresse();
            AnlagenStandort = new Adresse();
        }
        #endregion
        public Adresse AnlagenStandort { get; set; }

        public ValueForGui<string> Bearbeiterin { get; set; }

        public CustomerData CustomerDetails { get; set; }
        
        public ValueForGui<DateTime> InbetriebnahmeDatum { get; set; }

        public Adresse KundenAdresse { get; set; }

        /// <summary>The site as the project check sees it.</summary>
        public LocationData LocationData
        {
            // A new LocationData is created on every read, always from the site address and never
            // from the customer address.
            get { return new LocationData(AnlagenStandort); }
        }

        public ValueForGui<Image> Projektabbildung { get; set; }

        public ValueForGui<string> Projektbeschreibung { get; set; }

        public ValueForGui<string> Projektnummer { get; set; }

        public ValueForGui<string> Projekttitel { get; set; }
    }
}
