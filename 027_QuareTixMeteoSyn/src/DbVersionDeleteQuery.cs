/*
 * Removes the tblMeteoSynDefaults row whose ID equals the ID of DbVersion, using PetaPoco's Delete
 * with ID as the primary key.
 */
using PetaPoco;


namespace QuareTix.MeteoSyn
{
    class DbVersionDeleteQuery
    {
        #region Constructor
        public DbVersionDeleteQuery(PetaPoco.Database db)
        {
            _db = db;
        }
        #endregion

        #region Properties
        public DbVersion DbVersion { get; set; }
        #endregion

        #region Query
        public void Execute()
        {
            // DbVersion must be set first, because PetaPoco reads its ID to build the WHERE
            // clause.
            _db.Delete("tblMeteoSynDefaults", "ID", DbVersion);
        }
        #endregion

        #region Member Variables
        readonly PetaPoco.Database _db;
        #endregion

    }
}
