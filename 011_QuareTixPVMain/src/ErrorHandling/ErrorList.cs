/*
 * Holds Error entries in a list that can reorder itself by severity and compare itself with
 * another list, position by position.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Contracts;

namespace QuareTix.PV.Main.ErrorHandling
{
    public class ErrorList : List<Error>
    {
        /// <summary>
        /// Die Fehlerlisteneinträge werden sortiert
        /// Sortierung ist nach den Fehlertypen 
        /// </summary>
        public void Sort()
        {
            // Kopie Errorliste erstellen
            List<Error> result = new List<Error>(this);

            // Fehlerliste löschen
            Clear();

            // neue Liste ist nach Fehlertypen sortiert
            AddRange(result.Where(a => a.Typ == ErrorType.fehler));
            // Each AddRange adds only the entries of one type, giving the order fehler,
            // KeineAnlage, Ergebnisse, KeineSimulation, Warning, Information. Within a type,
            // entries keep their earlier order, and entries of any other type are not added back.
            AddRange(result.Where(a => a.Typ == ErrorType.KeineAnlage));
            AddRange(result.Where(a => a.Typ == ErrorType.Ergebnisse));
            AddRange(result.Where(a => a.Typ == ErrorType.KeineSimulation));
            AddRange(result.Where(a => a.Typ == ErrorType.Warning));
            AddRange(result.Where(a => a.Typ == ErrorType.Information));
        }

        public bool Equals(List<Error> list)
        {
            if (Count != list.Count)
                return false;

            for (int i = 0; i < Count; i++)
            {
                Error errorA = this[i];
                Error errorB = list[i];
                // Only Typ and ErrorText are compared, at the same index. Lists with the same
                // entries in a different order compare unequal, so both lists usually need Sort
                // first.
                if (errorA.Typ != errorB.Typ)
                    return false;
                if (errorA.ErrorText != errorB.ErrorText)
                    return false;
            }

            return true;
        }
    }
}
