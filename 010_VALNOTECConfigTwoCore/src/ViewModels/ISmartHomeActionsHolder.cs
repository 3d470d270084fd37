namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// A smart home rule or scene that the add-action dialog adds its action to.
    /// </summary>
    public interface ISmartHomeActionsHolder
    {
    }
}
