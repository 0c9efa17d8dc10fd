/*
 * Retired factory marked obsolete as an error, so any use fails to compile; its constructor and
 * GetLogWriter only throw.
 */
using System;
using Obdedex.LogWrapper.Base;

namespace Obdedex.LogWrapper {

  [Obsolete("Use your own implementation. Not supported any longer.", true)]
  public class LogWriterTraceFactory : ICanBuildALogWriter {

    public LogWriterTraceFactory(object log) {
      throw new NotImplementedException("Not supported any longer!");
    }

    public IWriteLogs GetLogWriter(string loggerName) {
      throw new NotImplementedException();
    }
  }
}
