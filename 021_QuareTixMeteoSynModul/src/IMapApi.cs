/*
 * Map control contract where almost every method returns IMapApi, so calls chain.
 * CheckIfMapUpdateIsPossible returns a bool instead and ends a chain.
 */
using System.Collections.Generic;

namespace QuareTix.MeteoSynModul
{
    public interface IMapApi
    {
        IMapApi AddMarker();

        IMapApi AddSpecialMarker();

        IMapApi BlockUpdate();

        IMapApi CenterMap();

        bool CheckIfMapUpdateIsPossible();

        IMapApi MapUpdateIsNotPossibleFor(int sec);

        IMapApi RemoveAllMarker();

        IMapApi SetBounds(Bounding box);

        IMapApi SetCity(Location city);

        IMapApi SetMarkerFor(IList<Location> cities);

        IMapApi SetTextInPopup(string text);

        IMapApi UnBlockUpdate();
    }
}
