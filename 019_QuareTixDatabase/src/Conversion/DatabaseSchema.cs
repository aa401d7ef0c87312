using System;
using System.Collections.Generic;
using System.Data.SqlServerCe;

namespace QuareTix.Database.Conversion
{
    /// <summary>
    /// Checks if Schema is present and add/rename/etc. columns and tables as needed.
    /// </summary>
    public static class DatabaseSchemaConverter
    {
        /// <summary>
        /// Database schema version in the very first released version.
        /// In DatabaseUpdates the schema is 1.
        /// </summary>
        private const int VeryFirstSchemaVersion = 2;

        /// <summary>
        /// Maps converter method to applied version.
        /// This way it will be easy to add future database schema changes/migrations.
        /// </summary>
        private static readonly IDictionary<int, ConvertMethod> ConverterMethods =
            new Dictionary<int, ConvertMethod>
                {
                    {3, ConvertSchemaToVersion_03},
                    {4, ConvertSchemaToVersion_04},
                    {5, ConvertSchemaToVersion_05},
                    {6, ConvertSchemaToVersion_06},
                    {7, ConvertSchemaToVersion_07},
                    {8, ConvertSchemaToVersion_08},
                    {9, ConvertSchemaToVersion_09},
                    {10, ConvertSchemaToVersion_10},
                    {11, ConvertSchemaToVersion_11},
                    {12, ConvertSchemaToVersion_12},
                    {13, ConvertSchemaToVersion_13},
                    {14, ConvertSchemaToVersion_14}
                };

        /// <summary>
        /// Delegate to (static) update conversion method.
        /// </summary>
        /// <param name="connectionString">
        /// The database connection string.
        /// </param>
        /// <param name="stdOut">
        /// Status stream. e.g. Console
        /// </param>
        private delegate void ConvertMethod(string connectionString, System.IO.TextWriter stdOut);

        /// <summary>
        /// Returns the current database schema version. 
        /// This is related to the total number of database converter methods. 
        /// </summary>
        /// <returns> 
        /// database schema version.
        /// </returns>
        public static int CurrentSchemaVersion()
        {
            // Every converter adds exactly one version, so the current version is the first
            // released version (2) plus the number of converters; with twelve converters that is
            // 14. Keys in ConverterMethods must therefore run without gaps from 3 upward, or a
            // migration step will be missing.
            return VeryFirstSchemaVersion + ConverterMethods.Count;
        }

        /// <summary>
        /// Checks database schema version and migrates it as needed.
        /// </summary>
        /// <param name="connectionString">
        /// Database connection string.
        /// </param>
        /// <param name="stdOut">
        /// Status stream. e.g. Console
        /// </param>
        public static void MigrateDatabase(string connectionString, System.IO.TextWriter stdOut)
        {
            // The schema version is read once; the loop then counts up locally instead of reading
            // it back from the database after each step.
            var dbSchemaVersion = new DatabaseInfo(connectionString).SchemaVersion;
            var schemaVers = CurrentSchemaVersion();
            // Steps run one at a time in ascending order, e.g. a database at version 9 runs
            // converters 10, 11, 12, 13 and 14. A database already at or above the current version
            // runs nothing.
            while (dbSchemaVersion < schemaVers)
            {
                dbSchemaVersion++;
                // Each converter must leave the stored version at its own number, because
                // SetDatabaseSchemaVersion only matches the row holding the previous version. If a
                // step throws, the loop stops and the database keeps the last version it reached.
                ConverterMethods[dbSchemaVersion].Invoke(connectionString, stdOut);
            }
        }

        #region Converter methods. See TSOL_Database company reposiory for DDL-SQL-statements and more.

        #region 09/2017

        /// <summary>
        /// This converter method handles all schema changes  
        /// from schema version 11 to schema version 12.
        /// 
        /// New: Nothing.
        /// </summary>
        /// <see cref="MigrateDatabase"/>
        private static void ConvertSchemaToVersion_12(string connectionString, System.IO.TextWriter stdOut)
        {
            // No schema change here, but the version is still stepped so that later converters
            // find the row at 12.
            SetDatabaseSchemaVersion(connectionString, 12, "reserved");
        }

        /// <summary>
        /// This converter method handles all schema changes  
        /// from schema version 12 to schema version 13.
        /// 
        /// New: job finished, no changes.
        /// </summary>
        /// <see cref="MigrateDatabase"/>
        private static void ConvertSchemaToVersion_13(string connectionString, System.IO.TextWriter stdOut)
        {
            SetDatabaseSchemaVersion(connectionString, 13, "reserved");
        }

        /// <summary>
        /// This converter method handles all schema changes  
        /// from schema version 13 to schema version 14.
        /// 
        /// New: Added 2 tables [Collector_Fresnelkollektoren] and [Collector_Parabolrinnenkollektoren]
        /// </summary>
        /// <see cref="MigrateDatabase"/>
        private static void ConvertSchemaToVersion_14(string connectionString, System.IO.TextWriter stdOut)
        {
            // Order matters: the tables are created before the version is set, so a failure leaves
            // the version at 13 and the step runs again. The existence checks inside make a rerun
            // harmless.
            AddTableFresnelCollectors(connectionString, stdOut, 14);
            AddTableParabolrinnenCollectors(connectionString, stdOut, 14);
            SetDatabaseSchemaVersion(connectionString, 14, "Added: Fresnel- and Parabolcollectors.");
        }

