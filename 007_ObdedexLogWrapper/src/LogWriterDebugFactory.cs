/*
 * Factory that hands out a fresh LogWriterDebug for each requested logger name.
 */
using Obdedex.LogWrapper.Base;

namespace Obdedex.LogWrapper {
  public class LogWriterDebugFactory : ICanBuildALogWriter {

    public IWriteLogs GetLogWriter(string loggerName) {
      return new LogWriterDebug(loggerName);
    }
  }
}
