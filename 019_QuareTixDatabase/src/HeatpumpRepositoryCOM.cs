using System;
using System.Collections;
using System.Linq;
using System.Runtime.InteropServices;
using QuareTix.Database.Interfaces;
using QuareTix.Database.Model.Common;
using QuareTix.Database.Model.Heatpump;

namespace QuareTix.Database
{
    /// <summary>
    /// Heat pump facade. Its delete methods take object parameters and drop any call whose
    /// arguments are not the expected heat pump types.
    /// </summary>
    [ComVisible(true)]
    public class HeatpumpRepositoryCOM : ProductRepositoryCOM
    {
        private readonly IHeatpumpRepository _repository;

        public HeatpumpRepositoryCOM(IHeatpumpRepository repository) : base(repository)
        {
            _repository = repository;
        }

        #region InitializeCollectionsOf

        /// <summary>
        /// Trigger the ghost initialization of the passed waermepumpe.
        /// </summary>
        /// <param name="waermepumpe">should be of type Waermepumpe</param>
        public override void InitializeCollectionsOf(object waermepumpe)
        {
            // This override makes null and non-Waermepumpe arguments a no-op, where the base
            // method would throw on the cast.
            if (waermepumpe == null || !(waermepumpe is Waermepumpe))
                return;

            _repository.InitializeCollectionsOf((Product)waermepumpe);
        }    

        #endregion

        #region Delete Operations

        /// <summary>
        /// Delete the passed einsatzgrenze from the passed waermepumpe
        /// </summary>
        /// <param name="domainObject">a waermepumpe</param>
        /// <param name="childObject">a child of that waermepumpe, e.g. an einsatzgrenze</param>
        public void DeleteEinsatzgrenze(object domainObject, object childObject)
        {
            // Both checks must pass before the delete runs; if either object is the wrong type,
            // nothing is deleted.
            if (domainObject == null || !(domainObject is Waermepumpe))
                return;

            if (childObject == null || !(childObject is Einsatzgrenze))
                return;

            _repository.DeleteEinsatzgrenze((Waermepumpe)domainObject, (Einsatzgrenze)childObject);
        }

        /// <summary>
        /// Delete every Einsatzgrenze of the passed Waermepumpe
        /// </summary>
        /// <param name="domainObject">A Waermepumpe whose EinsatzGrenzen are wanted to be deleted.</param>
        public void DeleteAllEinsatzgrenzen(object domainObject)
        {
            // A null or non-Waermepumpe argument is ignored.
            if (domainObject == null || !(domainObject is Waermepumpe))
                return;

            _repository.DeleteAllEinsatzgrenzen((Waermepumpe)domainObject);
        }

        /// <summary>
        /// Delete the passed pruefpunkt from the passed waermepumpe
        /// </summary>
        /// <param name="waermepumpe">a Waermepumpe</param>
        /// <param name="pruefpunkt">a Pruefpunkt of that Waermepumpe</param>
        public void DeletePruefpunkt(object waermepumpe, object pruefpunkt)
        {
            // The Pruefpunkt is only deleted when both arguments have the expected types.
            if (waermepumpe == null || !(waermepumpe is Waermepumpe))
                return;

            if (pruefpunkt == null || !(pruefpunkt is Pruefpunkt))
                return;

            _repository.DeletePruefpunkt((Waermepumpe)waermepumpe, (Pruefpunkt)pruefpunkt);
        }

        /// <summary>
        /// Delete every Pruefpunkt of the passed Waermepumpe
        /// </summary>
        /// <param name="waermepumpe">waermepumpe whose Pruefpunkte are wanted to be deleted</param>
        public void DeleteAllPruefpunkte(object waermepumpe)
        {
            if (waermepumpe == null || !(waermepumpe is Waermepumpe))
                return;

            _repository.DeleteAllPruefpunkte((Waermepumpe)waermepumpe);
        }
        #endregion

        /// <summary>
        /// Holt alle Prüfpunkte für eine Wärmepumpe
        /// </summary>
        /// <param name="productID">ProductID der Wärmepumpe</param>
        public virtual ArrayList GetPruefpunkte(string productID)
        {
            // An unknown ID gives an empty list, but a found product that is not a Waermepumpe
            // throws InvalidCastException on the cast below.
            Product p = _repository.GetProductByID(new Guid(productID));
            // Reading Pruefpunkte may need the product's collections to be loaded;
            // InitializeCollectionsOf exists for that purpose.
            return p == null ? 
                new ArrayList() : 
                new ArrayList(((Waermepumpe)p).Pruefpunkte.ToArray());
        }

        /// <summary>
        /// Holt alle Einsatzgrenzen für eine Wärmepumpe
        /// </summary>
        /// <param name="productID">ProductID der Wärmepumpe</param>
        public virtual ArrayList GetEinsatzgrenzen(string productID)
        {
            // This has the same rules as GetPruefpunkte: null gives an empty list, and a
            // non-heat-pump product throws.
            Product p = _repository.GetProductByID(new Guid(productID));
            return p == null ? 
                new ArrayList() : 
                new ArrayList(((Waermepumpe)p).Einsatzgrenzen.ToArray());
        }
    }
}