        #endregion

        #region 09/2017

        /// <summary>
        /// Adds table [Collector_Fresnelkollektoren]
        /// </summary>
        /// <param name="connectionString">
        /// Database connection string.
        /// </param>
        /// <param name="stdOut">
        /// Status stream. e.g. Console
        /// </param>
        /// <param name="targetDBSchemaVersion">
        /// target database schema version (1.3, 2.x)
        /// </param>
        private static void AddTableFresnelCollectors(string connectionString, System.IO.TextWriter stdOut, int targetDBSchemaVersion)
        {
            // Each helper opens its own connection and disposes it before the next helper or
            // SetDatabaseSchemaVersion runs. The steps are not wrapped in one transaction.
            using (SqlCeConnection sqlCeConnection = new SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                // If database has been migrated to 2.0 the table will still exist and nothing is to do
                if (DatabaseSchema.TableExists(sqlCeConnection, "Collector_Fresnelkollektoren"))
                    return;

                using (SqlCeCommand sqlCmd = sqlCeConnection.CreateCommand())
                {
                    //// from TSOL_Data.script
                    sqlCmd.CommandText =
                        "create table Collector_Fresnelkollektoren (ID uniqueidentifier,AnzahlRoehren int,DickeDaemmung float,AbdeckungGlasartID int,Stillstandstemperatur float,IamDiffus float,Iaml0 float,Iaml1 float,Iaml2 float,Iaml3 float,Iaml4 float,Iaml5 float,Iaml6 float,Iaml7 float,Iaml8 float,Iaml9 float,Iaml10 float,Iaml11 float,Iaml12 float,Iaml13 float,Iaml14 float,Iaml15 float,Iaml16 float,Iaml17 float,Iaml18 float,Iamq0 float,Iamq1 float,Iamq2 float,Iamq3 float,Iamq4 float,Iamq5 float,Iamq6 float,Iamq7 float,Iamq8 float,Iamq9 float,Iamq10 float,Iamq11 float,Iamq12 float,Iamq13 float,Iamq14 float,Iamq15 float,Iamq16 float,Iamq17 float,Iamq18 float,constraint PK_Fresnelkollektoren_ID primary key (ID),constraint FK_Fresnelkollektoren_ID foreign key (ID) references Collector_Kollektoren(ID) on delete cascade,constraint FK_Fresnelkollektoren_AbdeckungGlasartID foreign key (AbdeckungGlasartID) references Collector_AbdeckungGlasarten(ID) on delete set null)";
                    sqlCmd.ExecuteNonQuery();
                    stdOut.WriteLine(
                        String.Format(
                            "Migration: Added table Collector_Fresnelkollektoren for database version {0}.",
                            targetDBSchemaVersion));
                }
            }
        }

        /// <summary>
        /// Adds table [Collector_Parabolrinnenkollektoren]
        /// </summary>
        /// <param name="connectionString">
        /// Database connection string.
        /// </param>
        /// <param name="stdOut">
        /// Status stream. e.g. Console
        /// </param>
        /// <param name="targetDBSchemaVersion">
        /// target database schema version (1.3, 2.x)
        /// </param>
        private static void AddTableParabolrinnenCollectors(string connectionString, System.IO.TextWriter stdOut, int targetDBSchemaVersion)
        {
            using (SqlCeConnection sqlCeConnection = new SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                // If database has been migrated to 2.0 the table will still exist and nothing is to do
                if (DatabaseSchema.TableExists(sqlCeConnection, "Collector_Parabolrinnenkollektoren"))
                    return;

                using (SqlCeCommand sqlCmd = sqlCeConnection.CreateCommand())
                {
                    //// from TSOL_Data.script
                    sqlCmd.CommandText =
                        "create table Collector_Parabolrinnenkollektoren (ID uniqueidentifier,AnzahlRoehren int,DickeDaemmung float,AbdeckungGlasartID int,Stillstandstemperatur float,IamDiffus float,Iaml0 float,Iaml1 float,Iaml2 float,Iaml3 float,Iaml4 float,Iaml5 float,Iaml6 float,Iaml7 float,Iaml8 float,Iaml9 float,Iaml10 float,Iaml11 float,Iaml12 float,Iaml13 float,Iaml14 float,Iaml15 float,Iaml16 float,Iaml17 float,Iaml18 float,Iamq0 float,Iamq1 float,Iamq2 float,Iamq3 float,Iamq4 float,Iamq5 float,Iamq6 float,Iamq7 float,Iamq8 float,Iamq9 float,Iamq10 float,Iamq11 float,Iamq12 float,Iamq13 float,Iamq14 float,Iamq15 float,Iamq16 float,Iamq17 float,Iamq18 float,constraint PK_Parabolrinnenkollektoren_ID primary key (ID),constraint FK_Parabolrinnenkollektoren_ID foreign key (ID) references Collector_Kollektoren(ID) on delete cascade,constraint FK_Parabolrinnenkollektoren_AbdeckungGlasartID foreign key (AbdeckungGlasartID) references Collector_AbdeckungGlasarten(ID) on delete set null)";
                    sqlCmd.ExecuteNonQuery();
                    stdOut.WriteLine(
                        String.Format(
                            "Migration: Added table Collector_Parabolrinnenkollektoren for database version {0}.",
                            targetDBSchemaVersion));
                }
            }
        }

        #endregion

        #region 09/2017

