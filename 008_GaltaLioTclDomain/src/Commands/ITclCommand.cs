namespace GaltaLio.Tcl.Domain.Commands
{
    /// <summary>
    /// Interface for TclCommands classes
    /// </summary>
    public interface ITclCommand
    {
        /// <summary>
        /// Returns complete Tcl text for one command, ready to append after the previous one.
        /// </summary>
        string ToTcl();
    }
}
