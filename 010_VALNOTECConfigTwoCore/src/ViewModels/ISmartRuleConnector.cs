namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// A page whose element (partition, input, output) smart home rules can refer to.
    /// </summary>
    public interface ISmartRuleConnector<T>
    {
        T Connector { get; }
    }
}
