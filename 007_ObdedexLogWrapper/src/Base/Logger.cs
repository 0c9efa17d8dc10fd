using System.Runtime.CompilerServices;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;

namespace Obdedex.LogWrapper.Base
{
    using System;
    using System.Diagnostics;

    /// <summary>
    /// Defines a simple interface for logging.<seealso cref="Logger"/>
    /// </summary>
    public class Logger
    {
        // ReSharper disable once InconsistentNaming
        private readonly string _loggerName;

        /// <summary>
        /// The log writer used for logging.
        /// </summary>
        private IWriteLogs _logWriter;

        /// <summary>
        /// The factory used to generate the log writer.
        /// </summary>
        private ICanBuildALogWriter _logWriterFactory;

        /// <summary>
        /// The type used to initialise this logger.
        /// </summary>
        private Type _loggerType;

        /// <summary>
        /// Occurs when the logger factory changed. Should not be used outside the <see cref="LogWrapper.Base"/> namespace.
        /// </summary>
        protected internal static event EventHandler<LogWriterFactoryChangedEventArgs> LogWriterFactoryChanged;

        internal string LoggerName
        {
            get { return _loggerName; }
        }

        internal bool LogLevelAllowsLogging(LogLevel designatedLogLevel)
        {
            // Larger values are more verbose: a writer at Info (4000) allows Warn (300) but
            // rejects Debug (50000).
            return _logWriter.CurrentLogLevel >= designatedLogLevel;
        }

        /// <summary>
        /// Gets the currently set log level.
        /// </summary>
        public LogLevel CurrentLogLevel
        {
            get { return _logWriter.CurrentLogLevel; }
        }

        /// <summary>
        /// Gets the IWriteLogs instance, which is yhe actual log writer.
        /// Do not use this property. Introduced for VS custom editor only.
        /// </summary>
        public IWriteLogs LogWriter
        {
            get { return _logWriter; }
        }

        /// <summary>
        /// Gets the Log writer factory.
        /// </summary>
        // ReSharper disable once UnusedMember.Global
        protected ICanBuildALogWriter LogWriterFactory
        {
            get { return _logWriterFactory; }
        }


        /// <summary>
        /// Gets the type on which all <see cref="Logger"/> implementations are be based.
        /// </summary>
        protected virtual Type LoggerType
        {
            get
            {
                if (_loggerType == null)
                {
                    // Cached on first read; derived classes override the property instead of
                    // setting this field.
                    _loggerType = typeof(Logger);
                }

                return _loggerType;
            }
        }