        /// <summary>
        /// This converter method handles all schema changes  
        /// from schema version 10 to schema version 11.
        /// 
        /// Renamed Systemtemplates.TemplateTag to SystemTemplates.DataAllgClassname
        /// </summary>
        /// <see cref="MigrateDatabase"/>
        private static void ConvertSchemaToVersion_11(string connectionString, System.IO.TextWriter stdOut)
        {
            // Run before setting version 11 so that the rename is finished before the version
            // number claims it.
            RenameTemlateTagToDataAllgClassnameColumn(connectionString, stdOut, 11);
            SetDatabaseSchemaVersion(connectionString, 11, "Renamed Systemtemplates.TemplateTag to SystemTemplates.DataAllgClassname.");
        }

        #endregion

        #region 06/2017

        /// <summary>
        /// This converter method handles all schema changes  
        /// from schema version 9 to schema version 10.
        /// 
        /// Add Columns Common_SystemTemplates.[Kombispeicher, Grossanlage, Waermepumpenanlage, HelpContextID]
        /// </summary>
        /// <see cref="MigrateDatabase"/>
        private static void ConvertSchemaToVersion_10(string connectionString, System.IO.TextWriter stdOut)
        {
            AddMoreTemplateIdentifierColumns(connectionString, stdOut, 10);
            AddProductHelpContextIDColumn(connectionString, stdOut, 10);
            SetDatabaseSchemaVersion(connectionString, 10, "Products.HelpContextID and SystemTemplates.[TemplateFeature, NameTSOL5_0 + CompanyLogo] added.");
        }

        #endregion

        #region 05/2017

        /// <summary>
        /// This converter method handles all schema changes  
        /// from schema version 8 to schema version 9.
        /// 
        /// Replaced col LastUpdateRunAt with LastDatabaseRebuildAt.
        /// </summary>
        /// <see cref="MigrateDatabase"/>
        private static void ConvertSchemaToVersion_09(string connectionString, System.IO.TextWriter stdOut)
        {
            ReplaceColumnInDatabaseUpdateTable(connectionString, stdOut, 9);
            SetDatabaseSchemaVersion(connectionString, 9, string.Empty);
        }

        #endregion

        #region 05/2017

        /// <summary>
        /// This converter method handles all schema changes  
        /// from schema version 7 to schema version 8.
        /// 
        /// New column Heatpump_Waermepumpen.AusBAFAListe
        /// New column Heatpump_Waermepumpen.BAFAListeErstelltAm
        /// New column Common_Products.ReadyForSimulation
        /// </summary>
        /// <see cref="MigrateDatabase"/>
        private static void ConvertSchemaToVersion_08(string connectionString, System.IO.TextWriter stdOut)
        {
            AddBAFAColumns(connectionString, stdOut, 8);
            AddReadyForSimulationColumn(connectionString, stdOut, 8);
            SetDatabaseSchemaVersion(connectionString, 8, string.Empty);
        }

        #endregion

        #region 05/2017
        /// <summary>
        /// This converter method handles all schema changes  
        /// from schema version 6 to schema version 7.
        /// 
        /// New column Common_SystemTemplates.TemplateTag
        /// </summary>
        /// <see cref="MigrateDatabase"/>
        private static void ConvertSchemaToVersion_07(string connectionString, System.IO.TextWriter stdOut)
        {
            AddColumnTemplateTag(connectionString, stdOut, 7);
            SetDatabaseSchemaVersion(connectionString, 7, string.Empty);
        }
        #endregion

        #region Resulting: 02/2017
        /// <summary>
        /// This converter method handles all schema changes  
        /// from schema version 5 to schema version 6.
        /// 
        /// Altered table DatabaseUpdates.
        /// </summary>
        /// <see cref="MigrateDatabase"/>
        private static void ConvertSchemaToVersion_06(string connectionString, System.IO.TextWriter stdOut)
        {
            AlterDatabaseUpdateTable(connectionString, stdOut, 6);
            SetDatabaseSchemaVersion(connectionString, 6, string.Empty);
        }
        #endregion

        #region Schema versions 3 to 5
        /// <summary>
        /// This converter method handles all schema changes  
        /// from schema version 4 to schema version 5.
        /// </summary>
        /// <see cref="MigrateDatabase"/>
        private static void ConvertSchemaToVersion_05(string connectionString, System.IO.TextWriter stdOut)
        {
            AlterWaermepumpenTabellen(connectionString, stdOut, 5);
            SetDatabaseSchemaVersion(connectionString, 5, string.Empty);
        }

        /// <summary>
        /// This converter method handles all schema changes  
        /// from schema version 3 to schema version 4.
        /// </summary>
        /// <see cref="MigrateDatabase"/>
        private static void ConvertSchemaToVersion_04(string connectionString, System.IO.TextWriter stdOut)
        {
            AddTableWPEinsatzgrenzen(connectionString, stdOut, 4);
            SetDatabaseSchemaVersion(connectionString, 4, string.Empty);
        }

        /// <summary>
        /// This converter method handles all schema changes  
        /// from schema version 2 to schema version 3.
        /// </summary>
        /// <see cref="MigrateDatabase"/>
        private static void ConvertSchemaToVersion_03(string connectionString, System.IO.TextWriter stdOut)
        {
            AddColumnDrainback(connectionString, stdOut, 3);
            AlterColumnWPKaeltemittel(connectionString, stdOut, 3);
            SetDatabaseSchemaVersion(connectionString, 3, string.Empty);
        }
        #endregion

