using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using QuareTix.PV.Contracts.Model;

namespace QuareTix.PV.Contracts.Model
{
    /// <summary>
    /// Maps between old integer battery type ids and their database Guids; both methods must keep
    /// the same pairs so a round trip returns the starting value.
    /// </summary>
    public class BatteryTypesNames
    {
        #region static
        /// <summary>
        /// Gibt die Id des Batterietyps zurück
        /// Ist das Guid unbekannt, wird die Id auf 1 gesetzt
        /// </summary>
        /// <param name="typeId"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static int GetIdForBatteryTypeGuid(Guid typeId)
        {
            // Unknown Guids, including Guid.Empty, fall back to 1, so a lookup never fails but an
            // unrecognised type is silently reported as the first one.
            if (typeId.Equals(new Guid("{0F0600B6-F287-4AEA-94FE-304E473BC902}")))
                return 1;
            else if (typeId.Equals(new Guid("{0F0600B5-F287-4AEA-94FE-304E473BC902}")))
                return 2;
            else
                return 1;
        }

        /// <summary>
        /// Gibt das Guid zur alten Id des Batterietyps zurück
        /// </summary>
        /// <param name="oldTypeId"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static Guid GetGuidForBatteryType(int oldTypeId)
        {
            // The reverse direction has no fallback: any id other than 1 or 2 throws, so a value
            // that GetIdForBatteryTypeGuid produced always maps back, while arbitrary stored ints
            // may not.
            switch (oldTypeId)
            {
                case 1:
                    return Guid.Parse("{0F0600B6-F287-4AEA-94FE-304E473BC902}");
                case 2:
                    return Guid.Parse("{0F0600B5-F287-4AEA-94FE-304E473BC902}");
                default:
                    throw new Exception();
            }
        }

        #endregion
    }

    /// <summary>
    /// Same scheme for battery uses, with three known ids.
    /// </summary>
    public class BatteryApplicationsNames
    {
        #region static
        /// <summary>
        /// Gibt die Id der Batterieanwendung zurück
        /// Ist das Guid unbekannt, wird die Id auf 1 gesetzt
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static int GetIdForGuid(Guid id)
        {
            // An unknown Guid yields 1, so GetGuidForIntId on the result gives the first Guid
            // rather than the input; for example an unmapped Guid comes back as D80E3804.
            if (id.Equals(new Guid("{D80E3804-5E0C-459D-872A-932924DBE16F}")))
                return 1;
            else if (id.Equals(new Guid("{44CCDE09-9FB5-4E10-B0ED-3B100E195C68}")))
                return 2;
            else if (id.Equals(new Guid("{780D2234-B1E3-4335-83A0-FB14C56EC35E}")))
                return 3;
            else
                return 1;
        }

        /// <summary>
        /// Gibt das Guid zur alten Id der Batterieanwendung zurück
        /// </summary>
        /// <param name="oldId"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static Guid GetGuidForIntId(int oldId)
        {
            // Ids outside 1 to 3 throw a plain Exception, so callers converting stored ints should
            // expect it.
            switch (oldId)
            {
                case 1:
                    return Guid.Parse("{D80E3804-5E0C-459D-872A-932924DBE16F}");
                case 2:
                    return Guid.Parse("{44CCDE09-9FB5-4E10-B0ED-3B100E195C68}");
                case 3:
                    return Guid.Parse("{780D2234-B1E3-4335-83A0-FB14C56EC35E}");
                default:
                    throw new Exception();
            }
        }

        #endregion
    }

    /// <summary>
    /// Same scheme for battery constructions, with three known ids.
    /// </summary>
    public class BatteryConstructionsNames
    {
        #region static
        /// <summary>
        /// Gibt die Id der Batteriebauform zurück
        /// Ist das Guid unbekannt, wird die Id auf 1 gesetzt
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static int GetIdForGuid(Guid id)
        {
            // An unknown Guid falls back to 1 like the other mappings.
            if (id.Equals(new Guid("{ACF68AC9-66BE-46B6-AF65-119B39BA08F4}")))
                return 1;
            else if (id.Equals(new Guid("{FD0EF8D4-55B3-494D-ABE2-31055177B7FE}")))
                return 2;
            else if (id.Equals(new Guid("{E65D939B-046E-4647-A9CF-F75FE37BE7C8}")))
                return 3;
            else
                return 1;
        }

