/*
 * Writes the write-only DbVersion property as a new tblMeteoSynDefaults row through PetaPoco.
 */
using PetaPoco;


namespace QuareTix.MeteoSyn
{
    class DbVersionInsertQuery
    {
        #region Constructor
        public DbVersionInsertQuery(PetaPoco.Database db)
        {
            _db = db;
        }
        #endregion

        #region Properties
        public DbVersion DbVersion { private get; set; }
        #endregion

        #region Query
        internal bool Execute()
        {
            // autoIncrement is false, so the ID comes from the DbVersion object itself and is not
            // generated by the database.
            return (bool)_db.Insert("tblMeteoSynDefaults", "ID", false, DbVersion);
        }
        #endregion

        #region Member Variables
        readonly PetaPoco.Database _db;
        #endregion

    }
}
