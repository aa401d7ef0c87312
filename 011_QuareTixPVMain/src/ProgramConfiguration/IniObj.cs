/*
 * Holds the program's user settings in one lazily created shared instance and persists them as
 * XML. The constructor reads a defaults file and then the user file into section objects and
 * fields, so user values override defaults. Each load walks the sections under the file's root
 * element and sends each one, by element name, to a nested section class or a private load helper.
 * Save rebuilds the whole document from each section's Save method and the private get helpers,
 * then writes it to the user file, while m_DocumentIni keeps whichever document was last read or
 * built.
 */
#region Using

using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using System.IO;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.BinFiles;
using QuareTix.PV.Calculation;
using QuareTix.PV.Main.Units;
using System.Runtime.CompilerServices;

#endregion

namespace QuareTix.PV.Main.ProgramConfiguration
  {
  public class IniObj : IIniLanguage
    {
    /// <summary>
    /// Neither Load nor Save reads or writes this dictionary, so its contents last only as long as
    /// the instance.
    /// </summary>
    public Dictionary<string, Dictionary<string, bool>> TransientFeatureDict = new Dictionary<string, Dictionary<string, bool>>();

    /// <summary>
    /// Created by the first Instance access and replaced by SaveIni; callers that keep an older
    /// reference keep the older settings.
    /// </summary>
    private static IniObj  m_Instance;
    /// <summary>
    /// Reassigned by DefaultLoad, Load and Save, so it holds the last document read or built.
    /// </summary>
    private XDocument      m_DocumentIni;

    /// <summary>
    /// Persisted as an attribute of the root element and read back only by Load, not by
    /// DefaultLoad.
    /// </summary>
    private bool   m_FormerDbFilesImported         = false;

    /// <summary>
    /// Like the other two flags, it keeps this initial value unless the user file's root carries
    /// its attribute or code sets it.
    /// </summary>
    private bool   m_ShowPageChangeMessage          = true;

    private bool  m_ShowSimulationAbortedMessage    = true;

    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    protected IniObj()
      {
      // Each section object starts with its own constructor defaults; the loaders below overwrite
      // only the values whose attributes are present in a file.
      this.Favoriten                    = new Favoritenverwaltung();
      this.Projekte                     = String.Empty;
      this.LastCompanyId                = String.Empty;
      this.LanguageTag                  = String.Empty;
      // Replaced by the NumberSearchEntries attribute of a LooknFeelName section in the user file.
      this.AnzahlVsProSeite             = 10;
      this.IsToleranz                   = true;      // default value;
      this.ChoosedDbCharacteristic      = new Dictionary<string, List<Guid>>();
      this.LastSelectedInverters        = new Dictionary<Guid, bool>();
      this.LastBatIDs                   = new List<Guid>();
      this.RecentProjects               = new List<string>();
      this.ProgramGUIConfig             = new ProgramGuiConfig();
      this.ProjectNew                   = new ProjectNewConfig();
      this.UserData                     = new Benutzerdaten();
      this.Update                       = new Internet_Update();
      this.Schaltplan                   = new SchaltplanConfig();
      this.Results                      = new ResultsVerwaltung();
      // Order matters: defaults are loaded first and the user file second, so saved values
      // override defaults. Both run after every section object exists, so each section takes
      // its defaults.
      this.DefaultLoad();
      this.Load();
      }

    /// <summary>
    /// Building the instance reads both files, so the first access does disk I/O; every later
    /// access returns the same object until SaveIni replaces it.
    /// </summary>
    public static IniObj Instance
      {
      [MethodImplAttribute(MethodImplOptions.NoInlining)]
      get { return m_Instance ?? (m_Instance = new IniObj()); }
      }

    public int AnzahlVsProSeite { get; set; }

    public Favoritenverwaltung     Favoriten        { get; set; }

    /// <summary>
    /// Determines if the Db files of Versions before has already been imported
    /// </summary>
    public bool FormerDbFilesImported
      {
      get { return m_FormerDbFilesImported; }
      set { m_FormerDbFilesImported = value; }
      }

    public bool IsToleranz { get; set; }

    public List<Guid> LastBatIDs { get; set; }

    /// <summary>
    /// Filled by both loadDbSearch and loadInverterSearch from their ManufactorId attributes, so
    /// the section read last wins; Save writes the same value into both sections.
    /// </summary>
    public string LastCompanyId { get; set; }

    /// <summary>
    /// Key= Guid of the inverter, Value = TRUE = not selected: Value = False = selected  
    /// </summary>
    public Dictionary<Guid, bool> LastSelectedInverters { get; set; }

    public ProjectNewConfig ProjectNew { get; set; }

    // section GUI
    public ProgramGuiConfig ProgramGUIConfig { get; set; }

    public SchaltplanConfig Schaltplan { get; set; }

    public ResultsVerwaltung Results { get; set; }

    /// <summary>
    /// Read from the ProjectName section by loadProjekte and written back by getProjekte; a null
    /// value would make the XAttribute constructor in Save throw.
    /// </summary>
    public string Projekte { get; set; }

    /// <summary>
    /// Replaced as a whole by loadRecentProjects; on save only paths that still exist on disk are
    /// kept.
    /// </summary>
    public List<string> RecentProjects { get; set; }

    // section Database

    // DB+INI delete at next start
    public bool ResetDb { get; set; }

    // only Ini delete at next start
    public bool ResetIni { get; set; }

    /// <summary>
    /// true = a popup message "Page will change" will be used.
    /// false = no popup message will be shown.  
    /// </summary>
    public bool ShowPageChangeMessage
      {
      get { return m_ShowPageChangeMessage; }
      set { m_ShowPageChangeMessage = value; }
      }

    /// <summary>
    /// true = a popup message "Simulation aborted" will be used.
    /// false = no popup message will be shown.  
    /// </summary>
    public bool ShowSimulationAbortedMessage
      {
      get { return m_ShowSimulationAbortedMessage; }
      set { m_ShowSimulationAbortedMessage = value; }
      }

    // section Tools
    public string LanguageTag { get; set; }

    public Internet_Update Update { get; set; }

    public Benutzerdaten UserData { get; set; }

    /// <summary>
    /// Set from the saved unit system attribute, but Save writes UnitSystems.CurrentSystemId rather
    /// than this value.
    /// </summary>
    public Guid UserUnitSystem { get; set; }

    /// <summary>
    /// Key= table name, Value=List<Guid>, The list contains the GUIDS of the database entrances that were selected
    /// in the last simulation for the database search. 
    /// </summary>
    public Dictionary<string, List<Guid>> ChoosedDbCharacteristic { get; set; }

    /// <summary>
    /// Loads the Default.ini file
    /// </summary>
    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    public void DefaultLoad()
      {
      // A missing defaults file leaves the constructor defaults in place.
      if( !File.Exists( ConfigInfo.IniDefaultPath ) )
        {
        return;
        }

      // Any exception, such as malformed XML, ends the default load silently; sections already
      // read keep their values.
      try
        {
        m_DocumentIni = XDocument.Load( ConfigInfo.IniDefaultPath );

        // Wrapping the file's root element in a new element of the same name lets root.Elements()
        // yield that root; if the file has no such root, the wrapper is empty and nothing is
        // loaded.
        var root = new XElement( FileVersionInfos.FilePathBase, m_DocumentIni.Element( FileVersionInfos.FilePathBase ) );

        foreach( var elem in root.Elements() )
          {
          // Only section children go through here; unlike Load, root attributes and the
          // DbSearchName, DbSearchResultName, FavoritesName, SchaltplanName, ResultsName and
          // RecentProjectsName sections are not read from the defaults file.
          foreach( var subElem in elem.Elements() )
            {
            this.loadSection( subElem );
            // Three section names may carry the language attribute; loadLanguage takes whichever
            // matching attribute comes last.
            if( subElem.Name == IniTypes.MeteoSchnittstelleName || subElem.Name == IniTypes.LegacyUnitSetting || subElem.Name == IniTypes.LooknFeelName )
              {
              this.loadLanguage( subElem );
              }
            }
          }
        }
      catch
        {
        }
      }

    /// <summary>
    /// Deletes the Ini file
    /// </summary>
    public void DeleteIniFile()
      {
      // Removes only the user file; the values in memory stay until a new instance is built.
      if( File.Exists( ConfigInfo.IniPath ) )
        {
        File.Delete( ConfigInfo.IniPath );
        }
      // ResetIni is not written by Save, so clearing it here only affects the running instance.
      this.ResetIni = false;
      }

    /// <summary>
    /// Writes a fresh ini with the default values (after DeleteIniFile); it becomes the instance.
    /// </summary>
    public static void SaveIni()
      {
      // The new instance's constructor reads the defaults and then the user file, which after
      // DeleteIniFile no longer exists, so the written file holds defaults; a user file still
      // present would be read back in as well.
      m_Instance = new IniObj();
      m_Instance.Save();
      }

    /// <summary>File name parts the program recognises (project files).</summary>
    public StringLocationConfig StringLocations { get; } = new StringLocationConfig();

    /// <summary>
    /// Fixed, read-only file name parts; the StringLocations property returns one instance created
    /// along with the IniObj.
    /// </summary>
    public class StringLocationConfig
      {
      public string ProjectFileExtensionWithoutDot => "project";
      }

    /// <summary>
    /// Loads the Ini file
    /// </summary>
    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    public void Load()
      {
      // Without a user file the values from DefaultLoad stay.
      if( !File.Exists( ConfigInfo.IniPath ) )
        {
        return;
        }

      // A failure anywhere, for example a malformed Guid or number or a duplicate dictionary key,
      // ends the load silently; whatever was read before it is kept.
      try
        {
        m_DocumentIni = XDocument.Load( ConfigInfo.IniPath );

        var root = new XElement( FileVersionInfos.FilePathBase, m_DocumentIni.Element( FileVersionInfos.FilePathBase ) );

        string tmpValue;

        foreach( var elem in root.Elements() )
          {
          // These three flags are attributes of the root element itself, where Save puts them;
          // Convert.ToBoolean accepts the "True" and "False" text Save produces and throws on
          // anything else, which ends the load.
          if( elem.Attribute( IniTypes.ShowPageChangeMessageName ) != null )
            {
            tmpValue = elem.Attribute( IniTypes.ShowPageChangeMessageName ).Value;
            m_ShowPageChangeMessage = Convert.ToBoolean( tmpValue );
            }
          if( elem.Attribute( IniTypes.FormerDbFilesImportedName ) != null )
            {
            tmpValue = elem.Attribute( IniTypes.FormerDbFilesImportedName ).Value;
            m_FormerDbFilesImported = Convert.ToBoolean( tmpValue );
            }
          if( elem.Attribute( IniTypes.ShowSimulationAbortedMessageName ) != null )
            {
            tmpValue = elem.Attribute( IniTypes.ShowSimulationAbortedMessageName ).Value;
            m_ShowSimulationAbortedMessage = Convert.ToBoolean( tmpValue );
            }
          // Each section name is tested separately, so one element can reach several handlers; a
          // LooknFeelName element goes to loadSection, loadLanguage and loadInverterSearch.
          foreach( var subElem in elem.Elements() )
            {
            this.loadSection( subElem );
            if( subElem.Name == IniTypes.MeteoSchnittstelleName || subElem.Name == IniTypes.LegacyUnitSetting || subElem.Name == IniTypes.LooknFeelName )
              {
              this.loadLanguage( subElem );
              }
            // Save writes two elements with this name, one with the search values and one with the
            // language, and both pass through here; each handler picks only the attributes it
            // knows.
            if( subElem.Name == IniTypes.LooknFeelName )
              {
              this.loadInverterSearch( subElem );
              }
            if( subElem.Name == IniTypes.DbSearchName )
              {
              this.loadDbSearch( subElem );
              }
            if( subElem.Name == IniTypes.DbSearchResultName )
              {
              this.loadDbSearchResult( subElem );
              }
            // The favourites element is kept whole, so its contents come back out of Save
            // unchanged.
            if( subElem.Name == IniTypes.FavoritesName )
              {
              this.Favoriten.Load( subElem );
              }
            if( subElem.Name == IniTypes.SchaltplanName )
              {
              this.Schaltplan.Load( subElem );
              }
            if( subElem.Name == IniTypes.ResultsName )
              {
              this.Results.Load( subElem );
              }
            if( subElem.Name == IniTypes.RecentProjectsName )
              {
              this.loadRecentProjects( subElem );
              }
            }
          }
        }
      catch
        {
        }
      }

    /// <summary>
    /// Saves the changes of data into the Ini file
    /// </summary>
    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    public void Save()
      {
      // If the user file is reported in use, nothing is saved and no error is raised.
      if( FileFunctions.FileInUse( ConfigInfo.IniPath ) )
        {
        return;
        }

      // Stays null when there is no user file, its root has no ProgramGUI child, or it has no
      // ProjectName child; then no earlier project element is carried over.
      XElement tmpRecentProject = null;

      if( File.Exists( ConfigInfo.IniPath ) )
        {
        // Only the final write sits inside the try, so a malformed existing file makes
        // XDocument.Load throw out of Save.
        m_DocumentIni = XDocument.Load( ConfigInfo.IniPath );

        var root = new XElement( FileVersionInfos.FilePathBase, m_DocumentIni.Element( FileVersionInfos.FilePathBase ) );

        foreach( var elem in root.Elements() )
          {
          // The wrapper holds at most one element, the file's root, so this body runs at most
          // once.
          if( elem.Element( IniTypes.ProgramGUI ) != null )
            {
            // remember last loaded Projects
            tmpRecentProject = elem.Element( IniTypes.ProjectName );
            }
          }
        }

      // Builds a fresh document, so elements not written here are dropped; only the element read
      // above with the ProjectName name is carried over, ahead of the new one.
      m_DocumentIni = new XDocument( new XDeclaration( BaseInformation.XmlVersion, BaseInformation.XmlEncoding, BaseInformation.XmlStandalone ),
                                        new XElement( FileVersionInfos.FilePathBase,
                                                                        this.ProgramGUIConfig.Save(),
                                                                        this.ProjectNew.Save(),
                                                                        this.UserData.Save(),
                                                                        this.Update.Save(),
                                                                        this.getProjekte(),
                                                                        this.getInverterSearch(),
                                                                        this.getDbSearch(),
                                                                        this.getDatenbank(),
                                                                        this.getLooknFeel(),
                                                                        this.Favoriten.Save(),
                                                                        this.getRecentProjects(),
                                                                        this.Schaltplan.Save(),
                                                                        this.Results.Save(),
                                                                        new XAttribute( IniTypes.ShowPageChangeMessageName, ShowPageChangeMessage.ToString() ),
                                                                        new XAttribute( IniTypes.ShowSimulationAbortedMessageName, ShowSimulationAbortedMessage.ToString() ),
                                                                        new XAttribute( IniTypes.FormerDbFilesImportedName, FormerDbFilesImported.ToString() )
                                                                        ));
      if( tmpRecentProject != null )
        {
        // save last loaded Projects; put first, so that the values written above (projects folder,
        // unit system) are the ones Load reads last and keeps
        m_DocumentIni.Elements().First().AddFirst( tmpRecentProject );
        }

      // A failed write, such as a denied path, is swallowed, so the caller cannot tell whether the
      // file was updated.
      try
        {
        m_DocumentIni.Save( ConfigInfo.IniPath );
        }
      catch( Exception )
        {
        }
      }

    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    private void loadDbSearchResult( XContainer subElem )
      {
      // Each child element stands for one table, and its element name becomes the dictionary key.
      foreach( var dbSearchResult in subElem.Elements() )
        {
        var entityName = dbSearchResult.Name.ToString();

        // Every attribute whose name starts with the entry prefix is taken in document order, so
        // the prefix followed by 0, 1 and 2 gives three Guids in that order; a malformed value
        // throws.
        var dbSearchResultList = dbSearchResult.Attributes().Where( a => a.Name.ToString().StartsWith( IniTypes.ResultSearchEntryId ) )
                                              .Select( a => new Guid( a.Value ) )
                                              .ToList();
        // Add throws on a table name already present, so a repeated table element in the file ends
        // Load there.
        this.ChoosedDbCharacteristic.Add( entityName, dbSearchResultList );
        }
      }

    /// <summary>
    /// Get the result of the search in the database
    /// </summary>
    /// <returns>a XElement with the database search results</returns>
    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    private XElement getDatenbank()
      {
      // Mirrors loadDbSearchResult: one child element per table and one numbered attribute per
      // Guid.
      var dbSearchResultList = new XElement( IniTypes.ResultSearchName );
      foreach( var dbSearchResult in this.ChoosedDbCharacteristic )
        {
        // The table name is used as an element name, so it must be a valid XML name or XElement
        // throws out of Save.
        var entityName = new XElement( dbSearchResult.Key );

        // The counter restarts for each table, so a list of two Guids gets attribute names ending
        // in 0 and 1, unique within that element.
        int i = 0;
        foreach( var dbEntryId in dbSearchResult.Value )
          {
          entityName.Add( new XAttribute( IniTypes.ResultSearchEntryId + i, dbEntryId.ToString() ) );
          i++;
          }

        //save the created element 
        dbSearchResultList.Add( entityName );
        }
      return dbSearchResultList;
      }

    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    private void loadProjekte( XElement element )
      {
      // A malformed unit system Guid makes new Guid throw, which ends the load.
      foreach( var att in element.Attributes() )
        {
        if( att.Name == IniTypes.ProjectsName )
          {
          this.Projekte = att.Value;
          }
        if( att.Name == IniTypes.UnitSystemAttributeName )
          {
          this.UserUnitSystem = new Guid( att.Value );
          }
        }
      }

    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    private XElement getProjekte()
      {
      // Projekte must not be null, since XAttribute rejects a null value.
      var elem = new XElement( IniTypes.ProjectName, new XAttribute( IniTypes.ProjectsAttributeName, this.Projekte ) );
      // Taken from UnitSystems, so whatever system is current at save time is stored.
      elem.Add( new XAttribute( IniTypes.UnitSystemAttributeName, UnitSystems.CurrentSystemId ) );

      return elem;
      }

    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    private XElement getRecentProjects()
      {
      var elem = new XElement( IniTypes.RecentProjectsName );
      foreach( var path in this.RecentProjects )
        {
        // Paths whose files are gone are dropped; of three remembered paths with one deleted, two
        // are written.
        if( File.Exists( path ) )
          {
          elem.Add( new XElement( IniTypes.RecentProjectName, new XAttribute( IniTypes.RecentProjectPath, path ) ) );
          }
        }
      return elem;
      }

    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    private void loadSection( XElement subElem )
      {
      // Called for each section child by both DefaultLoad and Load; each name is compared
      // separately and unknown names are ignored.
      if( subElem.Name == IniTypes.MeteoSchnittstelleName )
        {
        // Passing false means Bildpfad is taken as stored, not joined onto ConfigInfo.ImagesDir.
        this.UserData.Load( subElem, false );
        }
      if( subElem.Name == IniTypes.UpdateInternetName )
        {
        this.Update.Load( subElem );
        }
      if( subElem.Name == IniTypes.ProjectName )
        {
        this.loadProjekte( subElem );
        }
      if( subElem.Name == IniTypes.ProjectNewName )
        {
        this.ProjectNew.Load( subElem );
        }
      if( subElem.Name == IniTypes.ProgramGUIName )
        {
        this.ProgramGUIConfig.Load( subElem );
        }
      }

    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    private void loadRecentProjects( XContainer subElem )
      {
      // A fresh list, so a second RecentProjectsName element replaces rather than extends the
      // first.
      this.RecentProjects = new List<string>();
      // Only RecentProjectName children and only their RecentProjectPath attributes count; a child
      // without that attribute adds nothing.
      foreach( var attribute in subElem.Elements( IniTypes.RecentProjectName ).SelectMany( x => x.Attributes().Where( z => z.Name == IniTypes.RecentProjectPath ) ) )
        {
        this.RecentProjects.Add( attribute.Value );
        }
      }

    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    private void loadLanguage( XElement subElem )
      {
      // Accepts either attribute name; if several match, the one read last sets LanguageTag.
      foreach( var attr in subElem.Attributes().Where( a => a.Name == IniTypes.RegionalSettingName || a.Name == IniTypes.LanguageSetting ) )
        {
        this.LanguageTag = attr.Value;
        }
      }

    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    private XElement getLooknFeel()
      {
      // Writes only the LanguageSetting form, which loadLanguage reads back when Load meets this
      // element.
      return new XElement( IniTypes.LooknFeelName, new XAttribute( IniTypes.LanguageSetting, this.LanguageTag ) );
      }

    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    private void loadDbSearch( XElement subElem )
      {
      //Auswahl für DB-Search aus der Ini übernehmen
      foreach( var att in subElem.Attributes() )
        {
        // Same attribute name that loadInverterSearch reads, so LastCompanyId ends as whichever of
        // the two sections came later.
        if( att.Name == IniTypes.ManufactorId )
          {
          this.LastCompanyId = att.Value;
          }
        if( att.Name.ToString().StartsWith( IniTypes.BatteryId ) )
          {
          // Appends without clearing or checking for duplicates; a malformed Guid throws and ends
          // the load.
          this.LastBatIDs.Add( new Guid( att.Value ) );
          }
        }
      }

    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    private XElement getDbSearch()
      {
      //DB-Search
      var dbSearch = new XElement( IniTypes.DbSearchName, new XAttribute( IniTypes.ManufactorId, this.LastCompanyId ) );

      // Numbered from 0 on each save to match the prefix check in loadDbSearch; two ids become the
      // prefix followed by 0 and 1.
      int i = 0;
      foreach( var tmpLastBatId in this.LastBatIDs )
        {
        dbSearch.Add( new XAttribute( IniTypes.BatteryId + i, tmpLastBatId.ToString() ) );
        i++;
        }
      return dbSearch;
      }

    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    private void loadInverterSearch( XElement subElem )
      {
      //Look und Feel
      foreach( var att in subElem.Attributes() )
        {
        if( att.Name == IniTypes.ManufactorId )
          {
          this.LastCompanyId = att.Value;
          }
        if( att.Name == IniTypes.NumberSearchEntries )
          {
          // A non-numeric value makes Convert.ToInt32 throw, which ends the load with earlier
          // values kept.
          this.AnzahlVsProSeite = Convert.ToInt32( att.Value );
          }
        if( att.Name == IniTypes.ShowOnlyActiveInverter )
          {
          // getInverterSearch writes this bool through XAttribute as lowercase true or false,
          // which Convert.ToBoolean accepts.
          this.IsToleranz = Convert.ToBoolean( att.Value );
          }
        if( att.Name.ToString().StartsWith( IniTypes.InverterIds ) )
          {
          // Every loaded key gets the value true; Add throws on a Guid listed twice, ending the
          // load.
          this.LastSelectedInverters.Add( new Guid( att.Value ), true );
          }
        }
      }

    [MethodImplAttribute(MethodImplOptions.NoInlining)]
    private XElement getInverterSearch()
      {
      //Look und Feel
      var looknFeel = new XElement( IniTypes.LooknFeelName,
                                    new XAttribute( IniTypes.ManufactorId, this.LastCompanyId ),
                                    new XAttribute( IniTypes.NumberSearchEntries, this.AnzahlVsProSeite ),
                                    new XAttribute( IniTypes.ShowOnlyActiveInverter, this.IsToleranz ) );
      // Only keys are written, not their flags, so after a reload each entry is true again;
      // attribute names are the InverterIds prefix followed by 0, 1 and so on.
      int i = 0;
      foreach( var tmpLastSelectedInverter in this.LastSelectedInverters )
        {
        // The Guid is written in its default text form, which new Guid in loadInverterSearch
        // parses back.
        looknFeel.Add( new XAttribute( IniTypes.InverterIds + i, tmpLastSelectedInverter.Key ) );
        i++;
        }

      return looknFeel;
      }

    /// <summary>
    /// Contact and image path data; every property starts as an empty string, so Save only passes
    /// null to XAttribute if a caller sets one.
    /// </summary>
    public class Benutzerdaten
      {
      public Benutzerdaten()
        {
        this.Ansprechpartner  = String.Empty;
        this.Unternehmen      = String.Empty;
        this.Adresse1         = String.Empty;
        this.Adresse2         = String.Empty;
        this.Land             = String.Empty;
        this.Telefon          = String.Empty;
        this.Telefax          = String.Empty;
        this.EMail            = String.Empty;
        this.Bildpfad         = String.Empty;
        }

      /// <summary>
      /// Looks at the contact, company and both address lines only; country, phone, fax, mail and
      /// image path do not count.
      /// </summary>
      public bool NothingIsDefined
        {
        get { return this.Ansprechpartner.IsEmpty() && this.Unternehmen.IsEmpty() && this.Adresse1.IsEmpty() && this.Adresse2.IsEmpty(); }
        }

      public string Adresse1 { get; set; }

      public string Adresse2 { get; set; }

      public string Ansprechpartner { get; set; }

      /// <summary>
      /// Shows the prompt resource only when all four fields checked by NothingIsDefined are empty;
      /// with only Unternehmen filled it returns the empty Ansprechpartner.
      /// </summary>
      public string AnsprechpartnerOderLeertext
        {
        get { return !this.NothingIsDefined ? this.Ansprechpartner : Properties.Resources.RS_Benutzerdaten_eingeben; }
        }

      /// <summary>
      /// Returns the formatted caption, not the contact value itself, and an empty string when
      /// there is no contact.
      /// </summary>
      public string AnsprechpartnerText
        {
        get { return this.Ansprechpartner.IsEmpty() ? String.Empty : String.Format( IniTypes.CaptionFormat, Properties.Resources.RS_Ansprechpartner ); }
        }

      public string Bildpfad { get; set; }

      public string EMail { get; set; }

      /// <summary>
      /// Fax, mail and phone texts share one pattern: caption and value through CaptionValueFormat
      /// when the value is not the empty string, otherwise empty.
      /// </summary>
      public string FaxText
        {
        get { return this.Telefax != String.Empty ? String.Format( IniTypes.CaptionValueFormat, Properties.Resources.RS_Telefax, this.Telefax ) : String.Empty; }
        }

      public string Land { get; set; }

      public string MailText
        {
        get { return this.EMail != String.Empty ? String.Format( IniTypes.CaptionValueFormat, Properties.Resources.RS_Mail, this.EMail ) : String.Empty; }
        }

      public string Telefax { get; set; }

      public string Telefon { get; set; }

      public string TelefonText
        {
        get { return this.Telefon != String.Empty ? String.Format( IniTypes.CaptionValueFormat, Properties.Resources.RS_Telefon, this.Telefon ) : String.Empty; }
        }

      public string Unternehmen { get; set; }

      public string UnternehmenOderLeertext
        {
        // Unlike AnsprechpartnerOderLeertext, this checks Unternehmen alone.
        get { return !String.IsNullOrEmpty( this.Unternehmen ) ? this.Unternehmen : Properties.Resources.RS_Benutzerdaten_eingeben; }
        }

      /// <summary>
      /// Each attribute is matched by name and unknown ones are skipped; fields whose attributes
      /// are missing keep their current values.
      /// </summary>
      public void Load( XElement elem, bool isDefault )
        {
        foreach( var att in elem.Attributes() )
          {
          if( att.Name == IniTypes.AnsprechpartnerName )
            {
            this.Ansprechpartner = att.Value;
            }
          if( att.Name == IniTypes.UnternehmenName )
            {
            this.Unternehmen = att.Value;
            }
          if( att.Name == IniTypes.Adresse1Name )
            {
            this.Adresse1 = att.Value;
            }
          if( att.Name == IniTypes.Adresse2Name )
            {
            this.Adresse2 = att.Value;
            }
          if( att.Name == IniTypes.LandName )
            {
            this.Land = att.Value;
            }
          if( att.Name == IniTypes.TelefonName )
            {
            this.Telefon = att.Value;
            }
          if( att.Name == IniTypes.TelefaxName )
            {
            this.Telefax = att.Value;
            }
          if( att.Name == IniTypes.EMailName )
            {
            this.EMail = att.Value;
            }
          if( att.Name == IniTypes.BildpfadName )
            {
            this.Bildpfad = att.Value;
            }
          // With isDefault true, Bildpfad is taken relative to ConfigInfo.ImagesDir; Path.Combine
          // returns it unchanged when it is already rooted.
          if( isDefault )
            {
            this.Bildpfad = Path.Combine( ConfigInfo.ImagesDir, this.Bildpfad );
            }
          }
        }

      /// <summary>
      /// Writes every field under MeteoSchnittstelleName, the same name loadSection matches; a null
      /// field would make XAttribute throw.
      /// </summary>
      public XElement Save()
        {
        return new XElement( IniTypes.MeteoSchnittstelleName,
                             new XAttribute( IniTypes.AnsprechpartnerName, this.Ansprechpartner ),
                             new XAttribute( IniTypes.UnternehmenName, this.Unternehmen ),
                             new XAttribute( IniTypes.Adresse1Name, this.Adresse1 ),
                             new XAttribute( IniTypes.Adresse2Name, this.Adresse2 ),
                             new XAttribute( IniTypes.LandName, this.Land ),
                             new XAttribute( IniTypes.TelefonName, this.Telefon ),
                             new XAttribute( IniTypes.TelefaxName, this.Telefax ),
                             new XAttribute( IniTypes.EMailName, this.EMail ),
                             new XAttribute( IniTypes.BildpfadName, this.Bildpfad ) );
        }
      }

    public class SchaltplanConfig
      {
      public SchaltplanConfig()
        {
        this.MitZeichungsRahmen = false;
        this.MitLegende         = false;
        // Defaults: no drawing frame, no legend, paper size 0.
        this.PaperSize          = 0;
        }

      public bool MitZeichungsRahmen { get; set; }

      public bool MitLegende { get; set; }

      public int PaperSize { get; set; }

      /// <summary>
      /// Only the three known attributes are read; text conversion is left to the ToBool and ToInt
      /// extensions.
      /// </summary>
      public void Load( XElement element )
        {
        foreach( var att in element.Attributes() )
          {
          if( att.Name == IniTypes.DrawingFrameName )
            {
            this.MitZeichungsRahmen = att.Value.ToBool();
            }
          if( att.Name == IniTypes.LegendName )
            {
            this.MitLegende = att.Value.ToBool();
            }
          if( att.Name == IniTypes.PaperSizeName )
            {
            this.PaperSize = att.Value.ToInt();
            }
          }
        }

      public XElement Save()
        {
        return new XElement( IniTypes.SchaltplanName,
                             new XAttribute( IniTypes.DrawingFrameName, this.MitZeichungsRahmen.ToString() ),
                             new XAttribute( IniTypes.LegendName, this.MitLegende.ToString() ),
                             new XAttribute( IniTypes.PaperSizeName, this.PaperSize.ToString() ) );
        }
      }

    public class ResultsVerwaltung
      {
      public ResultsVerwaltung()
        {
        this.SaveHourlySimulationResults    = false;
        // Default limit of 20 inverters until a saved value replaces it.
        this.MaxNumberOfInvertersForResults = 20;
        this.CalculateYieldLossDueToShading = true;
        }

      public bool SaveHourlySimulationResults { get; set; }

      public int MaxNumberOfInvertersForResults { get; set; }

      public bool CalculateYieldLossDueToShading { get; set; }

      public void Load( XElement element )
        {
        foreach( var att in element.Attributes() )
          {
          if( att.Name == IniTypes.SaveHourlySimulationResultsName )
            {
            this.SaveHourlySimulationResults = att.Value.ToBool();
            }
          if( att.Name == IniTypes.MaxNumberOfInvertersForResultsName )
            {
            this.MaxNumberOfInvertersForResults = att.Value.ToInt();
            }
          if( att.Name == IniTypes.CalculateYieldLossDueToShadingName )
            {
            this.CalculateYieldLossDueToShading = att.Value.ToBool();
            }
          }
        }

      public XElement Save()
        {
        return new XElement( IniTypes.ResultsName,
                             new XAttribute( IniTypes.SaveHourlySimulationResultsName, this.SaveHourlySimulationResults.ToString() ),
                             new XAttribute( IniTypes.MaxNumberOfInvertersForResultsName, this.MaxNumberOfInvertersForResults.ToString() ),
                             new XAttribute( IniTypes.CalculateYieldLossDueToShadingName, this.CalculateYieldLossDueToShading.ToString() ) );
        }
      }

    /// <summary>
    /// Keeps the favourites XML as one element instead of parsing it into fields.
    /// </summary>
    public class Favoritenverwaltung
      {
      public XElement AlleFavoriten { get; set; }

      /// <summary>
      /// Stores the element itself; if none was ever loaded, Save returns null, which the XElement
      /// constructor in IniObj.Save skips, so no favourites section is written.
      /// </summary>
      public void Load( XElement xe )
        {
        this.AlleFavoriten = xe;
        }

      public XElement Save()
        {
        return this.AlleFavoriten;
        }
      }

    public class Internet_Update
      {
      public Internet_Update()
        {
        this.IsOnceADay      = true;
        this.ProgrammVersion = String.Empty;
        }

      public bool IsOnceADay { get; set; }

      /// <summary>
      /// Stays default(DateTime) until an attribute sets it, and Save writes it either way.
      /// </summary>
      public DateTime LastUpdate { get; set; }

      public string ProgrammVersion { get; set; }

      /// <summary>
      /// Unknown attributes are ignored; values missing from the file keep the constructor
      /// defaults.
      /// </summary>
      public void Load( XElement elem )
        {
        foreach( var att in elem.Attributes() )
          {
          if( att.Name == IniTypes.IsOnceADayName )
            {
            this.IsOnceADay = att.Value.ToBool();
            }
          if( att.Name == IniTypes.LastUpdateName )
            {
            this.LastUpdate = att.Value.ToInvDateTime();
            }
          if( att.Name == IniTypes.ProgrammVersionName )
            {
            this.ProgrammVersion = att.Value;
            }
          }
        }

      public XElement Save()
        {
        return new XElement( IniTypes.UpdateInternetName,
                             new XAttribute( IniTypes.IsOnceADayName, this.IsOnceADay.ToString() ),
                             new XAttribute( IniTypes.LastUpdateName, this.LastUpdate.ToInvString() ),
                             new XAttribute( IniTypes.ProgrammVersionName, this.ProgrammVersion ) );
        }
      }

    /// <summary>
    /// Window layout settings; the five public fields and StatusAnzeigen all round-trip through the
    /// ProgramGUIName section.
    /// </summary>
    public class ProgramGuiConfig
      {
      public bool FensterMax;
      public int  FensterGroesseX;
      public int  FensterGroesseY;
      public int  HoeheMeldungen;
      public int  BreiteStatus;

      public ProgramGuiConfig()
        {
        this.StatusAnzeigen  = true;
        this.FensterMax      = true;
        // Default window size of 1008 by 670, used when no saved size exists; FensterMax starts
        // true.
        this.FensterGroesseX = 1008;
        this.FensterGroesseY = 670;
        this.BreiteStatus    = 0;
        this.HoeheMeldungen  = 0;
        }

      public bool StatusAnzeigen { get; set; }

      public void Load( XElement elem )
        {
        foreach( var att in elem.Attributes() )
          {
          if( att.Name == IniTypes.FensterMaxName )
            {
            this.FensterMax = att.Value.ToBool();
            }
          if( att.Name == IniTypes.FensterGroesseXName )
            {
            this.FensterGroesseX = att.Value.ToInt();
            }
          if( att.Name == IniTypes.FensterGroesseYName )
            {
            this.FensterGroesseY = att.Value.ToInt();
            }
          if( att.Name == IniTypes.HoeheMeldungenName )
            {
            this.HoeheMeldungen = att.Value.ToInt();
            }
          if( att.Name == IniTypes.StatusAnzeigenName )
            {
            this.StatusAnzeigen = att.Value.ToBool();
            }
          if( att.Name == IniTypes.BreiteStatusName )
            {
            this.BreiteStatus = att.Value.ToInt();
            }
          }
        }

      /// <summary>
      /// Integers are written with ToInvString and read back in Load with ToInt.
      /// </summary>
      public XElement Save()
        {
        return new XElement( IniTypes.ProgramGUIName,
                             new XAttribute( IniTypes.FensterMaxName, this.FensterMax.ToString() ),
                             new XAttribute( IniTypes.FensterGroesseXName, this.FensterGroesseX.ToInvString() ),
                             new XAttribute( IniTypes.FensterGroesseYName, this.FensterGroesseY.ToInvString() ),
                             new XAttribute( IniTypes.HoeheMeldungenName, this.HoeheMeldungen.ToInvString() ),
                             new XAttribute( IniTypes.StatusAnzeigenName, this.StatusAnzeigen.ToString() ),
                             new XAttribute( IniTypes.BreiteStatusName, this.BreiteStatus.ToInvString() ) );
        }
      }

    public class ProjectNewConfig
      {
      public ProjectNewConfig()
        {
        this.IsInitialised = false;
        this.Country       = String.Empty;
        this.ClimateData   = String.Empty;
        }

      /// <summary>
      /// All regional templates for which a configuration folder exists
      /// </summary>
      public static List<RegionalTemplate> AvailableTemplates
        {
        // Evaluated on every access and checks the disk each time; a template counts only if
        // ConfigInfo.ConfigFswDir holds a folder named by formatting it with
        // RegionalTemplateFolderFormat.
        get
          {
          return Enum.GetValues( typeof( RegionalTemplate ) )
                     .Cast<RegionalTemplate>()
                     .Where( t => Directory.Exists( Path.Combine( ConfigInfo.ConfigFswDir, t.ToString( IniTypes.RegionalTemplateFolderFormat ) ) ) )
                     .ToList();
          }
        }

      public string ClimateData { get; set; }

      public string Country { get; set; }

      public bool IsInitialised { get; set; }

      public RegionalTemplate RegionalTemplate { get; set; }

      /// <summary>
      /// Every member is a string, bool or enum, so the shallow MemberwiseClone copy shares nothing
      /// that can be changed through the original.
      /// </summary>
      public ProjectNewConfig Clone()
        {
        return (ProjectNewConfig)this.MemberwiseClone();
        }

      /// <summary>
      /// Checks run in order: start with General, switch to the template named by the region code
      /// if its folder exists, and finally force DEU for the region in RegionUsingGermanTemplate
      /// whether or not its folder exists.
      /// </summary>
      public void InitialiseRegionalTemplateSettingByCulture()
        {
        // The three-letter code of the current system region, which is also stored as Country.
        string region = RegionInfo.CurrentRegion.ThreeLetterISORegionName;
        this.Country          = region;
        this.ClimateData      = ConfigInfo.MeteoDefaultPath;
        this.RegionalTemplate = RegionalTemplate.General;

        RegionalTemplate template;
        // Enum.TryParse is case-sensitive in this overload, so the code must match a member name
        // exactly.
        if( Enum.TryParse<RegionalTemplate>( region, out template ) )
          {
          if( AvailableTemplates.Contains( template ) )
            {
            this.RegionalTemplate = template;
            }
          }
        // Runs last, so it overrides the result of the folder check above.
        if( region == IniTypes.RegionUsingGermanTemplate )
          {
          this.RegionalTemplate = RegionalTemplate.DEU;
          }
        }

      public void Load( XElement elem )
        {
        RegionalTemplate template;
        foreach( var att in elem.Attributes() )
          {
          if( att.Name == IniTypes.RegionalTemplateName )
            {
            // An unrecognised template text leaves the previous template in place.
            if( Enum.TryParse<RegionalTemplate>( att.Value, out template ) )
              {
              this.RegionalTemplate = template;
              }
            }
          if( att.Name == IniTypes.CountryName )
            {
            this.Country = att.Value;
            }
          if( att.Name == IniTypes.ClimateDataName )
            {
            this.ClimateData = att.Value;
            }
          }
        // Set whenever a ProjectNewName section was read, even one with no attributes, so it marks
        // that a saved section existed.
        this.IsInitialised = true;
        }

      /// <summary>
      /// The template is written as its enum text, which Load parses back with TryParse.
      /// </summary>
      public XElement Save()
        {
        return new XElement( IniTypes.ProjectNewName,
                             new XAttribute( IniTypes.CountryName, this.Country ),
                             new XAttribute( IniTypes.ClimateDataName, this.ClimateData ),
                             new XAttribute( IniTypes.RegionalTemplateName, this.RegionalTemplate ) );
        }
      }

    /// <summary>
    /// Holds a unit system id as text in its own SelectedUnitSystemName element.
    /// </summary>
    public class SelectedUnitSystem
      {
      public SelectedUnitSystem()
        {
        this.UnitSystemId = String.Empty;
        }

      public string UnitSystemId { get; set; }

      /// <summary>
      /// Only UnitSystemIdName attributes count; if several are present, the last one wins.
      /// </summary>
      public void Load( XElement elem )
        {
        foreach( var att in elem.Attributes().Where( a => a.Name == IniTypes.UnitSystemIdName ) )
          {
          this.UnitSystemId = Convert.ToString( att.Value );
          }
        }

      public XElement Save()
        {
        return new XElement( IniTypes.SelectedUnitSystemName, new XAttribute( IniTypes.UnitSystemIdName, this.UnitSystemId ) );
        }
      }
    }
  }