        /// <summary>
        /// Gibt das Guid zur alten Id der Batteriebauform zurück
        /// </summary>
        /// <param name="oldId"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static Guid GetGuidForIntId(int oldId)
        {
            // Ids outside 1 to 3 throw; when adding an entry, extend both methods together.
            switch (oldId)
            {
                case 1:
                    return Guid.Parse("{ACF68AC9-66BE-46B6-AF65-119B39BA08F4}");
                case 2:
                    return Guid.Parse("{FD0EF8D4-55B3-494D-ABE2-31055177B7FE}");
                case 3:
                    return Guid.Parse("{E65D939B-046E-4647-A9CF-F75FE37BE7C8}");
                default:
                    throw new Exception();
            }
        }

        #endregion
    }

    /// <summary>
    /// Same scheme for battery enclosures, with two known ids.
    /// </summary>
    public class BatteryFenceConstructionsNames
    {
        #region static
        /// <summary>
        /// Gibt die Id der Batterieeinhausung zurück
        /// Ist das Guid unbekannt, wird die Id auf 1 gesetzt
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static int GetIdForGuid(Guid id)
        {
            // Any other Guid falls back to 1.
            if (id.Equals(new Guid("{1C213BD4-8435-4919-8EC3-49774536566D}")))
                return 1;
            else if (id.Equals(new Guid("{5A136DB5-9DA1-4212-803B-AF486B33D714}")))
                return 2;
            else
                return 1;
        }

        /// <summary>
        /// Gibt das Guid zur alten Id der Batterieeinhausung zurück
        /// </summary>
        /// <param name="oldId"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static Guid GetGuidForIntId(int oldId)
        {
            // Only 1 and 2 map back; every other id throws.
            switch (oldId)
            {
                case 1:
                    return Guid.Parse("{1C213BD4-8435-4919-8EC3-49774536566D}");
                case 2:
                    return Guid.Parse("{5A136DB5-9DA1-4212-803B-AF486B33D714}");
                default:
                    throw new Exception();
            }
        }

        #endregion
    }

    /// <summary>
    /// Same scheme for battery norms, with two known ids.
    /// </summary>
    public class BatteryNormsNames
    {
        #region static
        /// <summary>
        /// Gibt die Id der Batterienorm zurück
        /// Ist das Guid unbekannt, wird die Id auf 1 gesetzt
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static int GetIdForBatteryNormGuid(Guid id)
        {
            // Any other Guid falls back to 1.
            if (id.Equals(new Guid("{8655CD94-3313-43D0-B1FE-7FDA2E61F633}")))
                return 1;
            else if (id.Equals(new Guid("{D991CB2C-7CD8-4A3E-B014-4B4FEE594E34}")))
                return 2;
            else
                return 1;
        }

        /// <summary>
        /// Gibt das Guid zur alten Id der Batterienorm zurück
        /// </summary>
        /// <param name="oldId"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static Guid GetGuidForBatteryNorm(int oldId)
        {
            // Only 1 and 2 map back; every other id throws.
            switch (oldId)
            {
                case 1:
                    return Guid.Parse("{8655CD94-3313-43D0-B1FE-7FDA2E61F633}");
                case 2:
                    return Guid.Parse("{D991CB2C-7CD8-4A3E-B014-4B4FEE594E34}");
                default:
                    throw new Exception();
            }
        }

        #endregion
    }

