/*
 * Maps a battery-type Guid to a Bauart value once, at construction, and exposes whether that type
 * counts as sealed, meaning gel or AGM.
 */
using System;

namespace QuareTix.SimulationElectricalSystems
{
   public class BatterieBauart
   {
      #region Eigenschaften

      public Guid ID { get; private set; }

      public Bauart Bauart { get; private set; }

      public bool IsVerschlossen
      {
         get
         {
            return Bauart == Bauart.VerschlossenGel || Bauart == Bauart.VerschlossenAGM;
         }
      }

      #endregion



      #region Konstruktoren

      public BatterieBauart(Guid id)
      {
         ID = id;

         // Each known type string is parsed and compared in turn. An ID that matches none of them
         // leaves Bauart at the enum's default value.
         if (ID.Equals(new Guid(BatterieBauarten.Geschlossen)))
            Bauart = Bauart.Geschlossen;

         if (ID.Equals(new Guid(BatterieBauarten.VerschlossenGel)))
            Bauart = Bauart.VerschlossenGel;

         if (ID.Equals(new Guid(BatterieBauarten.VerschlossenAGM)))
            Bauart = Bauart.VerschlossenAGM;
      }

      #endregion
   }
}
