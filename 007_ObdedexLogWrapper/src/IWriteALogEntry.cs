namespace Obdedex.LogWrapper
{
    using System;

    /// <summary>
    /// Writes a single log entry.
    /// Provides no custom context information.
    /// <see cref="IWriteLogs"/>
    /// </summary>
    public interface IWriteALogEntry
    {

        /// <summary>
        /// Implementers of this function must deal with logging at all levels
        /// </summary>
        /// <param name="wrapperType">The location who is calling the log writer.</param>
        /// <param name="level">The level the message is being logged at.</param>
        /// <param name="logStatement">The text of the message.</param>
        void Log(Type wrapperType, LogLevel level, string logStatement);

        /// <summary>
        /// Implementers of this function must deal with logging at all levels
        /// </summary>
        /// <param name="wrapperType">The location who is calling the log writer.</param>
        /// <param name="level">The level the message is being logged at.</param>
        /// <param name="logStatement">The text of the message.</param>
        /// <param name="ex">The exception to log.</param>
        void Log(Type wrapperType, LogLevel level, string logStatement, Exception ex);

    }
}
