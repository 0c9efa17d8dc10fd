namespace Obdedex.LogWrapper
{
    #region Using


    #endregion

    /// <summary>
    /// Sets priority of logged message. LogLevel objects control 
    /// whether a given message is logged or suppressed. 
    /// </summary>
    public enum LogLevel
    {
        /// <summary>
        /// Comparison relies on the ordering of these values: a message is logged when the writer's
        /// level is at least the message's level.
        /// </summary>
        Fatal = 0,
        Error = 20,
        Warn = 300,
        Info = 4000,
        Debug = 50000,
        Trace = 600000
    }
}