    /// <summary>
    /// Provides access to the <see cref="Dictionary{TKey,TValue}">dictionary</see> from <see cref="Guid"/> to <see cref="string"/> with Pv-CellTypeNames.
    /// </summary>
    public class PVCellTypNames : Dictionary<Guid, string>
    {
        /// <summary>
        /// Cell types of the photo plan, by the ids that <see cref="GetIdForCellTypeGuidForPhotoplan"/>
        /// returns (0 Si monocrystalline and unknown, 1 polycrystalline, 2 amorphous, 3 other,
        /// 4 EFG, 5 Apex, 6 Ribbon, 7 HIT, 8 CIS); amorphous cells get the layout that fits the
        /// module's side ratio. No cell type maps to the ids after 8.
        /// </summary>
        public enum EnumCellTyp
        {
            Konventionelle_Zelle_Standard = 0,
            Konventionelle_Zelle_Standard_Blau = 1,
            Amorph_Passend = 2,
            Speziell_reduziert = 3,
            quadratisch = 4,
            quadratisch_gehaftet = 5,
            narrow_rectangular = 6,
            Hocheffiziente_Zelle = 7,
            CIS_Zelle = 8,
            Energiedach = 9,
            Amorph = 10,
            Amorph_Passend_fx3 = 11
        }

        #region static
        /// <summary>
        /// Gibt die Id des CellTyps zurück
        /// Ist das Guid unbekannt, wird die Id auf 0
        /// gesetzt
        /// </summary>
        /// <param name="cellTypeId"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static int GetIdForCellTypeGuid(Guid cellTypeId)
        {
            //kristallin, Monokristallin, Silizium-Mono-kristallin
            if (cellTypeId.Equals(new Guid("{A1869E57-92D5-4c70-AD16-709815C87911}")))
                return 0;
            //Silizium polykristallin
            else if (cellTypeId.Equals(new Guid("{A1869E57-92D5-4c70-AD16-709815C87912}")))
                return 1;
            //Amorph, amorph-Silizium, Silizium, amorph
            else if (cellTypeId.Equals(new Guid("{A1869E57-92D5-4c70-AD16-709815C87913}")))
                return 2;
            //Sonstiges
            else if (cellTypeId.Equals(new Guid("{095DDFB6-CD64-41EC-88A4-F5F393182446}")))
                return 3;
            //EFG
            else if (cellTypeId.Equals(new Guid("{3F6292B7-D910-4D5F-A060-ABFDB36987D4}")))
                return 4;
            //Apex
            else if (cellTypeId.Equals(new Guid("{2DD5950E-91B2-44DB-8949-EF61FC37D740}")))
                return 5;
            //Ribbon
            else if (cellTypeId.Equals(new Guid("{1B0147B1-D4C5-4BD4-A020-2706CCCE7C4D}")))
                return 6;
            //HIT
            else if (cellTypeId.Equals(new Guid("{16229648-3503-4AE3-BCAF-D13E9C293C4A}")))
                return 7;
            //CIS
            else if (cellTypeId.Equals(new Guid("{19654AE3-7CC1-41B7-9597-7C08BA587C64}")))
                return 8;
            //CdTe
            else if (cellTypeId.Equals(new Guid("{6A6E922D-324A-41EF-8579-47987EFE43AF}")))
                return 9;
            //3-En-Amorph
            else if (cellTypeId.Equals(new Guid("{1A06C52A-AC06-4AC1-8700-6462EFAA357E}")))
                return 10;
            //Mikromorph
            else if (cellTypeId.Equals(new Guid("{C85E5D97-FBC7-4214-8C68-C787E51CD00A}")))
                return 11;
            //FehlerId
            else
                return 0;
        }

        /// <summary>
        /// Gibt die Id beim CellType beim Photoplan zurück
        /// </summary>
        /// <param name="cellTypeId"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static int GetIdForCellTypeGuidForPhotoplan(Guid cellTypeId) {
            //kristallin, Monokristallin, Silizium-Mono-kristallin
            if (cellTypeId.Equals(new Guid("{A1869E57-92D5-4c70-AD16-709815C87911}")))
                return 0;
            //Silizium polykristallin
            else if (cellTypeId.Equals(new Guid("{A1869E57-92D5-4c70-AD16-709815C87912}")))
                return 1;
            //Amorph, amorph-Silizium, Silizium, amorph
            else if (cellTypeId.Equals(new Guid("{A1869E57-92D5-4c70-AD16-709815C87913}")))
                return 2;
            //Sonstiges
            else if (cellTypeId.Equals(new Guid("{095DDFB6-CD64-41EC-88A4-F5F393182446}")))
                return 3;
            //EFG
            else if (cellTypeId.Equals(new Guid("{3F6292B7-D910-4D5F-A060-ABFDB36987D4}")))
                return 4;
            //Apex
            else if (cellTypeId.Equals(new Guid("{2DD5950E-91B2-44DB-8949-EF61FC37D740}")))
                return 5;
            //Ribbon
            else if (cellTypeId.Equals(new Guid("{1B0147B1-D4C5-4BD4-A020-2706CCCE7C4D}")))
                return 6;
            //HIT
            else if (cellTypeId.Equals(new Guid("{16229648-3503-4AE3-BCAF-D13E9C293C4A}")))
                return 7;
            //CIS
            else if (cellTypeId.Equals(new Guid("{19654AE3-7CC1-41B7-9597-7C08BA587C64}")))
                return 8;
            //FehlerId
            else
                return 0;
        }

