/*
 * Imports PV module records read from a binary file into the database, adding only what is
 * missing. SynchronizDb reads all records. For each one it makes sure the manufacturer company
 * exists. If no PV module with the record's Id is stored yet, it creates one, links the company
 * and cell type, and copies the technical values through MapPVM. Existing modules are left
 * unchanged. Changes are saved per record, so an exception stops the run with false while records
 * saved before it stay in the database.
 */
using System;
using System.Linq;
using System.Data.Objects;
using QuareTix.PV.Contracts.Model;
using System.ComponentModel;
using System.Data.Common;
using System.Data;
using System.Data.Metadata;
using System.Data.Objects.DataClasses;
using QuareTix.PV.DB;
using QuareTix.PV.IoC;
using QuareTix.PV.Contracts;


namespace QuareTix.PV.DB.Version20
{
    /// <summary>
    /// Diese Klasse synchronisiert die aus der PVSOL2.x-BinDatei gelesenen PV-Modul Datensaetze mit
    /// dem PVSOL3.0-Datenbank 
    /// </summary>
    public class RecordToDbSynchronizer
    {
        /// <summary>
        /// Path handed to a new binary reader on each SynchronizDb call.
        /// </summary>
        private string binaryFileName;

        public RecordToDbSynchronizer(string binaryFileName)
        {
            this.binaryFileName = binaryFileName;
        }

        /// <summary>
        /// Copies the record's values onto a new module and gives fields the record does not carry
        /// fixed defaults: an empty description and short name, and false for the discontinued,
        /// corrupted, part-load, framed and horizontal mounting flags. Name, company and cell type
        /// are set by the caller, not here.
        /// </summary>
        private void MapPVM(Products_PVModule target, Pvsol20PvModul source)
        {
            target.Version = source.VersionDatensatz;
            target.IsCorrupted = false;
            target.Description = string.Empty;
            target.ShortName = string.Empty;
            target.Discontinued = false;

            target.SpecifiedOutputPower = source.P_Nenn;
            target.ModuleEfficiency = source.ETAstc;
            target.Height = source.hoehe;
            target.Width = source.breite;
            target.DepthOfPanel = source.Tiefe;
            target.WidthOfFrame = source.Rahmenbreite;

            target.ShortCircuitCurrent = source.ShortCircuitCurrent;
            target.OpenCircuitVoltage = source.OpenCircuitVoltage;
            target.VoltageCoefficient = source.UocTempDelta;
            target.CurrentCoefficient = source.dIscdT;
            target.MPP_Voltage = source.Umpp;
            target.MPP_Current = source.Impp;
            target.MaxSysVoltage = source.UmaxSys;

            target.AlphaAbsorption = source.alpha;
            target.OutputpowerCoefficient = source.EtaPerDegree;
            target.EpsilonEmisson = source.epsilon;

            target.Weight = source.ModMasse;
            target.ModCap = source.ModKap;
            target.IAM = source.Winkelk;
            target.Uoc2 = source.TTeillast_u0;
            target.Isc2 = source.TTeillast_i0;
            target.Umpp2 = source.TTeillast_umpptl;
            target.Impp2 = source.TTeillast_impptl;
            target.G2 = source.TTeillast_str;
            target.StandardPartLoadOperation = false;

            target.NegTolerance = source.toleranznegativ;
            target.PosTolerance = source.toleranzpositiv;
            target.OnlyTransformerInverter = source.NurTrafoWR;
            target.IncreaseU0 = source.ErhoehunLeerlaufProzent;
            target.CellCount = source.AnzahlZellen;
            target.DiodeCount = source.AnzahlDioden;

            target.StandardCellConnection = source.IstZellverschaltungSenkrecht;
            target.Framed = false;
            target.HorizontalMounting = false;
        }

        public bool SynchronizDb()
        {
            // The context is disposed when the method leaves, also on the false path from the
            // catch.
            using (PvDbContext context = IoCFactory.Resolve<PvDbContext>())
            {
                try
                {
                    var binaryReader = new Binary20Reader(this.binaryFileName);
                    var moduls = binaryReader.Read();

                    foreach (Pvsol20PvModul pvm in moduls)
                    {

                        // 1. Den Hersteller. Wenn es ihn nicht gibt muss davon ein Datensatz erstellt werden
                        if (context.CompanySet.FirstOrDefault(comp => comp.ID.Equals(pvm.HerstellerId)) == null)
                        {
                            var newCompany = context.NewCompany(pvm.HerstellerId);
                            newCompany.Name = pvm.HerstellerName;
                            newCompany.IsUserDefined = true;
                            // Saved right away because the company lookup for the module below
                            // queries the store, which does not return unsaved entities; later
                            // records of the same manufacturer would otherwise not find it either.
                            context.SaveChanges();
                        }
                        // 2. Gibt es schon ein PV-Modul mit dieser Id?
                        if (context.Products.OfType<Products_PVModule>().FirstOrDefault(mod => mod.ID.Equals(pvm.Id)) == null)
                        {
                            // Only missing modules are created; a module whose Id is already
                            // stored is skipped, not updated.
                            var newPVM = context.NewPvModule(pvm.Id);
                            // setze Hersteller

                            newPVM.Company = context.CompanySet.FirstOrDefault(comp => comp.ID.Equals(pvm.HerstellerId));
                            System.Guid id = QuareTix.PV.Contracts.Model.PVCellTypNames.GetGuidForCellType(pvm.zelltyp);
                            // The cell type is linked by setting the reference's key, so the cell
                            // type row is not loaded; the Guid comes from the record's zelltyp
                            // value.
                            System.Data.EntityKey key = new System.Data.EntityKey("PvDbContext.Pv_CellType", "Id", id);

                            newPVM.PV_CellTypeReference.EntityKey = key;
                            newPVM.Name = pvm.Typ;
                            newPVM.IsUserDefined = true;
                            this.MapPVM(newPVM, pvm);
                            context.SaveChanges();
                        }

                    }

                }
                catch (Exception)
                {
                    // Any failure, whether from reading the file or from the database, ends the
                    // whole import; nothing saved earlier is rolled back here.
                    return false;
                }

                return true;
            }
        }
    }
}