        #region Methods for updating DB-schema

        /// <summary>
        /// Sets the database schema version of the given connnection.
        /// </summary>
        /// <param name="connectionString">
        /// Database connection string.
        /// </param>
        /// <param name="schemaVersion">
        /// Database schema version. 
        /// </param>
        /// <param name="schemaChanges">
        /// Description what has been changed. Empty string possible.
        /// </param>
        private static void SetDatabaseSchemaVersion(string connectionString, int schemaVersion, string schemaChanges)
        {
            using (var sqlCeConnection = new SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                // The version is matched against the previous one (e.g. 14 matches the row with
                // 13), so the update changes nothing unless the stored version is exactly one
                // below. The number comes from the converter code itself; the description is
                // passed as a parameter.
                var cmd = string.Format("update DatabaseUpdates set Version = {0}, Description = @description where Version = {0} - 1", schemaVersion);

                using (var sqlCmd = new SqlCeCommand(cmd, sqlCeConnection))
                {
                    // A null description is stored as an empty string, so the Description column
                    // never receives NULL from this method.
                    sqlCmd.Parameters.AddWithValue("@description", (object)schemaChanges ?? string.Empty);
                    sqlCmd.ExecuteNonQuery();
                }
            }
        }

        #region 06/2017

        /// <summary>
        /// Adds columns Common_SystemTemplates.[TemplateFeature, Kombispeicher, NameTSOL5_0, Grossanlage, Waermepumpenanlage]
        /// </summary>
        /// <param name="connectionString">
        /// Database connection string.
        /// </param>
        /// <param name="stdOut">
        /// Status stream. e.g. Console
        /// </param>
        /// <param name="targetDBSchemaVersion">
        /// target database schema version (1.3, 2.x)
        /// </param>
        private static void AddMoreTemplateIdentifierColumns(string connectionString, System.IO.TextWriter stdOut, int targetDBSchemaVersion)
        {
            using (SqlCeConnection sqlCeConnection = new SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                // Only TemplateFeature is checked. If it exists, all six columns are assumed to
                // exist and none are added.
                if (DatabaseSchema.ColumnExists(sqlCeConnection, "Common_SystemTemplates", "TemplateFeature"))
                    return;

                DatabaseSchema.AddColumns(
                    sqlCeConnection,
                    "Common_SystemTemplates",
                    new Dictionary<string, string>
                        {
                            { "TemplateFeature", "nvarchar(1024)" },
                            { "NameTSOL5_0", "nvarchar(255)" },
                            { "CompanyLogo", "nvarchar(1024)" },
                            { "Kombispeicher", "bit" },
                            { "Grossanlage", "bit" },
                            { "Waermepumpenanlage", "bit" }
                        });
                // The message names only two of the six columns added.
                stdOut.WriteLine(String.Format("Migration: Added columns TemplateFeature and CompanyLogo to table Common_SystemTemplates for database version {0}.", targetDBSchemaVersion));
            }
        }

        /// <summary>
        /// Adds columns Common_Products.[HelpContextID]
        /// </summary>
        /// <param name="connectionString">
        /// Database connection string.
        /// </param>
        /// <param name="stdOut">
        /// Status stream. e.g. Console
        /// </param>
        /// <param name="targetDBSchemaVersion">
        /// target database schema version (1.3, 2.x)
        /// </param>
        private static void AddProductHelpContextIDColumn(string connectionString, System.IO.TextWriter stdOut, int targetDBSchemaVersion)
        {
            using (SqlCeConnection sqlCeConnection = new SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                if (DatabaseSchema.ColumnExists(sqlCeConnection, "Common_Products", "HelpContextID"))
                    return;

                DatabaseSchema.AddColumns(
                    sqlCeConnection,
                    "Common_Products",
                        new Dictionary<string, string>
                        {
                            { "HelpContextID", "int" }
                        });
                stdOut.WriteLine(String.Format("Migration: Added column HelpContextID table Common_Products for database version {0}.", targetDBSchemaVersion));
            }
        }
        
        #endregion

        #region 09/2017
        /// <summary>
        /// Renames col TemplateTag to DataAllgClassname
        /// </summary>
        /// <param name="connectionString">
        /// Database connection string.
        /// </param>
        /// <param name="stdOut">
        /// Status stream. e.g. Console
        /// </param>
        /// <param name="targetDBSchemaVersion">
        /// target database schema version (1.3, 2.x)
        /// </param>
        private static void RenameTemlateTagToDataAllgClassnameColumn(string connectionString, System.IO.TextWriter stdOut, int targetDBSchemaVersion)
        {
            using (SqlCeConnection sqlCeConnection = new SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                // If database has been migrated to 2.0 colum is already replaced
                if (!DatabaseSchema.ColumnExists(sqlCeConnection, "Common_SystemTemplates", "TemplateTag"))
                    return;

                // Renaming is done as add, copy, drop. The new column must exist before the copy,
                // and the old column is dropped last so that its data is not lost.
                DatabaseSchema.AddColumns(
                    sqlCeConnection,
                    "Common_SystemTemplates",
                    new Dictionary<string, string>
                        {
                            { "DataAllgClassname", "nvarchar(1024)" }
                        });

                var cmd = "update Common_SystemTemplates set DataAllgClassname = TemplateTag";

                using (var sqlCmd = new SqlCeCommand(cmd, sqlCeConnection))
                {
                    sqlCmd.ExecuteNonQuery();
                }
                
                DatabaseSchema.DropColumns(
                    sqlCeConnection,
                    "Common_SystemTemplates",
                    new[] { "TemplateTag" });
                stdOut.WriteLine(String.Format("Migration: Renamed column TemplateTag to DataAllgClassname for database version {0}.", targetDBSchemaVersion));
            }
        }
        #endregion

