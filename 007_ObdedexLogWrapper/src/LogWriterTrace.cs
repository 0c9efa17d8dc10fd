/*
 * Retired trace writer. Its constructor is obsolete as an error, so calling it fails to compile,
 * and both its body and GetLogFilePaths only throw NotImplementedException.
 */
using System;
using System.Collections.ObjectModel;
using Obdedex.LogWrapper.Base;

namespace Obdedex.LogWrapper {
  public class LogWriterTrace : LogWriter {
    [Obsolete("Use your own implementation. Not supported any longer!", true)]
    public LogWriterTrace(String loggerName, object log)
      : base(loggerName) {
      throw new NotImplementedException("This class is not implemented any longer.");
    }

    public override LogLevel CurrentLogLevel {
      get { return LogLevel.Fatal; }
    }
    public override ReadOnlyCollection<String> GetLogFilePaths() {
      throw new NotImplementedException();
    }
  }
}
