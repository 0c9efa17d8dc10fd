namespace Obdedex.LogWrapper
{
    using System;
    using System.Collections.ObjectModel;

    /// <summary>
    /// Interface for low level logging implementations.
    /// </summary>
    public interface IWriteLogs : IWriteALogEntry, IDisposable
    {
        /// <summary>
        /// Returns the current log level
        /// </summary>
        LogLevel CurrentLogLevel { get; }

        /// <summary>
        /// Return the log file pathes defined in config file.
        /// </summary>
        /// <returns>Paths to the log files</returns>
        ReadOnlyCollection<string> GetLogFilePaths();
    }
}