        /// <summary>
        /// Assigns a new log writer factory to the singelton. The interfaces and the type of the instances of <see cref="Logger"/> are being recreated.
        /// </summary>
        /// <param name="logWriterFactory">The log writer factory.</param>
        public static void SetLogWriterFactory(ICanBuildALogWriter logWriterFactory)
        {
            // Same-type factories count as equal, so passing another instance of the configured
            // type raises no event.
            if (NewAndOldAreDifferent(logWriterFactory))
            {
                SetFactory(logWriterFactory);

                if (LogWriterFactoryChanged != null)
                {
                    // The configured factory is both sender and payload; with null passed in, it
                    // is the null factory, not null.
                    LogWriterFactoryChanged(ConfiguredLogWriterFactory, new LogWriterFactoryChangedEventArgs { NewLogWriterFactory = ConfiguredLogWriterFactory });
                }
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Logger"/> class using the specified name.
        /// </summary>
        /// <param name="fullClassName">The class name to use to create the logger</param>
        public Logger(string fullClassName)
            : this(fullClassName, ConfiguredLogWriterFactory)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Logger"/> class using the specified name and an <see cref="ICanBuildALogWriter"/>.
        /// </summary>
        /// <param name="fullClassName">The class name to use to create the logger</param>
        /// <param name="logWriterFactory">the <see cref="ICanBuildALogWriter"/> in use by this logger </param>
        public Logger(string fullClassName, ICanBuildALogWriter logWriterFactory)
        {
            // An empty name is rejected too, though the exception reports it as null.
            if (string.IsNullOrEmpty(fullClassName))
            {
                throw new ArgumentNullException("fullClassName");
            }

            this._loggerName = fullClassName;
            // A null factory here is not replaced by the null factory, so writer creation needs a
            // real factory.
            RebuildLogWriter(logWriterFactory);
        }

        private static void SetFactory(ICanBuildALogWriter logWriterFactory)
        {
            if (logWriterFactory == null)
            {
                // Null falls back to the do-nothing factory so the configured factory is never
                // null.
                ConfiguredLogWriterFactory = new LogWriterNullFactory();
            }
            else
            {
                ConfiguredLogWriterFactory = logWriterFactory;
            }
        }

        private static bool NewAndOldAreDifferent(ICanBuildALogWriter logWriterFactory)
        {
            // Null always counts as a change, so each null call resets to a new null factory and
            // raises the event.
            return logWriterFactory == null || TypesAreDifferent(logWriterFactory);
        }

        private static bool TypesAreDifferent(ICanBuildALogWriter logWriterFactory)
        {
            return !(ConfiguredLogWriterFactory.GetType() == logWriterFactory.GetType());
        }

        /// <summary>
        /// Rebuilds the log writers for all loggers
        /// </summary>
        /// <param name="newLogWriterFactory">The new log writer factory.</param>
        protected void RebuildLogWriter(ICanBuildALogWriter newLogWriterFactory)
        {
            this._logWriterFactory = newLogWriterFactory;
            // The old writer is dropped without being disposed.
            _logWriter = LogWriterFactory.GetLogWriter(LoggerName);
        }

        #region specific level methods

        public void Debug(string logStatement)
        {
            Log(LogLevel.Debug, logStatement);
        }

        public void Debug(string logStatement, Exception exception)
        {
            Log(LogLevel.Debug, logStatement, exception);
        }

        [Obsolete("Use Method without 'Exception' postfix.")]
        public void DebugException(string logStatement, Exception exception)
        {
            Log(LogLevel.Debug, logStatement, exception);
        }


        public void Debug(string logStatement, params object[] args)
        {
            Log(LogLevel.Debug, logStatement, args);
        }

        public void Info(string logStatement)
        {
            Log(LogLevel.Info, logStatement);
        }

        public void Info(string logStatement, Exception exception)
        {
            Log(LogLevel.Info, logStatement, exception);
        }

        [Obsolete("Use Method without 'Exception' postfix.")]
        public void InfoException(string logStatement, Exception exception)
        {
            Log(LogLevel.Info, logStatement, exception);
        }

        public void Info(string logStatement, params object[] args)
        {
            Log(LogLevel.Info, logStatement, args);
        }

        public void Warn(string logStatement)
        {
            Log(LogLevel.Warn, logStatement);
        }

        public void Warn(string logStatement, Exception exception)
        {
            Log(LogLevel.Warn, logStatement, exception);
        }

        [Obsolete("Use Method without 'Exception' postfix.")]
        public void WarnException(string logStatement, Exception exception)
        {
            Log(LogLevel.Warn, logStatement, exception);
        }

        public void Warn(string logStatement, params object[] args)
        {
            Log(LogLevel.Warn, logStatement, args);
        }

        public void Error(string logStatement)
        {
            Log(LogLevel.Error, logStatement);
        }

        public void Error(string logStatement, Exception exception)
        {
            Log(LogLevel.Error, logStatement, exception);
        }

        [Obsolete("Use Method without 'Exception' postfix.")]
        public void ErrorException(string logStatement, Exception exception)
        {
            Log(LogLevel.Error, logStatement, exception);
        }

        public void Error(string logStatement, params object[] args)
        {
            Log(LogLevel.Error, logStatement, args);
        }

        public void Fatal(string logStatement)
        {
            Log(LogLevel.Fatal, logStatement);
        }

        public void Fatal(string logStatement, Exception exception)
        {
            Log(LogLevel.Fatal, logStatement, exception);
        }

        [Obsolete("Use Method without 'Exception' postfix.")]
        public void FatalException(string logStatement, Exception exception)
        {
            Log(LogLevel.Fatal, logStatement, exception);
        }

        public void Fatal(string logStatement, params object[] args)
        {
            Log(LogLevel.Fatal, logStatement, args);
        }

        public void Trace(string logStatement)
        {
            Log(LogLevel.Trace, logStatement);
        }

        public void Trace(string logStatement, Exception exception)
        {
            Log(LogLevel.Trace, logStatement, exception);
        }

        [Obsolete("Use Method without 'Exception' postfix.")]
        public void TraceException(string logStatement, Exception exception)
        {
            Log(LogLevel.Trace, logStatement, exception);
        }

        public void Trace(string logStatement, params object[] args)
        {
            Log(LogLevel.Trace, logStatement, args);
        }

        #endregion

        #region generic log methods

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Log(LogLevel level, string logStatement)
        {
            if (LogLevelAllowsLogging(level))
            {
                _logWriter.Log(LoggerType, level, logStatement);
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Log(LogLevel level, string logStatement, Exception ex)
        {
            if (LogLevelAllowsLogging(level))
            {
                _logWriter.Log(LoggerType, level, logStatement, ex);
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Log(LogLevel level, string logStatement, params object[] args)
        {
            // Null or empty args skip formatting, so braces in a plain message are not parsed as
            // placeholders.
            if ((args != null) && (args.Length > 0))
            {
                // Checks the level before formatting so suppressed messages cost no string.Format
                // call.
                if (LogLevelAllowsLogging(level))
                {
                    // Formats with the invariant culture, so numbers and dates do not depend on
                    // the thread culture.
                    Log(level, string.Format(CultureInfo.InvariantCulture, logStatement, args));
                }
            }
            else
            {
                Log(level, logStatement);
            }
        }
        
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Log(LogLevel level, Exception ex, string logStatement, params object[] args)
        {
            // Same as the overload above, with the exception passed through to the writer.
            if ((args != null) && (args.Length > 0))
            {
                if (LogLevelAllowsLogging(level))
                {
                    Log(level, string.Format(CultureInfo.InvariantCulture, logStatement, args), ex);
                }
            }
            else
            {
                Log(level, logStatement, ex);
            }
        }
        #endregion

        #region public classes
        protected internal class LogWriterFactoryChangedEventArgs : EventArgs
        {
            public ICanBuildALogWriter NewLogWriterFactory { get; set; }
        }
        #endregion

        #region static members   
        /// <summary>
        /// This is instantiated via ConfiguredLogWriterFactory.
        /// </summary>
        [SuppressMessage("Microsoft.Usage", "CA2211:NonConstantFieldsShouldNotBeVisible")]
        protected static ICanBuildALogWriter ConfiguredLogWriterFactory = new LogWriterNullFactory();
        #endregion
    }
}
