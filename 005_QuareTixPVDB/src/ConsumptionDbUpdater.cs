/*
 * Merges label rows from a source SQL Server Compact database into a target database. DoUpdate
 * opens both files and first checks that both hold the same number of InventoryProductBase rows.
 * Only then does it copy each source label entry that is missing from the target or newer than the
 * target's copy. A newer entry replaces the old one by a delete followed by an insert. Problems go
 * to the caller's error list, and progress goes to an optional progress window.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using System.Data.SqlServerCe;
using QuareTix.PV.Contracts;
using Presets;


namespace QuareTix.PV.DB
{
  public class ConsumptionDbUpdater
  { 
    #region Private fields
    /// <summary>
    /// Target database: to be updated.
    /// </summary>
    private string _destDbPath;
    
    /// <summary>
    /// Source database: update example
    /// </summary>
    private string _sourceDbPath;
    /// <summary>
    /// Belongs to the caller and is cleared in the constructor. It may be null, in which case error
    /// messages are dropped.
    /// </summary>
    private List<string> _errorList;
    Dictionary<Guid, Template> _destLabelDataInfo = new Dictionary <Guid,Template >();
    private QuareTix.PV.Contracts.IDBUpdateProgress _updateProgressWindow;
    #endregion

    #region public functions
    /// <summary>
    /// Only stores the paths and the collaborators; no database is opened until DoUpdate.
    /// </summary>
    public ConsumptionDbUpdater(string sourceDbPath, string destDbPath,  QuareTix.PV.Contracts.IDBUpdateProgress iDbUpdateProgress, List<string> errorList)
    {
      _destDbPath = destDbPath;
      _sourceDbPath = sourceDbPath;
      _updateProgressWindow = iDbUpdateProgress;
      _errorList = errorList;
      if (errorList != null)
      {
        _errorList.Clear();
      }
    }

    /// <summary>
    /// The two databases count as matching when their InventoryProductBase row counts are equal:
    /// 120 and 120 pass, while 120 and 121 fail. The same query text runs on each connection.
    /// </summary>
    bool IsValidSourceDb(SqlCeConnection destConnection, SqlCeConnection sourceConnection)
    {
      string commandCountStr = "SELECT COUNT(*) FROM InventoryProductBase";
      using (SqlCeCommand countCmdDest = new SqlCeCommand(commandCountStr, destConnection ))
      using (SqlCeCommand countCmdSource = new SqlCeCommand(commandCountStr, sourceConnection))
      {
        int entriesDestDb = 0;
        int entriesSourceDb = 0;
        using (SqlCeDataReader dataReader = countCmdDest.ExecuteReader())
        {
          // COUNT(*) without GROUP BY always yields exactly one row, so a single Read is enough
          // before GetInt32.
          dataReader.Read();
          entriesDestDb = dataReader.GetInt32(0);
          dataReader.Close(); 
        }
        using (SqlCeDataReader dataReader = countCmdSource.ExecuteReader())
        {
          dataReader.Read();
          entriesSourceDb  = dataReader.GetInt32(0);   
          dataReader.Close();
        }

        return entriesDestDb.Equals(entriesSourceDb);
      }
    }

    /// <summary>
    /// DB-Update of labelled tables.
    /// </summary>
    void GetDestLabelDataInfo(SqlCeConnection destConnection, SqlCeConnection sourceConnection)
    {
      string commandSourceLabelStr = PV.DB.Properties.Resource.SQLSTR_SELECT_ALLLABELENTRIES_FROM;   
      string commandDestLabelStr  = PV.DB.Properties.Resource.SQLSTR_SELECT_ALLLABELENTRIES_FROM;
     
      // Holds the target's label entries keyed by ID, with name and last-change time. A duplicate
      // ID in the target would make Add throw.
      Dictionary <Guid,Template > destData = new Dictionary <Guid,Template>();
      using (SqlCeCommand destCmd = new SqlCeCommand(commandSourceLabelStr , destConnection))
      using (SqlCeDataReader destReader = destCmd.ExecuteReader())
      {
        while (destReader.Read())
        {
          Guid key = destReader.GetGuid(0);
          string label = destReader.GetString (1);
          DateTime lastChanged = destReader.GetDateTime(2);
          Template info = new Template();
          info.SetParentId(key);
          info.Name = label;
          info.UpdatedAt = lastChanged;
          destData.Add(key, info);
        }
        destReader.Close();
        }

      using (SqlCeCommand sourceCmd = new SqlCeCommand(commandDestLabelStr, sourceConnection))
      using (SqlCeDataReader sourceReader = sourceCmd.ExecuteReader())
      {
        // Column names are read once from the source reader and reused for every insert. This
        // keeps the insert's column list in step with the parameters built from the same reader.
        List<string> columnNames = GetColumnNames(sourceReader);
        int idIdx = sourceReader.GetOrdinal("ID");
        while (sourceReader.Read())
        {
          int idIdxUpdatedAt = sourceReader.GetOrdinal("UpdatedAt");
          Guid nextEntryId = sourceReader.GetGuid(idIdx);
          // An entry is skipped below when the target already holds it with an UpdatedAt equal to
          // or later than this source value.
          DateTime nextEntrylastChanged = sourceReader.GetDateTime(idIdxUpdatedAt);
          int idIdxTableName = sourceReader.GetOrdinal("Name");
          sourceReader.GetString(idIdxTableName) ;
        
          //check if entry in source file is newer than in exiting db, if so.--> update
          if (destData.ContainsKey(nextEntryId) && destData[nextEntryId].UpdatedAt >= nextEntrylastChanged)
          {
            continue;
          }
      
      
        // Entries reaching here are absent from the target or newer in the source. An existing
        // copy is deleted first so the insert below does not clash with the same ID.
        if  (destData.ContainsKey(nextEntryId) )
        {
          // Deletes the entry if already existing
          string commandStr = String.Format(PV.DB.Properties.Resource.SQLSTR_DELETEENTRY_OF_ID, nextEntryId);
          using (SqlCeCommand cmd = new SqlCeCommand(commandStr, destConnection))
          cmd.ExecuteNonQuery();
        }

        if (_updateProgressWindow != null)
        {
          _updateProgressWindow.AddUpdateInfos(new List<string>());
        }

        // The column list is joined with the resource separator and placed into the insert
        // template. The values themselves are bound as parameters, not written into the SQL text.
        string columnNamesToAdd = string.Join(PV.DB.Properties.Resource.SQLSTR_SEPCOMMA, columnNames.ToArray());
        string SqlCommandStr = String.Format(PV.DB.Properties.Resource.SQLSTR_INSERTTABLE_SOURCETOTABLE,columnNamesToAdd); 
        using (SqlCeCommand destDataCmd = new SqlCeCommand(SqlCommandStr, destConnection))
        {
        for (int i = 0; i < sourceReader.FieldCount; i++)
        {
            // Adds one parameter per source column, named through the resource key format and
            // holding the current source row's value, so the row is copied as read.
            destDataCmd.Parameters.Add(new SqlCeParameter(String.Format(PV.DB.Properties.Resource.SQLSTR_STRINGFORMATKEY,sourceReader.GetName(i)), sourceReader.GetValue(i)));
        }
        destDataCmd.ExecuteNonQuery();
        }
      }
      }
    }

    List<string> GetColumnNames (SqlCeDataReader rdrSource)
    {
      List<string> columnList = new List<string>();
      for (int i = 0; i < rdrSource.FieldCount; i++)
      {
          columnList.Add(rdrSource.GetName(i));
      }
      return columnList;
    }
    #endregion
    /// <summary>
    /// Opens the target first, then the source. If the row counts differ, it records one error and
    /// returns with nothing written; otherwise it merges the label entries. The using blocks close
    /// both connections, also when an exception is thrown.
    /// </summary>
    public void DoUpdate()
    {
      //for the moment: open 2 connections for matching...
      using (SqlCeConnection destConnection = new SqlCeConnection(String.Format(AlsavexConnectionStrings.ConnectionStringSqlServerCe(), _destDbPath)))
      {
        destConnection.Open();
        using (SqlCeConnection sourceConnection = new SqlCeConnection(String.Format(AlsavexConnectionStrings.ConnectionStringSqlServerCe(), _sourceDbPath)))
        {
          sourceConnection.Open();
         if (!IsValidSourceDb(destConnection, sourceConnection))
          {
            if (_errorList != null)
            {
              _errorList.Add(PV.DB.Properties.Resource.RST_NOMATCHINGDBs);
            }
            return;
          }
          GetDestLabelDataInfo(destConnection, sourceConnection);
        }

      }
    }
  }
}
