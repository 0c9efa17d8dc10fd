namespace Obdedex.LogWrapper
{
    /// <summary>
    /// Factory for the Null implementation of a log writer.
    /// </summary>
    public class LogWriterNullFactory : ICanBuildALogWriter
    {
        /// <summary>
        /// Builds a null log writer.
        /// </summary>
        /// <param name="loggerName">The name of the logger, usually class.typeof.FullName</param>
        /// <returns>An NUll log writer.</returns>
        public IWriteLogs GetLogWriter(string loggerName)
        {
            // Each call builds a new writer; instances are not cached or shared between loggers.
            return new LogWriterNull(loggerName);
        }
    }
}
