/*
 * Plain data record that pairs a product type and id with its cost and lifetime. The constructor
 * sets all four, and public setters leave them writable afterwards.
 */
using QuareTix.Common.UnitConversion;

namespace QuareTix.PV.Main.EconomyOffGrid
{
    public class KomponentenPreisAnzahl
    {
        public KomponentenPreisAnzahl(TypeOfProduct komponente, string id, double kosten, double lebensdauer)
        {
            Komponente = komponente;
            Id = id;
            Kosten = kosten;
            Lebensdauer = lebensdauer;
        }

        public string Id { get; set; }
        public TypeOfProduct Komponente { get; set; }
        public double Kosten  { get; set; }
        public double Lebensdauer { get; set; }
    }
}
