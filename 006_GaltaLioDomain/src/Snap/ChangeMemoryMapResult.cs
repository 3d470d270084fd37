namespace GaltaLio.Domain.Snap
{
    /// <summary>
    /// Correct is 0; the failures follow in declaration order.
    /// </summary>
    public enum ChangeMemoryMapResult
    {
        Correct,
        AuthorizationError,
        MemoryRangeError,
        FlashWriteError,
        MemorySizeError,
        BufferSizeError,
        Error,

        // Members that no name above stands for.
        SnapCanceledByConnectionException = 7
    }
}
