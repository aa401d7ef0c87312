/*
 * Link in a chain of monthly import handlers. Each link can be given a successor.
 */
namespace QuareTix.MeteoSynModul
{
    public interface IMonthlyImportHandler
    {
        #region Methods

        void HandleRequest(string filename);

        void SetSuccessor(IMonthlyImportHandler successor);

        #endregion Methods
    }
}
