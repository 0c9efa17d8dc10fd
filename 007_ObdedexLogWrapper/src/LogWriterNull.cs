namespace Obdedex.LogWrapper
{
    using System.Collections.ObjectModel;
    using System.Collections.Generic;

    /// <summary>
    /// Wrapper for the null logger objects.
    /// </summary>
    public class LogWriterNull : Obdedex.LogWrapper.Base.LogWriter
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="LogWriterNull"/> class
        /// </summary>
        /// <param name="name">The logger name.</param>
        public LogWriterNull(string name)
            : base(name)
        {
        }

        /// <summary>
        /// Gets current log level
        /// </summary>
        public override LogLevel CurrentLogLevel
        {
            // Fatal is the lowest value, so only Fatal entries pass the logger's level check; Log
            // itself writes nothing anyway.
            get { return LogLevel.Fatal; }
        }


        /// <summary>
        /// Null implementation.
        /// </summary>
        public override ReadOnlyCollection<string> GetLogFilePaths()
        {
            // Returns a fresh empty collection on each call, never null.
            return new ReadOnlyCollection<string>(new List<string>());
        }
    }
}