        /// <summary>
        /// Gibt das Guid zur alten Id des PVCellType zurück
        /// </summary>
        /// <param name="oldCellTypeId"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static Guid GetGuidForCellType(int oldCellTypeId)
        {
            // Ids here start at 0 and run to 11, unlike the battery mappings which start at 1; the
            // constructor below relies on every id from 0 to 11 returning a distinct Guid.
            switch (oldCellTypeId)
            {
                case 0:
                    return Guid.Parse("{A1869E57-92D5-4c70-AD16-709815C87911}");
                case 1:
                    return Guid.Parse("{A1869E57-92D5-4c70-AD16-709815C87912}");
                case 2:
                    return Guid.Parse("{A1869E57-92D5-4c70-AD16-709815C87913}");
                case 3:
                    return Guid.Parse("{095DDFB6-CD64-41EC-88A4-F5F393182446}");
                case 4:
                    return Guid.Parse("{3F6292B7-D910-4D5F-A060-ABFDB36987D4}");
                case 5:
                    return Guid.Parse("{2DD5950E-91B2-44DB-8949-EF61FC37D740}");
                case 6:
                    return Guid.Parse("{1B0147B1-D4C5-4BD4-A020-2706CCCE7C4D}");
                case 7:
                    return Guid.Parse("{16229648-3503-4AE3-BCAF-D13E9C293C4A}");
                case 8:
                    return Guid.Parse("{19654AE3-7CC1-41B7-9597-7C08BA587C64}");
                case 9:
                    return Guid.Parse("{6A6E922D-324A-41EF-8579-47987EFE43AF}");
                case 10:
                    return Guid.Parse("{1A06C52A-AC06-4AC1-8700-6462EFAA357E}");
                case 11:
                    return Guid.Parse("{C85E5D97-FBC7-4214-8C68-C787E51CD00A}");
                default:
                    throw new Exception();
            }
        }
        #endregion

        /// <summary>
        /// Fills the dictionary with one localized name per cell type; the names come from the
        /// resource class, so their language depends on the current UI culture when the instance is
        /// built.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public PVCellTypNames()
            :
            base()
        {
            // Dictionary.Add throws on a duplicate key, so two ids that map to the same Guid would
            // make this constructor fail.
            Add(GetGuidForCellType(0), Localizations.Resource.RS_SiMonokristallin);
            Add(GetGuidForCellType(1), Localizations.Resource.RS_SiPolykristallin);
            Add(GetGuidForCellType(2), Localizations.Resource.RS_SiAmorph);
            Add(GetGuidForCellType(3), Localizations.Resource.RS_Sonstiges);
            Add(GetGuidForCellType(4), Localizations.Resource.RS_EFG);
            Add(GetGuidForCellType(5), Localizations.Resource.RS_Apex);
            Add(GetGuidForCellType(6), Localizations.Resource.RS_Ribbon);
            Add(GetGuidForCellType(7), Localizations.Resource.RS_HIT);
            Add(GetGuidForCellType(8), Localizations.Resource.RS_CIS);
            Add(GetGuidForCellType(9), Localizations.Resource.RS_CdTe);
            Add(GetGuidForCellType(10), Localizations.Resource.RS_TripleASi);
            Add(GetGuidForCellType(11), Localizations.Resource.RS_Microcrystalline);
        }                
    }
}
