/*
 * Prepares logging and reports the log file path and whether logging goes to a file.
 */
namespace GaltaLio.Services
{
    public interface ILoggerService
    {
        void Prepare();

        string GetLoggerFilePath();

        bool IsLoggingToFile();
    }
}
