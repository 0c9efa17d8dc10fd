namespace Obdedex.LogWrapper.Base
{
    using System;
    using System.Collections.ObjectModel;
    using System.Diagnostics.CodeAnalysis;

    /// <summary>
    /// Provides the implementation and defines the extensibility points for logging.
    /// </summary>
    public abstract class LogWriter : IWriteLogs
    {
        /// <summary>
        /// Is the instance allready disposed?
        /// </summary>
        private bool _isDisposed;

        /// <summary>
        /// Gets the PrefixedLoggerName
        /// </summary>
        private readonly string _loggerName;

        /// <summary>
        /// Returns the maximum LogLevel level
        /// </summary>
        public abstract LogLevel CurrentLogLevel { get; }

        /// <summary>
        /// Return the log file pathes defined in config file.
        /// </summary>
        /// <returns>Paths to the log files</returns>
        public abstract ReadOnlyCollection<string> GetLogFilePaths();

        /// <summary>
        /// Gets the protected name field.
        /// </summary>
        protected string LoggerName
        {
            get { return _loggerName; }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="LogWriter"/> class using the specified name.
        /// </summary>
        /// <param name="loggerName">The class name to use to create the logger.</param>
        protected LogWriter(string loggerName)
        {
            // Stored as given; no null or empty check is made here.
            _loggerName = loggerName;
        }

        #region public logging methods

        /// <summary>
        /// Explicit implementations route interface calls to the virtual overloads, so subclasses
        /// override only those.
        /// </summary>
        void IWriteALogEntry.Log(Type wrapperType, LogLevel level, string logStatement)
        {
            Log(wrapperType, level, logStatement);
        }


        [SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic")]
        [SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters", MessageId = "level")]
        [SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters", MessageId = "wrapperType")]
        [SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters", MessageId = "logStatement")]
        public virtual void Log(Type wrapperType, LogLevel level, string logStatement)
        {
        }

        void IWriteALogEntry.Log(Type wrapperType, LogLevel level, string logStatement, Exception ex)
        {
            Log(wrapperType, level, logStatement, ex);
        }


        [SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic")]
        [SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters", MessageId = "level")]
        [SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters", MessageId = "wrapperType")]
        [SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters", MessageId = "logStatement")]
        [SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters", MessageId = "ex")]
        public virtual void Log(Type wrapperType, LogLevel level, string logStatement, Exception ex)
        {
        }
        #endregion

        #region IDisposable implementation

        /// <summary>
        /// Dispose the instance and releases all resources that are owned by the instance.
        /// </summary>
        /// <param name="disposing">If disposing equals true, the method has been called directly or indirectly by a user's code. 
        /// Managed and unmanaged resources can be disposed.</param>
        protected virtual void Dispose(bool disposing)
        {
            // Guards repeated calls; derived writers release their resources inside the disposing
            // branch.
            if (!this._isDisposed)
            {
                if (disposing)
                {
                    // Dispose managed resources.
                }
            }

            this._isDisposed = true;
        }

        /// <summary>
        /// Disposes the instance and releases all resources that are owned by the classes.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            // No finalizer is declared here, so this only matters if a subclass adds one.
            GC.SuppressFinalize(this);
        }
        #endregion
    }
}
