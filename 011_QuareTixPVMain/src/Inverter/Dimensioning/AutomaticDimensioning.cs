/*
 * Scores a list of automatically dimensioned PV system candidates, optionally keeps only the
 * best-scoring candidate per SortType, sorts each candidate's MPP lists and returns the candidates
 * by descending Punkte. Calculate runs these steps in a fixed order, because grouping and the
 * final ordering both read the Punkte written by FillPoints. The scoring object is stored as
 * ErrorHandler.Instance.LastError. The constructor's list is held by reference and is emptied and
 * refilled in place when perVerschaltung is true.
 */
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.ErrorHandling;

namespace QuareTix.PV.Main.Inverter.Dimensioning
{
  /// <summary>
  /// Rates and sorts automatically dimensioned <see cref="AutomaticPvSystem"/>s.
  /// </summary>
  class AutomaticDimensioning
  {
    private List<AutomaticPvSystem> PvSystems { get; set; }

    public AutomaticDimensioning(List<AutomaticPvSystem> aList)
    {
      PvSystems = aList;
    }

    public List<AutomaticPvSystem> Calculate(bool perVerschaltung, ModuleAreaList areaList)
    {
      FillPoints(perVerschaltung, areaList);

      if (perVerschaltung)
      {
        KeepBestPerSortType();
      }

      SortMppListen();

      var pvSystems = PvSystems;

      return pvSystems.OrderByDescending(aVs => aVs.Punkte).ToList();
    }

    private void SortMppListen()
    {
      var pvSystems = PvSystems;
      pvSystems.ForEach(aVs => aVs.SortMppListen());
    }

    private void FillPoints(bool perVerschaltung, ModuleAreaList areaList)
    {
      var candidates = PvSystems;
      // An empty candidate list skips scoring, so LastError keeps its previous value.
      if(candidates.Count == 0)
      { return; }
      // perVerschaltung selects PunkteVS; otherwise the base PunkteAnlagenWr scores the
      // candidates.
      PunkteAnlagenWr points = perVerschaltung
        ? new PunkteVS(PvSystems, areaList)
        : new PunkteAnlagenWr(PvSystems, areaList);

      points.Fill();
      ErrorHandler.Instance.LastError = points;
    }

    private void KeepBestPerSortType()
    {
      try
      {
        var liste = PvSystems;
        // ToList materializes the groups before the Clear below, since the groups are built from
        // the same list that gets emptied.
        List<IGrouping<int, AutomaticPvSystem>> sortedList = liste.GroupBy(aVs => aVs.SortType).ToList();

        PvSystems.Clear();

        foreach (var group in sortedList)
        {
          var maxPoints = group.Max(aVs => aVs.Punkte);
          // On ties the first candidate in list order wins, e.g. points 5, 8, 8 keep the first 8.
          var pvSystem = group.First(aVs => aVs.Punkte == maxPoints);

          PvSystems.Add(pvSystem);
        }
      }
      catch
      {
      }
    }
  }
}
