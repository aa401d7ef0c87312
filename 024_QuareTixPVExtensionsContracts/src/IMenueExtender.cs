/*
 * Declares a contract for a plugin menu entry with string identifiers, error messages and a click
 * handler receiving project data.
 */
namespace QuareTix.PV.Extensions.Contracts
{
    public interface IMenueExtender
    {
        string Name { get; }
        
        string ParentMenueItemId { get; }

        string BeforeMenuItemId { get; }

        string[] ErrorMessages { get; }

        void OnClick(PluginProjectDataModel pluginProjectDataModel);
    }
}
