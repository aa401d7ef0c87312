/*
 * Declares settable members for a place: IGeoPoint carries Lat and Lon, and ILocation adds ID,
 * WmoId, names, Alt and further numeric and text fields, which Location implements.
 */
using System;

namespace QuareTix.MeteoSynModul
{
    public interface IGeoPoint
    {
        double Lat { get; set; }
        double Lon { get; set; }

    }

    /// <summary>
    /// Because ILocation extends IGeoPoint, any ILocation can be used where only Lat and Lon are
    /// needed.
    /// </summary>
    public interface ILocation : IGeoPoint
    {
        Guid ID { get; set; }
        string WmoId { get; set; }
        string Name { get; set; }
        string Country { get; set; }
        string State { get; set; }

        double Alt { get; set; }

        double TZone { get; set; }
        string PCode { get; set; }
        string DSource { get; set; }

        int TStart { get; set; }
        int TEnd { get; set; }
        int GStart { get; set; }
        int GEnd { get; set; }

        double Gm { get; set; }
        double Tm { get; set; }
        double Fm { get; set; }

        string FileName { get; set; }
    }
}
