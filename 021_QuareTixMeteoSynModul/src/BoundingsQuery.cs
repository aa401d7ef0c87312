/*
 * Reads every row of the Bounding table through the PetaPoco database given to the constructor.
 */
using System.Collections.Generic;
using PetaPoco;

namespace QuareTix.MeteoSynModul
{
    public class BoundingsQuery
    {
        private readonly PetaPoco.Database _db;

        public BoundingsQuery(PetaPoco.Database db)
        {
            _db = db;
        }

        /// <summary>
        /// This constructor leaves _db null, so calling the base Execute on such an instance throws
        /// NullReferenceException.
        /// </summary>
        public BoundingsQuery()
        {
        }

        public virtual List<Bounding> Execute()
        {
            return _db.Fetch<Bounding>("SELECT * FROM Bounding");
        }
    }
}
