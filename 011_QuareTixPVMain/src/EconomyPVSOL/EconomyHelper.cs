/*
 * Wraps a model object passed in by the caller; CalculateDerivedValues writes to that shared model
 * and only sets its economy result Eigenkapitalrendite to zero.
 */
using QuareTix.PV.Main.EconomyPVSOL;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.Simulation;


  
namespace QuareTix.PV.Main.EconomyPVSOL
{
    public class EconomyHelper
    {
        ModelClass data;

        public EconomyHelper(ModelClass data)
        {
            this.data = data;
        }

        public void CalculateDerivedValues()
        {
            this.data.EconomyModel.Results.Eigenkapitalrendite = 0;
        }
    }
}
