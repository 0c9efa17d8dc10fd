namespace Obdedex.LogWrapper.Base
{
    using System;

    /// <summary>
    /// Should be used in constructor chains and local logging, for example in unit tests.
    /// Do not inherit for public exposed loggers, this leads to overwriter by ones derived class.
    /// </summary>
    internal class FactoryObservingLogger : Logger, IDisposable
    {
        /// <summary>
        /// Set on the first Dispose call so a later call does not try to unsubscribe again.
        /// </summary>
        private bool _isDisposed;

        /// <summary>
        /// Gets the type on which all <see cref="LogWrapper.Base.FactoryObservingLogger"/> implementations are be based.
        /// </summary>
        protected override Type LoggerType
        {
            // Fixed to this type so derived classes all report the same wrapper type to the
            // writer.
            get { return typeof(FactoryObservingLogger); }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="FactoryObservingLogger"/> class using the specified name.
        /// </summary>
        /// <param name="fullClassName">The class name to use to create the logger</param>
        public FactoryObservingLogger(string fullClassName)
            : base(fullClassName)
        {
            // Subscribes after the base constructor has built the first writer, so a later factory
            // change replaces it.
            Init();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="FactoryObservingLogger"/> class using the specified name and log writer factory.
        /// </summary>
        /// <param name="fullClassName">The name.</param>
        /// <param name="logWriterFactory">The log writer factory.</param>
        public FactoryObservingLogger(string fullClassName, ICanBuildALogWriter logWriterFactory)
            : base(fullClassName, logWriterFactory)
        {
            Init();
        }

        private void Init()
        {
            // The event is static, so the logger stays reachable until Dispose removes this
            // handler.
            Logger.LogWriterFactoryChanged += OnLogWriterFactoryChanged;
        }

        private void OnLogWriterFactoryChanged(object sender, LogWriterFactoryChangedEventArgs e)
        {
            // Switches to the new factory, replacing any factory passed to the constructor.
            RebuildLogWriter(e.NewLogWriterFactory);
        }

        /// <summary>
        /// Dispose inherited observer instance, but leave the singelton intact.
        /// </summary>
        /// <param name="disposing">If disposing equals true, managed resources should be disposed</param>
        protected virtual void Dispose(bool disposing)
        {
            if (!this._isDisposed)
            {
                if (disposing)
                {
                    // Only the subscription is released; the static factory and the current writer
                    // are left as they are.
                    Logger.LogWriterFactoryChanged -= OnLogWriterFactoryChanged;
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
            // No finalizer is declared here, so this only stops finalizers that derived classes
            // might add.
            GC.SuppressFinalize(this);
        }
    }
}