        #region 05/2017
        /// <summary>
        /// Adds columns Common_SystemTemplates.[TemplateTag]
        /// </summary>
        /// <param name="connectionString">
        /// Database connection string.
        /// </param>
        /// <param name="stdOut">
        /// Status stream. e.g. Console
        /// </param>
        /// <param name="targetDBSchemaVersion">
        /// target database schema version (1.3, 2.x)
        /// </param>
        private static void AddColumnTemplateTag(string connectionString, System.IO.TextWriter stdOut, int targetDBSchemaVersion)
        {
            using (SqlCeConnection sqlCeConnection = new SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                if (DatabaseSchema.ColumnExists(sqlCeConnection, "Common_SystemTemplates", "TemplateTag"))
                    return;

                DatabaseSchema.AddColumns(
                    sqlCeConnection,
                    "Common_SystemTemplates",
                    new Dictionary<string, string>
                        {
                            { "TemplateTag", "nvarchar(1024)" }
                        });
                stdOut.WriteLine(String.Format("Migration: Added column TemplateTag to table Common_SystemTemplates for database version {0}.", targetDBSchemaVersion));
            }
        }
        #endregion

        #region 05/2017
        /// <summary>
        /// Adds columns Heatpump_Waermepumpen.[AusBAFAListe, BAFAListeErstelltAm]
        /// </summary>
        /// <param name="connectionString">
        /// Database connection string.
        /// </param>
        /// <param name="stdOut">
        /// Status stream. e.g. Console
        /// </param>
        /// <param name="targetDBSchemaVersion">
        /// target database schema version (1.3, 2.x)
        /// </param>
        private static void AddBAFAColumns(string connectionString, System.IO.TextWriter stdOut, int targetDBSchemaVersion)
        {
            using (SqlCeConnection sqlCeConnection = new SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                // Only AusBAFAListe is checked; BAFAListeErstelltAm is assumed to come and go with
                // it.
                if (DatabaseSchema.ColumnExists(sqlCeConnection, "Heatpump_Waermepumpen", "AusBAFAListe"))
                    return;

                DatabaseSchema.AddColumns(
                    sqlCeConnection,
                    "Heatpump_Waermepumpen",
                    new Dictionary<string, string>
                        {
                            { "AusBAFAListe", "bit" },
                            { "BAFAListeErstelltAm", "datetime" }
                        });
                stdOut.WriteLine(String.Format("Migration: Added columns AusBAFAListe and BAFAListeErstelltAm to table Heatpump_Waermepumpen for database version {0}.", targetDBSchemaVersion));
            }
        }
        #endregion

        #region 05/2017
        /// <summary>
        /// Adds columns Common_Products.ReadyForSimulation
        /// </summary>
        /// <param name="connectionString">
        /// Database connection string.
        /// </param>
        /// <param name="stdOut">
        /// Status stream. e.g. Console
        /// </param>
        /// <param name="targetDBSchemaVersion">
        /// target database schema version (1.3, 2.x)
        /// </param>
        private static void AddReadyForSimulationColumn(string connectionString, System.IO.TextWriter stdOut, int targetDBSchemaVersion)
        {
            using (SqlCeConnection sqlCeConnection = new SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                if (DatabaseSchema.ColumnExists(sqlCeConnection, "Common_Products", "ReadyForSimulation"))
                    return;

                DatabaseSchema.AddColumns(
                    sqlCeConnection,
                    "Common_Products",
                    new Dictionary<string, string>
                        {
                            { "ReadyForSimulation", "bit" }
                        });
                stdOut.WriteLine(String.Format("Migration: Added column ReadyForSimulation to table Common_Products for database version {0}.", targetDBSchemaVersion));
            }
        }
        #endregion

        #region 05/2017
        /// <summary>
        /// Adds columns LastDatabaseRebuildAt  and removes LastUpdateRunAt;
        /// </summary>
        /// <param name="connectionString">
        /// Database connection string.
        /// </param>
        /// <param name="stdOut">
        /// Status stream. e.g. Console
        /// </param>
        /// <param name="targetDBSchemaVersion">
        /// target database schema version (1.3, 2.x)
        /// </param>
        private static void ReplaceColumnInDatabaseUpdateTable(string connectionString, System.IO.TextWriter stdOut, int targetDBSchemaVersion)
        {
            using (SqlCeConnection sqlCeConnection = new SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                // If database has been migrated to 2.0 the column will still exist
                if (!DatabaseSchema.ColumnExists(sqlCeConnection, "DatabaseUpdates", "LastUpdateRunAt"))
                    return;

                DatabaseSchema.AddColumns(
                    sqlCeConnection,
                    "DatabaseUpdates",
                    new Dictionary<string, string>
                        {
                            { "LastDatabaseRebuildAt", "datetime" }
                        });

                // The copy must run before the drop, or the timestamps would be lost.
                var cmd = "update DatabaseUpdates set LastDatabaseRebuildAt = LastUpdateRunAt";
                using (var sqlCmd = new SqlCeCommand(cmd, sqlCeConnection))
                {
                    sqlCmd.ExecuteNonQuery();
                }

                DatabaseSchema.DropColumns(
                    sqlCeConnection,
                    "DatabaseUpdates",
                    new[] { "LastUpdateRunAt" });
                stdOut.WriteLine(String.Format("Migration: DatabaseUpdate table preprared for database version {0}.", targetDBSchemaVersion));
            }
        }
        #endregion

