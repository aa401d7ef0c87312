/*
 * Declares the updater: settable configuration (program and database identity, language, folders,
 * ini file, timeout, status URL) plus the forms and progress hooks it reports through. ReadWebFile
 * or ReadWebFileDelphiKs returns an UpdateInfo, which DoUpdate then consumes.
 */
using QuareTix.PV.Contracts;
using System;

namespace QuareTix.PV.Main.Updater
{
	public interface IUpdater
	{
		bool CanShowUpdateDBChanges
		{
			get;
			set;
		}

		DateTime DatabaseDate
		{
			get;
			set;
		}

		IAlsavexDataBase AlsavexDataBase
		{
			get;
			set;
		}

		string DatabaseVersion
		{
			get;
			set;
		}

		string DownloadFolderExe
		{
			get;
			set;
		}

		IFormDownloadProgress FormDownloadProgress
		{
			get;
			set;
		}

		IFormUpdateDialog FormUpdateDialog
		{
			get;
			set;
		}

		string IniFile
		{
			get;
			set;
		}

		bool IsDebugMode
		{
			get;
			set;
		}

		bool IsStartUp
		{
			get;
			set;
		}

		string Language
		{
			get;
			set;
		}

		string ProgamURL_ID
		{
			get;
			set;
		}

		string ProgramName
		{
			get;
			set;
		}

		string ProgramVersion
		{
			get;
			set;
		}

		string TempDir
		{
			get;
			set;
		}

		int TimeOut
		{
			get;
			set;
		}

		AlsavexUpdateEventHandler UpdateProgressEvent
		{
			get;
			set;
		}

		string XMLStatusURL
		{
			get;
			set;
		}

		IDBUpdateProgress iIDBUpdateProgress
		{
			get;
			set;
		}

		void Dispose();

		/// <summary>
		/// Takes the UpdateInfo returned by either read method and returns one of the UpdateResult
		/// codes, such as UD_CANCEL or UD_NoServerConnection.
		/// </summary>
		UpdateResult DoUpdate(UpdateInfo result);

		UpdateInfo ReadWebFile();

		UpdateInfo ReadWebFileDelphiKs();

		void ImportFromDirectory(string db_dir);
	}
}
