/*
 * Copies version 2.0 PV modules and grid-connected inverters into the PvDbContext product tables,
 * and maps a version 2.0 inverter ID onto an inverter already in the database. Both import methods
 * return early when a product with the incoming ID exists. Otherwise they look up or create the
 * owning company, fill a new entity from the 2.0 fields and call SaveChanges. The company is saved
 * on its own before the product, so a later failure leaves the company row in place.
 * ChangeInvIDForParallelMode only runs queries, trying a chain of name matches and ending at
 * DBQuareTixDefaults.InvGridCon when none matches.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Common;
using QuareTix.PV.Contracts.Model;
using System.Data.Objects;
using System.Data;

namespace QuareTix.PV.DB
{
    /// <summary>
    /// Holds no state besides the context, so one instance can run several imports in sequence
    /// against the same unit of work.
    /// </summary>
    public class Version20Importer
    {
        /// <summary>
        /// Shared by all three methods; each SaveChanges here also commits whatever else is pending
        /// in this context.
        /// </summary>
        private readonly PvDbContext dbContext;

        /// <summary>
        /// Returns the ID of an inverter present in the database for a version 2.0 inverter ID,
        /// falling back to its 2.0 name from invDict when the ID itself is not found. invDict must
        /// hold an entry for id whenever no product has that ID, or the indexer throws
        /// KeyNotFoundException. Only this first lookup accepts user-defined products; every
        /// name-based step requires IsUserDefined to be false.
        /// </summary>
        public Guid ChangeInvIDForParallelMode(Guid id, Dictionary<Guid, string> invDict)
        {
            // prüft ob es das Objekt mit der angegebenen ID gibt
            var inv3 = dbContext.Products.OfType<Products_PVInvGridConn>().FirstOrDefault(p => p.ID.Equals(id));
            if (inv3 == null)
            {
                // wenn das nicht der Fall ist, wird versucht es an Hand des Namen zu finden
                // und dabei zu schauen, ob das Element nicht Benutzerdefiniert ist, da die User Objekte nicht wirklich geändert werden konnten
                var inv3mpp = dbContext.Products.OfType<Products_PVInvGridConn>().FirstOrDefault(p => p.Name.Equals(invDict[id]) && p.IsUserDefined.Value == false);
                if (inv3mpp != null)
                {
                    return inv3mpp.ID;
                }
                else
                {
                    //ist es Benutzerdefiniert, wird versucht ein Objekt mit gleichem Namen zu finden
                    var dbName = invDict[id].Split(new string[] { "[" }, StringSplitOptions.RemoveEmptyEntries)[0];
                    inv3mpp = dbContext.Products.OfType<Products_PVInvGridConn>().FirstOrDefault(p => p.Name.Equals(dbName) && p.IsUserDefined.Value == false);
                    if (inv3mpp != null)
                    {
                        return inv3mpp.ID;
                    }
                    else
                    {
                        //ist es myKarl kann es sein, dass das Objekt so ähnlich gelautet hat
                        dbName = invDict[id].Split(new string[] { "[MYKARL" }, StringSplitOptions.RemoveEmptyEntries)[0];
                        inv3mpp = dbContext.Products.OfType<Products_PVInvGridConn>().FirstOrDefault(p => p.Name.StartsWith(dbName) && p.IsUserDefined.Value == false);
                        if (inv3mpp != null)
                        {
                            return inv3mpp.ID;
                        }
                        else
                        {
                            //ist es Enget kann es sein, dass das Objekt so ähnlich gelautet hat
                            dbName = invDict[id].Split(new string[] { "[ENGET" }, StringSplitOptions.RemoveEmptyEntries)[0];
                            inv3mpp = dbContext.Products.OfType<Products_PVInvGridConn>().FirstOrDefault(p => p.Name.StartsWith(dbName) && p.IsUserDefined.Value == false);
                            if (inv3mpp != null)
                            {
                                return inv3mpp.ID;
                            }
                            else
                            {
                                //ist es ExoCal kann es sein, dass das Objekt so ähnlich gelautet hat
                                dbName = invDict[id].Split(new string[] { "[EXOCAL" }, StringSplitOptions.RemoveEmptyEntries)[0];
                                inv3mpp = dbContext.Products.OfType<Products_PVInvGridConn>().FirstOrDefault(p => p.Name.StartsWith(dbName) && p.IsUserDefined.Value == false);
                                if (inv3mpp != null)
                                {
                                    return inv3mpp.ID;
                                }
                                else
                                {
                                    //ist es LTI kann es sein, dass das Objekt so ähnlich gelautet hat
                                    dbName = invDict[id].Split(new string[] { "[LTI" }, StringSplitOptions.RemoveEmptyEntries)[0];
                                    inv3mpp = dbContext.Products.OfType<Products_PVInvGridConn>().FirstOrDefault(p => p.Name.StartsWith(dbName) && p.IsUserDefined.Value == false);
                                    if (inv3mpp != null)
                                    {
                                        return inv3mpp.ID;
                                    }
                                    else
                                    {
                                        //ist es Steca kann es sein, dass das Objekt so ähnlich gelautet hat
                                        dbName = invDict[id].Split(new string[] { "[STECA" }, StringSplitOptions.RemoveEmptyEntries)[0];
                                        inv3mpp = dbContext.Products.OfType<Products_PVInvGridConn>().FirstOrDefault(p => p.Name.StartsWith(dbName) && p.IsUserDefined.Value == false);
                                        if (inv3mpp != null)
                                        {
                                            return inv3mpp.ID;
                                        }
                                        else
                                        {
                                            // Reached when no step matched; the caller gets the
                                            // default inverter ID instead of an error, so an
                                            // unknown inverter is replaced without notice.
                                            return DBQuareTixDefaults.InvGridCon;
                                        }
                                    }
                                }
                            }


                        }

                    }
                }
            }
            else
            {
                // The ID exists as-is, user-defined or not, so no name matching is needed.
                return inv3.ID;
            }
        }

        public Version20Importer(PvDbContext context)
        {
            dbContext = context;
        }

        /// <summary>
        /// Imports one version 2.0 module only when it is user-defined and its ID is not yet among
        /// the products; otherwise nothing changes. IsUserDefined is read with .Value, so a null
        /// there throws InvalidOperationException.
        /// </summary>
        public void ImportPVModule20(Version20.PV_Module mod20)
        {
            //Benutzerdefinierte Module importieren

            if (!mod20.IsUserDefined.Value)
                return;

            //Prüfen, ob es das Modul bereits gibt
            if (dbContext.HasProduct<Products_PVModule>(mod20.ID))
                return;

            //Neues Modul in der DB erzeugen
            var module = dbContext.NewPvModule(mod20.ID);
            module.IsUserDefined = true;
            module.Name = mod20.Name;

            //Prüfen ob es die Company bereits gibt
            var comp = dbContext.CompanySet.FirstOrDefault(p => p.ID.Equals(mod20.Company.ID));
            if (comp == null)
            {
                //neue Company erzeugen
                comp = dbContext.NewCompany(mod20.Company.ID);
                comp.Name = mod20.Company.Name;
                comp.IsUserDefined = true;
                // Saved at once, before the module is complete, so the company persists even if
                // the module import fails later.
                dbContext.SaveChanges();
            }
            module.Company = comp;

            //Zelltype setzen
            Guid zell_id = PVCellTypNames.GetGuidForCellType(mod20.PV_CellTyp.ID);
            // Sets the cell type through an EntityKey on the reference instead of loading the cell
            // type entity. The key names the entity set and the ID mapped by PVCellTypNames, and
            // the row is neither loaded nor checked here.
            EntityKey ze_key = new EntityKey("PvDbContext.PV_CellTypeSet", "ID", zell_id);
            module.PV_CellTypeReference.EntityKey = ze_key;

            //Product Attributes setzen
            module.Version = mod20.Version;
            module.IsCorrupted = mod20.IstBeschaedigt;
            module.CreatedAt = mod20.CreatedAt;
            module.UpdatedAt = mod20.UpdatedAt;
            module.CreatedBy = mod20.CreatedBy;
            module.UpdatedBy = mod20.UpdatedBy;
            // Text fields that 2.0 does not carry are set to empty strings, and every imported
            // module is marked discontinued.
            module.Description = "";
            module.ShortName = "";
            module.Discontinued = true;

            dbContext.Products.AddObject(module);

            //PVModulthings
            module.SpecifiedOutputPower = mod20.Nennleistung;
            module.ModuleEfficiency = mod20.Modulwirkungsgrad;
            module.Height = mod20.Hoehe;
            module.Width = mod20.Breite;
            module.DepthOfPanel = mod20.Tiefe;
            module.WidthOfFrame = mod20.Rahmenbreite;
            module.ShortCircuitCurrent = mod20.Kurzschlussstrom;
            module.OpenCircuitVoltage = mod20.Leerlaufspannung;
            module.VoltageCoefficient = mod20.Spannungskoeffizient;
            module.CurrentCoefficient = mod20.Stromkoeffizient;
            module.MPP_Voltage = mod20.Spannung_im_MPP;
            module.MPP_Current = mod20.Strom_im_MPP;
            module.MaxSysVoltage = mod20.Max_Systemspannung;
            module.AlphaAbsorption = mod20.Alpha;
            module.OutputpowerCoefficient = mod20.Leistungskoeffizient;
            module.EpsilonEmisson = mod20.Epsilon;
            module.Weight = mod20.Gewicht;
            // wird später eingemischt
            module.ModCap = mod20.ModKap;
            module.IAM = mod20.Winkelk;

            // wird in der 2.0 nicht benutzt, wird auch nicht eingetragen (leer lassen)
            module.Uoc2 = mod20.Uoc2;
            module.Isc2 = mod20.Isc2;
            module.Umpp2 = mod20.Umpp2;
            module.Impp2 = mod20.Impp2;
            module.G2 = mod20.G2;

            // Sonstige Variablen
            module.Version = mod20.Version;
            module.StandardPartLoadOperation = mod20.MitStandardteillastverhalten;
            module.NegTolerance = (int?)mod20.NegProz;
            module.PosTolerance = (int?)mod20.PosProz;
            module.OnlyTransformerInverter = mod20.NurTrafoWR;
            module.IncreaseU0 = mod20.Erhoehung_U0;
            module.CellCount = mod20.AnzahlZellen;
            module.DiodeCount = mod20.AnzahlDioden;
            module.StandardCellConnection = mod20.IstStandardZellverschaltung;

            // Module in der Version 2.0 werden immer nicht gerahmt und vor das Dach montiert
            module.Framed = false;
            module.HorizontalMounting = false;

            dbContext.AddToProducts(module);
            // One SaveChanges writes the module with all the fields set above.
            dbContext.SaveChanges();
        }

        /// <summary>
        /// Imports one 2.0 inverter unless its ID already exists. Unlike modules, catalogue
        /// inverters are imported too, and the stored IsUserDefined flag is taken from the 2.0
        /// object.
        /// </summary>
        public void ImportInv20(Version20.PV_InvGridConn inv20)
        {
            // Prüfen, ob es den Wechselrichter bereits gibt
            if (dbContext.HasProduct<Products_PVInvGridConn>(inv20.ID))
                return;

            var inv = dbContext.NewPV_InvGridConn(inv20.ID);
            // besser so als false
            inv.IsUserDefined = true;
            // Name übernehmen (ggf. wird Name von landendem Objekt verwendet)
            inv.Name = inv20.Name;
            // wird benötigt, um das Objekt wirklich später importieren zu können
            inv.IsUserDefined = inv20.IsUserDefined;

            // Kopieren der Company in die Produkt liste, falls sie noch nicht vorhanden ist
            var comp = dbContext.CompanySet.FirstOrDefault(p => p.ID.Equals(inv20.Company.ID));
            if (comp == null)
            {
                comp = dbContext.NewCompany(inv20.Company.ID);
                comp.Name = inv20.Company.Name;
                comp.IsUserDefined = true;
                dbContext.SaveChanges();
            }
            inv.Company = comp;

            // Initalisierung der Variablen aus version 2.0
            inv.EtaCEC = -1;
            inv.EtaEU = -1;
            inv.ParalellOperating = 0;
            inv.MinWireCrossSectionDC = -1;
            inv.MaxWireCrossSectionDC = -1;
            inv.DC_IsolationSwitch = false;
            inv.IP_ProtectionClass = "";
            inv.MinWireCrossSectionAC = -1;
            inv.MaxWireCrossSectionAC = -1;

            // Setzen der Variablen aus Version 2.0. die auch in der Version 3.0 benötigt werden
            inv.AC_PowerRating = inv20.Nennleistung_AC;
            inv.DC_PowerRating = inv20.Nennleistung_DC;
            inv.MaxAC_Power = inv20.MaxLeistung_AC;
            inv.FeedInFrom = inv20.Einspeisung_ab_kw ;
            inv.StandbyConsumption = inv20.Standby_Verbrauch;
            inv.NightConsumption = inv20.Nacht_Verbrauch;
            inv.MatchingEtaMPP20 = inv20.Eta_MPP_20;
            inv.MatchingEtaMPP100 = inv20.Eta_MPP_100;
            inv.MaxInputVoltageDC = inv20.MaxSpannung_DC;
            inv.MaxCurrentDC = inv20.MaxStrom_DC;
            inv.NominalVoltageDC = inv20.Nennspannung_DC;

            // Wirkungsgrad anpassen
            InvEfficiencyPoint effPoint = InvEfficiencyPoint.CreateInvEfficiencyPoint(Guid.NewGuid());
            effPoint.Products_PVInvGridConns = inv;
            effPoint.EtaX = 5;
            effPoint.EtaY = inv20.C5;
            dbContext.InvEfficiencyPointSet.AddObject(effPoint);

            effPoint = InvEfficiencyPoint.CreateInvEfficiencyPoint(Guid.NewGuid());
            effPoint.Products_PVInvGridConns = inv;
            effPoint.EtaX = 10;
            effPoint.EtaY = inv20.C10;
            dbContext.InvEfficiencyPointSet.AddObject(effPoint);

            effPoint = InvEfficiencyPoint.CreateInvEfficiencyPoint(Guid.NewGuid());
            effPoint.Products_PVInvGridConns = inv;
            effPoint.EtaX = 20;
            effPoint.EtaY = inv20.C20;
            dbContext.InvEfficiencyPointSet.AddObject(effPoint);

            effPoint = InvEfficiencyPoint.CreateInvEfficiencyPoint(Guid.NewGuid());
            effPoint.Products_PVInvGridConns = inv;
            effPoint.EtaX = 30;
            effPoint.EtaY = inv20.C30;
            dbContext.InvEfficiencyPointSet.AddObject(effPoint);

            effPoint = InvEfficiencyPoint.CreateInvEfficiencyPoint(Guid.NewGuid());
            effPoint.Products_PVInvGridConns = inv;
            effPoint.EtaX = 50;
            effPoint.EtaY = inv20.C50;
            dbContext.InvEfficiencyPointSet.AddObject(effPoint);

            effPoint = InvEfficiencyPoint.CreateInvEfficiencyPoint(Guid.NewGuid());
            effPoint.Products_PVInvGridConns = inv;
            effPoint.EtaX = 100;
            effPoint.EtaY = inv20.C100;
            dbContext.InvEfficiencyPointSet.AddObject(effPoint);

            // Anzahl der Phasen 
            inv.NumberOfPhases = inv20.Anzahl_Einspeisephasen;
            // Trafolos is the 2.0 transformerless flag, so it is negated to fill WithTransformer.
            inv.WithTransformer = !inv20.Trafolos;

            // übernehmen von beigemischten eigenschaften (Wirkungsgradänderung mit einem Eingang, mpp)
            inv.ChangeOfEtaDependentOnVoltage = inv20.Aenderung_des_WR_eta_Eingangsspannung;
            inv.DC_InputCount = inv20.Anzahl_DC_Eingaenge;
            // One InvMPP is created per tracker, each with the same per-tracker limits and a
            // position counting up from 0; a count of 2 gives positions 0 and 1. A count of zero
            // or less creates none.
            int mppCount = Convert.ToInt32(inv20.Anzahl_MPP_Tracker);
            for (int i = 0; i < mppCount; i++)
            {
                var mpp = InvMPP.CreateInvMPP(Guid.NewGuid());
                inv.InvMPP.Add(mpp);
                mpp.MaxCurrentPerMPP_Tracker = inv20.Multistring_maximaler_Strom_eingang;
                mpp.MaxPowerPerMPP_Tracker = inv20.Multistring_maximale_Leistung_pro_Eingang;
                mpp.U_MPP_Min = inv20.U_MPP_Min;
                mpp.U_MPP_Max = inv20.U_MPP_Max;

                mpp.Postion = i;

                dbContext.AddToInvMPPs(mpp);
            }
            inv.MaxDC_Power = inv20.Max_DC_Eingangsleistung;

            // Product Attributes
            inv.Version = inv20.Version;
            inv.IsCorrupted = inv20.IstBeschaedigt;
            inv.CreatedAt = inv20.CreatedAt;
            inv.UpdatedAt = inv20.UpdatedAt;
            inv.CreatedBy = inv20.CreatedBy;
            inv.UpdatedBy = inv20.UpdatedBy;
            inv.Description = "";
            inv.ShortName = "";
            // As with modules, the imported inverter is marked discontinued and its description
            // and short name are left empty.
            inv.Discontinued = true;

            dbContext.AddToProducts(inv);

            // This single SaveChanges writes the inverter, its efficiency points and its MPP
            // trackers together.
            dbContext.SaveChanges();
        }
    }
}