        #region Resulting: 02/2017
        /// <summary>
        /// Removes columns updateFromServerAt and 
        /// and adds columns LastUpdateRunAt  and MostRecentProductUpdateAt;
        /// </summary>
        /// <param name="connectionString">
        /// Database connection string.
        /// </param>
        /// <param name="stdOut">
        /// Status stream. e.g. Console
        /// </param>
        /// <param name="targetDBSchemaVersion">
        /// target database schema version (1.3, 2.x)
        /// </param>
        private static void AlterDatabaseUpdateTable(string connectionString, System.IO.TextWriter stdOut, int targetDBSchemaVersion)
        {
            using (SqlCeConnection sqlCeConnection = new SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                // If database has been migrated to 2.0 the table will still exist and nothing is to do
                if (!DatabaseSchema.ColumnExists(sqlCeConnection, "DatabaseUpdates", "updateFromServerAt"))
                    return;

                DatabaseSchema.DropColumns(
                    sqlCeConnection,
                    "DatabaseUpdates",
                    new[] { "updateFromServerAt" });

                DatabaseSchema.AddColumns(
                    sqlCeConnection,
                    "DatabaseUpdates",
                    new Dictionary<string, string>
                        {
                            { "LastUpdateRunAt", "datetime" },
                            { "MostRecentProductUpdateAt", "datetime" }
                        });
                stdOut.WriteLine(String.Format("Migration: DatabaseUpdate table preprared for database version {0}.", targetDBSchemaVersion));
            }
        }
        #endregion

        #region Heat pump tables
        /// <summary>
        /// Removes columns [VolStromNennLuft], [VolStromMaxLuft]. [VolStromMinLuft],
        /// [HeizkreisPumpeIntern], [HeizkreisPumpeTauschbar]. [HeizkreisPumpeElLeistung],
        /// [VolStromNennWasser], [VolStromMaxWasser], [VolStromMinWasser] from 
        /// table Heatpump_LuftWasserWaermepumpen and add similar columns to Heatpump_Waermepumpen;
        /// 
        /// Removes columns [VolStromNennSole], [VolStromMaxSole], [VolStromMinSole],
        /// [HeizkreisPumpeIntern], [HeizkreisPumpeTauschbar], [HeizkreisPumpeElLeistung],
        /// [VolStromNennWasser], [VolStromMaxWasser], [VolStromMinWasser] from 
        /// table Heatpump_SoleWasserWaermepumpen;
        ///  
        /// Alters table Heatpump_Waermepumpen by adding columns
        /// [VolumenstromNennQuelle], [VolumenstromMaxQuelle], [VolumenstromMinQuelle],
        /// [HeizkreisPumpeIntern], [HeizkreisPumpeTauschbar], [HeizkreisPumpeElLeistung],
        /// [VolumenstromNennSenke], [VolumenstromMaxSenke], [VolumenstromMinSenke]
        /// </summary>
        /// <param name="connectionString">
        /// Database connection string.
        /// </param>
        /// <param name="stdOut">
        /// Status stream. e.g. Console
        /// </param>
        /// <param name="targetDBSchemaVersion">
        /// target database schema version (4, 5)
        /// </param>
        private static void AlterWaermepumpenTabellen(string connectionString, System.IO.TextWriter stdOut, int targetDBSchemaVersion)
        {
            using (SqlCeConnection sqlCeConnection = new SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                // If database has been migrated to 1.3 the column VolumenstromNennQuelle already exists and nothing is to do
                if (!DatabaseSchema.ColumnExists(sqlCeConnection, "heatpump_waermepumpen", "VolumenstromNennQuelle"))
                {
                    // All three statements run only when the target column is missing. If a run
                    // fails halfway, dropping an already removed column will fail on the next
                    // attempt.
                    DatabaseSchema.DropColumns(
                        sqlCeConnection,
                        "Heatpump_LuftWasserWaermepumpen",
                        new[] { "VolStromNennLuft", "VolStromMaxLuft", "VolStromMinLuft", "HeizkreisPumpeIntern", "HeizkreisPumpeTauschbar", "HeizkreisPumpeElLeistung", "VolStromNennWasser", "VolStromMaxWasser", "VolStromMinWasser" });

                    DatabaseSchema.DropColumns(
                        sqlCeConnection,
                        "Heatpump_SoleWasserWaermepumpen",
                        new[] { "VolStromNennSole", "VolStromMaxSole", "VolStromMinSole", "HeizkreisPumpeIntern", "HeizkreisPumpeTauschbar", "HeizkreisPumpeElLeistung", "VolStromNennWasser", "VolStromMaxWasser", "VolStromMinWasser" });

                    DatabaseSchema.AddColumns(
                        sqlCeConnection,
                        "Heatpump_Waermepumpen", 
                        new Dictionary<string, string> 
                        { 
                            { "VolumenstromNennQuelle", "float" }, 
                            { "VolumenstromMaxQuelle", "float" }, 
                            { "VolumenstromMinQuelle", "float" }, 
                            { "HeizkreisPumpeIntern", "float" }, 
                            { "HeizkreisPumpeTauschbar", "float" }, 
                            { "HeizkreisPumpeElLeistung", "float" }, 
                            { "VolumenstromNennSenke", "float" }, 
                            { "VolumenstromMaxSenke", "float" }, 
                            { "VolumenstromMinSenke", "float" } 
                        });
                    stdOut.WriteLine(String.Format("Migration: Heatpump database base tables and child tables preprared for database version {0}.", targetDBSchemaVersion));
                }
            }
        }

