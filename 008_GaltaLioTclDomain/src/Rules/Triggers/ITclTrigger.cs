namespace GaltaLio.Tcl.Domain.Rules.Triggers
{
    /// <summary>
    /// What starts a rule.
    /// </summary>
    public interface ITclTrigger
    {
    }
}
