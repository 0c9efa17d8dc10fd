namespace Obdedex.LogWrapper
{
    /// <summary>
    /// Builds new log writer objects.
    /// </summary>
    public interface ICanBuildALogWriter
    {
        /// <summary>
        /// Builds the log writer implements with the provided name
        /// </summary>
        /// <param name="loggerName">The name of the logger.</param>
        /// <returns>Build IWriteLogs object</returns>
        IWriteLogs GetLogWriter(string loggerName);
    }
}