        private static void AlterColumnWPKaeltemittel(string connectionString, System.IO.TextWriter stdOut, int targetDBSchemaVersion)
        {
            using (SqlCeConnection sqlCeConnection = new SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                if (DatabaseSchema.ColumnExists(sqlCeConnection, "Heatpump_Waermepumpen", "KaeltemittelID"))
                {
                    using (SqlCeCommand cmd = sqlCeConnection.CreateCommand())
                    {
                        // The foreign key must be dropped before its column, since a column that a
                        // constraint uses cannot be dropped.
                        cmd.CommandText = "alter table heatpump_waermepumpen drop constraint FK_Waermepumpen_KaeltemittelID";
                        cmd.ExecuteNonQuery();
                    }

                    // COmbine operation to replace columns. See: http://stackoverflow.com/questions/17083726/renaming-column-and-changing-type-of-other-column
                    DatabaseSchema.DropColumns(
                        sqlCeConnection,
                        "heatpump_waermepumpen",
                        new[] { "KaeltemittelID" });

                    // A drop followed by an add changes the column type; the old KaeltemittelID
                    // values are not carried over into Kaeltemittel.
                    DatabaseSchema.AddColumns(
                        sqlCeConnection,
                        "heatpump_waermepumpen",
                        new Dictionary<string, string>
                        {
                            { "Kaeltemittel", "nvarchar(255)" }
                        });

                    using (SqlCeCommand cmd = sqlCeConnection.CreateCommand())
                    {
                        // Creates the same table as AddTableWPEinsatzgrenzen. This method runs in
                        // step 3, so step 4 then finds the table present and skips creating it.
                        cmd.CommandText = "create table Heatpump_Einsatzgrenzen ( ID uniqueidentifier, Version int not null, Name nvarchar(255) not null, Description nvarchar(1024), UpdatedAt datetime not null, Userdefined bit not null, WaermepumpeID uniqueidentifier, Idx int, TGrenzQuelle float, TGrenzSenke float, constraint PK_Einsatzgrenzen_ID primary key (ID), constraint UQ_Einsatzgrenzen unique(Name, WaermepumpeID, Idx ), constraint FK_Einsatzgrenzen_WaermepumpeID foreign key (WaermepumpeID) references Heatpump_Waermepumpen(ID) on delete cascade)";
                        cmd.ExecuteNonQuery();
                    }
                    stdOut.WriteLine(String.Format("Migration: Heatpump database tables preprared for database version {0}.", targetDBSchemaVersion));
                }
            }
        }
        #endregion

        #region Drainback column
        /// <summary>
        /// Adds column Collector_Kollektoren.Drainback;
        /// </summary>
        /// <param name="connectionString">
        /// Database connection string.
        /// </param>
        /// <param name="stdOut">
        /// Status stream. e.g. Console
        /// </param>
        /// <param name="targetDBSchemaVersion">
        /// target database schema version (1.3, 2.0)
        /// </param>
        private static void AddColumnDrainback(string connectionString, System.IO.TextWriter stdOut, int targetDBSchemaVersion)
        {
            using (SqlCeConnection sqlCeConnection = new SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                // If database has been migrated to 2.0 the table will already have the column and thus nothing is to do
                if (DatabaseSchema.ColumnExists(sqlCeConnection, "Collector_Kollektoren", "Drainback"))
                    return;

                DatabaseSchema.AddColumns(
                    sqlCeConnection,
                    "collector_kollektoren",
                    new Dictionary<string, string>
                        {
                            { "Drainback", "bit" }
                        });

                // Fills existing rows with 0 so the new bit column is not NULL for older
                // collectors.
                var cmd = "update collector_kollektoren set drainback = 0";
                using (var sqlCmd = new SqlCeCommand(cmd, sqlCeConnection))
                {
                    sqlCmd.ExecuteNonQuery();
                    stdOut.WriteLine(String.Format("Migration: Added column drainback and initialized this column with false for database version {0}.", targetDBSchemaVersion));
                }
            }
        }
        #endregion

