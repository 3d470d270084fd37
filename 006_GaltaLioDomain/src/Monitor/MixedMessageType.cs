namespace GaltaLio.Domain.Monitor
{
    /// <summary>
    /// Order sets the values. None is last (3), not 0.
    /// </summary>
    public enum MixedMessageType
    {
        /// <summary>
        /// Подготвка на връзката, пращане на код за вид сесия.
        /// </summary>
        ServerStart,

        /// <summary>
        /// Пращане на команда.
        /// </summary>
        CommandAndArguments,

        /// <summary>
        /// Съобщения, фрагментирани в няколко пакета.
        /// </summary>
        FragmentedMessage,

        /// <summary>
        /// Нищо.
        /// </summary>
        None
    }
}
