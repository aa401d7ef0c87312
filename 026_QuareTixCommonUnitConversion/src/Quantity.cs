/*
 * Defines a fixed catalogue of physical quantities, each pairing a Guid identity, a German display
 * name and a Dimension built from a bracketed exponent string. The static instances are created
 * once during type initialization and are meant to be referenced directly. Quantity does not
 * override Equals, so comparisons of these objects are by reference unless code compares IDs. The
 * ID is also the key for a quantity's standard unit: GetUnitSymbol passes it, with the current
 * unit system's ID, to the shared repository and returns the symbol of the unit it gets back.
 */
using QuareTix.Common.UnitConversion.Internal;
using System;

namespace QuareTix.Common.UnitConversion
{
    #region Definition of Quantities

    /// <summary>
    /// A Quantity holds no conversion logic of its own. Units are matched to it through ID, so
    /// changing a Guid changes which standard unit GetUnitSymbol finds, while changing Name does
    /// not.
    /// </summary>
    public class Quantity
    {
        #region Internal fields
        /// <summary>
        /// Every instance passes ',' as the second Dimension argument and uses a hard-coded Guid.
        /// Field initializers run in declaration order. Each Guid in this list differs from the
        /// others, so a lookup by ID maps to exactly one entry here.
        /// </summary>
        public static readonly Quantity Laenge = new Quantity(new Guid("fbdfb7e1-311c-4096-998b-eb39391a07d8"), "Länge", new Dimension("[L]", ','));
        public static readonly Quantity Temperatur = new Quantity(new Guid("85f57389-c60e-45af-b699-4ddca63bf034"), "Temperatur", new Dimension("[T]", ','));
        public static readonly Quantity Zeit = new Quantity(new Guid("862008e3-bd07-469c-ab4b-cc087b98b6b3"), "Zeit", new Dimension("Q", ','));
        public static readonly Quantity Energie = new Quantity(new Guid("5da5ad20-5ae6-44f4-a329-3904fd05cf07"), "Energie", new Dimension("[L²][M][Q^-²]", ','));
        public static readonly Quantity Thermische_Energie = new Quantity(new Guid("f3a5a027-b6b9-4297-a859-dc85ce278afd"), "Thermische Energie", new Dimension("[Q]", ','));
        public static readonly Quantity Flaeche = new Quantity(new Guid("79f5070b-12c4-40e9-9d17-16e17596a7e9"), "Fläche", new Dimension("[L²]", ','));
        public static readonly Quantity Winkel = new Quantity(new Guid("72f72e05-09a4-4fd2-bcb4-e7b4e8312284"), "Winkel", new Dimension("[W]", ','));
        public static readonly Quantity FlaechenbezogeneLeistung = new Quantity(new Guid("978e88d7-8647-419e-8bb1-f1d76fe82a42"), "flächenbezogene Leistung", new Dimension("[L^-²][M][Q^-³]", ','));
        public static readonly Quantity FlaechenbezogeneEnergie = new Quantity(new Guid("1d7bd71c-28fe-4511-93de-5089ebda50fc"), "flächenbezogene Energie", new Dimension("[L^-²][M][Q^-²]", ','));
        /// <summary>
        /// ElLeistungInVA and Leistung are built from the same dimension string, so Dimension alone
        /// cannot tell them apart; only ID and Name do. The same holds for Laenge,
        /// Bohrlochdurchmesser and DickeDaemmung, which all use "[L]".
        /// </summary>
        public static readonly Quantity ElLeistungInVA = new Quantity(new Guid("a90fc431-09b2-489d-9da0-dd824379474d"), "elektrische Leistung in VA", new Dimension("[L²][M][Q^-³]", ','));
        public static readonly Quantity Leistung = new Quantity(new Guid("ef76b5bc-e2b3-432e-9df9-e0d52ca55b51"), "elektrische Leistung", new Dimension("[L²][M][Q^-³]", ','));
        public static readonly Quantity Strom = new Quantity(new Guid("ec113dbc-3d70-40ce-90fb-38bf8c751e92"), "elektrische Stromstärke", new Dimension("", ','));
        public static readonly Quantity Spannung = new Quantity(new Guid("1b84e436-892d-4e9a-b5b2-d304f8e558b9"), "elektrische Spannung", new Dimension("[L²][M][Q^-³][S^-1]", ','));
        /// <summary>
        /// ProzentProVolt, Spannungskoeffizient and Stromkoeffizient share "[S]" and are separate
        /// entries only through their Guids and names.
        /// </summary>
        public static readonly Quantity ProzentProVolt = new Quantity(new Guid("fc843655-c02b-43d2-8ce8-526f51a80ca1"), "Prozent pro Volt: Spannungskoeffizient", new Dimension("[S]", ','));
        public static readonly Quantity Spannungskoeffizient = new Quantity(new Guid("57a581bf-e124-4d95-9467-31e5cfa91db9"), "prozentuale reale Leistungsentwicklung bei Spannungsänderung", new Dimension("[S]", ','));
        public static readonly Quantity Stromkoeffizient = new Quantity(new Guid("89e83a68-e59d-4c8f-964f-09fb5e56adae"), "prozentuale reale Leistungsentwicklung bei Betriebsstromänderung", new Dimension("[S]", ','));
        /// <summary>
        /// This entry shares "[T]" with Temperatur and Temperaturdifferenz, so the three differ
        /// only by Guid and Name.
        /// </summary>
        public static readonly Quantity ProzentProKelvin = new Quantity(new Guid("82b9fa12-fc44-410c-b135-54897b74b37f"), "prozentuale reale Leistungsentwicklung bei 10K Temperaturänderung", new Dimension("[T]", ','));
        public static readonly Quantity Kapazitaet = new Quantity(new Guid("e8f47868-e60a-489e-ae80-fefc7a8d2216"), "elektrische Kapazität", new Dimension("[L^-²][M^-1][Q²][S²]", ','));
        public static readonly Quantity Masse = new Quantity(new Guid("d7b5adc7-f74f-4d73-a9b1-b768cb261664"), "Masse", new Dimension("[M]", ','));
        public static readonly Quantity Volumen = new Quantity(new Guid("489efcc8-d08d-469d-9a40-c7e7b15c1820"), "Volumen", new Dimension("[L^³]", ','));
        public static readonly Quantity thermischer_Bohrlochwiderstand = new Quantity(new Guid("1440fef4-00d4-45bb-b295-206f71521779"), "thermischer Bohrlochwiderstand", new Dimension("[L^-¹][Q^-1][T]", ','));
        public static readonly Quantity Spez__Entzugsleistung = new Quantity(new Guid("896740c6-6096-4dba-8dc3-c965c8bec5ce"), "spezifische Entzugsleistung", new Dimension("[L^-¹][Q^-¹][T]", ','));
        public static readonly Quantity Dichte = new Quantity(new Guid("02ca46ac-23a2-41e1-80ff-5e3a02f6fc55"), "Dichte", new Dimension("[L^-³][M]", ','));
        public static readonly Quantity Waermeleitfaehigkeit = new Quantity(new Guid("a9257009-cfc7-49d6-977c-b884d58d97ea"), "Wärmeleitfähigkeit", new Dimension("[L²][Q^-²][Q^-¹][T]", ','));
        public static readonly Quantity Waermekapazitaet__volumenspez__ = new Quantity(new Guid("ccd5d65b-828e-4c3f-b5bc-5bf3fb722702"), "Wärmekapazitaet (volumenspezifisch)", new Dimension("[L²][Q^-²][T^-1]", ','));
        public static readonly Quantity VolumenstromFluessigkeit = new Quantity(new Guid("9a376e59-9e4c-4a71-bb77-6e48c2f6f791"), "Volumenstrom (Flüssigkeit)", new Dimension("[L³][Q^-¹][T]", ','));
        public static readonly Quantity TrinkwarmwasserTagesbedarf = new Quantity(new Guid("5485497b-e4f6-483d-88c9-303518619329"), "Trinkwarmwasser-Tagesbedarf", new Dimension("[L³][Q]", ','));
        public static readonly Quantity Bohrlochdurchmesser = new Quantity(new Guid("30ead69f-29c8-4c20-bbd6-d51c6f1e9144"), "Bohrlochdurchmesser", new Dimension("[L]", ','));
        /// <summary>
        /// Uses the same dimension string as VolumenstromFluessigkeit; which standard unit applies
        /// to each is decided through their separate IDs.
        /// </summary>
        public static readonly Quantity VolumenstromLuft = new Quantity(new Guid("57975584-3f77-4720-921d-06629f0f7e92"), "Volumenstrom (Luft)", new Dimension("[L³][Q^-¹][T]", ','));
        public static readonly Quantity ProEnergie = new Quantity(new Guid("5ac4527a-e721-478f-8d0f-5457f26796f9"), "pro Energie", new Dimension("[L^-²][M^-1][Q^-2]", ','));
        public static readonly Quantity Dimensionlos = new Quantity(new Guid("ff043928-b33f-4e73-92ce-c5feb27eaf29"), "dimensionlos", new Dimension("", ','));
        public static readonly Quantity DickeDaemmung = new Quantity(new Guid("e6f34793-c054-4fab-9fff-15c28e718021"), "Dicke Dämmung", new Dimension("[L]", ','));
        public static readonly Quantity Flaechenbez__Waermekap_ = new Quantity(new Guid("16af85b4-e47e-409f-b86d-7f5b1a06461c"), "flächenbez. Wärmekap.", new Dimension("[M][Q^-²][T^-1]", ','));
        public static readonly Quantity VerlustkoeffizientLinear__k1_ = new Quantity(new Guid("8b3d528b-3eb4-489d-98c2-d200540f0662"), "Verlustkoeffizient Linear k1", new Dimension("[M][Q^-²][T^-1][L^-1]", ','));
        public static readonly Quantity VerlustkoeffizientQuad__k2_ = new Quantity(new Guid("b372242a-e449-4e51-90d9-d74b2210f4fa"), "Verlustkoeffizient Quad k2", new Dimension("[M][Q^-²][T^-1][L^-2]", ','));
        public static readonly Quantity Temperaturdifferenz = new Quantity(new Guid("ca49c719-fe09-46ff-8fcd-bedb576d7d20"), "Temperaturdifferenz", new Dimension("[T]", ','));
        public static readonly Quantity Prozent = new Quantity(new Guid("3f0e5bcf-5fc6-47d9-8131-deaff6b89859"), "Prozent", new Dimension("Z", ','));
        public static readonly Quantity Pumpenleistung = new Quantity(new Guid("613b06f9-4aa3-4aa3-a4f3-30b51962a69a"), "Pumpenleistung", new Dimension("[L^4][Q^-1][M][T^-3]", ','));
        /// <summary>
        /// A new entry needs its own Guid, since GetUnitSymbol finds the standard unit by ID.
        /// Reusing an existing Guid would make two quantities resolve to the same unit.
        /// </summary>
        public static readonly Quantity Batteriekapazitaet = new Quantity(new Guid("8a509c97-f440-49c6-9469-714a7f12be2f"), "Batteriekapazität", new Dimension("[Q^-1][S][T]", ','));
        #endregion

        #region Public fields
        /// <summary>
        /// Repository key used by GetUnitSymbol. The private setter keeps it fixed after
        /// construction.
        /// </summary>
        public Guid ID { get; private set; }
        public string Name { get; private set; }
        /// <summary>
        /// Assigned once in the constructor; the reference cannot be replaced afterwards through
        /// this property.
        /// </summary>
        public Dimension Dimension { get; private set; }
        #endregion

        /// <summary>
        /// No argument is checked, so a caller-built quantity may carry any Guid, including one
        /// equal to a catalogue entry. That instance is a different object but resolves to the same
        /// standard unit. GetUnitSymbol reads UnitConvert.CurrentSystem on every call and caches
        /// nothing, so the returned symbol follows whichever system is current at that moment.
        /// </summary>
        public Quantity(Guid id, string name, Dimension dimension) { this.ID = id; this.Name = name; this.Dimension = dimension; }

        /// <summary>
        /// The symbol of this quantity's standard unit in <see cref="UnitConvert.CurrentSystem"/>.
        /// </summary>
        public string GetUnitSymbol() { return UnitConvert.Repository.GetStandardUnit(UnitConvert.CurrentSystem.ID, this.ID).Symbol; }
    }
    #endregion
}