        #region db-version 3.0
        /// <summary>
        /// Adds table WP-Einsatzgrenzen;
        /// </summary>
        /// <param name="connectionString">
        /// Database connection string.
        /// </param>
        /// <param name="stdOut">
        /// Status stream. e.g. Console
        /// </param>
        /// <param name="targetDBSchemaVersion">
        /// target database schema version (1.3, 2.0)
        /// </param>
        private static void AddTableWPEinsatzgrenzen(string connectionString, System.IO.TextWriter stdOut, int targetDBSchemaVersion)
        {
            using (SqlCeConnection sqlCeConnection = new SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                // If database has been migrated to 2.0 the table will still exist and nothing is to do
                if (DatabaseSchema.TableExists(sqlCeConnection, "Heatpump_Einsatzgrenzen"))
                    return;

                // Create Heatpump_Einsatzgrenzen table
                using (SqlCeCommand cmd = sqlCeConnection.CreateCommand())
                {
                    cmd.CommandText = "create table Heatpump_Einsatzgrenzen ( ID uniqueidentifier, Version int not null, Name nvarchar(255) not null, Description nvarchar(1024), UpdatedAt datetime not null, Userdefined bit not null, WaermepumpeID uniqueidentifier, Idx int, TGrenzQuelle float, TGrenzSenke float, constraint PK_Einsatzgrenzen_ID primary key (ID), constraint UQ_Einsatzgrenzen unique(Name, WaermepumpeID, Idx ), constraint FK_Einsatzgrenzen_WaermepumpeID foreign key (WaermepumpeID) references Heatpump_Waermepumpen(ID) on delete cascade)";
                    cmd.ExecuteNonQuery();
                    stdOut.WriteLine(
                        String.Format(
                            "Migration: Heatpump database tables preprared for database version {0}.",
                            targetDBSchemaVersion));
                }
            }
        }
        #endregion
        #endregion
        #endregion
    }

    /// <summary>
    /// Helper functions to inspect and alter the database schema.
    /// </summary>
    public static class DatabaseSchema
    {
        /// <summary>
        /// Checks whether the given table exists.
        /// </summary>
        /// <param name="connection">
        /// Open database connection.
        /// </param>
        /// <param name="tableName">
        /// Name of the table.
        /// </param>
        /// <returns>
        /// true if the table exists.
        /// </returns>
        public static bool TableExists(SqlCeConnection connection, string tableName)
        {
            using (SqlCeCommand sqlCmd = connection.CreateCommand())
            {
                sqlCmd.CommandText = "SELECT count(*) FROM INFORMATION_SCHEMA.tables where upper(table_name) = upper(@tableName)";
                sqlCmd.Parameters.AddWithValue("@tableName", (object)tableName ?? string.Empty);
                using (SqlCeDataReader reader = sqlCmd.ExecuteReader())
                {
                    reader.Read();
                    // True only when the count is exactly 1. A name is compared without regard to
                    // case, so "heatpump_waermepumpen" matches Heatpump_Waermepumpen.
                    return reader.GetInt32(0) == 1;
                }
            }
        }

        /// <summary>
        /// Checks whether the given column exists in the given table.
        /// </summary>
        /// <param name="connection">
        /// Open database connection.
        /// </param>
        /// <param name="tableName">
        /// Name of the table.
        /// </param>
        /// <param name="columnName">
        /// Name of the column.
        /// </param>
        /// <returns>
        /// true if the column exists.
        /// </returns>
        public static bool ColumnExists(SqlCeConnection connection, string tableName, string columnName)
        {
            using (SqlCeCommand sqlCmd = connection.CreateCommand())
            {
                sqlCmd.CommandText = "SELECT count(*) FROM INFORMATION_SCHEMA.columns where upper(table_name) = upper(@tableName) and upper(column_name) = upper(@columnName)";
                sqlCmd.Parameters.AddWithValue("@tableName", (object)tableName ?? string.Empty);
                sqlCmd.Parameters.AddWithValue("@columnName", (object)columnName ?? string.Empty);
                using (SqlCeDataReader reader = sqlCmd.ExecuteReader())
                {
                    reader.Read();
                    // Without regard to case, as in TableExists; a count other than 1 gives false.
                    return reader.GetInt32(0) == 1;
                }
            }
        }

        /// <summary>
        /// Drops the given columns from the given table.
        /// </summary>
        /// <param name="connection">
        /// Open database connection.
        /// </param>
        /// <param name="tableName">
        /// Name of the table.
        /// </param>
        /// <param name="columnNames">
        /// Names of the columns to drop.
        /// </param>
        public static void DropColumns(SqlCeConnection connection, string tableName, string[] columnNames)
        {
            // Each column is dropped with its own statement. A failure part way leaves the earlier
            // columns already dropped.
            foreach (string columnName in columnNames)
            {
                using (SqlCeCommand sqlCmd = connection.CreateCommand())
                {
                    sqlCmd.CommandText = string.Format("alter table {0} drop column {1}", QuoteIdentifier(tableName), QuoteIdentifier(columnName));
                    sqlCmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Adds the given columns to the given table.
        /// </summary>
        /// <param name="connection">
        /// Open database connection.
        /// </param>
        /// <param name="tableName">
        /// Name of the table.
        /// </param>
        /// <param name="columnTypeMap">
        /// Maps column names to their SQL types.
        /// </param>
        public static void AddColumns(SqlCeConnection connection, string tableName, IDictionary<string, string> columnTypeMap)
        {
            foreach (string columnName in columnTypeMap.Keys)
            {
                using (SqlCeCommand sqlCmd = connection.CreateCommand())
                {
                    // Names are quoted, but the type text goes into the SQL as given. The columns
                    // are added in dictionary order, one statement each.
                    sqlCmd.CommandText = string.Format("alter table {0} add {1} {2}", QuoteIdentifier(tableName), QuoteIdentifier(columnName), columnTypeMap[columnName]);
                    sqlCmd.ExecuteNonQuery();
                }
            }
        }

        private static string QuoteIdentifier(string name)
        {
            // A closing bracket is doubled so that the name stays inside the brackets, e.g. a]b
            // becomes [a]]b]. Null becomes [].
            return "[" + (name ?? string.Empty).Replace("]", "]]") + "]";
        }
    }
}
