/*
 * Routes all logging through the debug writer, writes one info and one error entry, then reads
 * back and prints what that writer recorded.
 */
using System;
using Obdedex.LogWrapper;

namespace Obdedex.LogWrapper.Example {
  // Sets the debug factory, logs at two levels and prints what the debug writer recorded.
  public static class Program {
    public static void Main() {
      Logger.SetLogWriterFactory(new LogWriterDebugFactory());
      var logger = new Logger();
      logger.Info("Starting up");
      logger.Error("Something failed", new InvalidOperationException("disk full"));

      // The cast works only because the debug factory built the writer; any other writer type
      // would make it throw InvalidCastException.
      var info = ((LogWriterDebug)logger.LogWriter).DebugInfo;
      Console.WriteLine("Counter: " + info.Counter);
      Console.WriteLine("Last level: " + info.LastLogLevel);
      Console.WriteLine("Last statement: " + info.LastLogStatement);
      Console.WriteLine("Last exception: " + info.LastException.Message);
      Console.WriteLine("Calling method: " + info.LastMethodName);
      Console.Write("Log:" + Environment.NewLine + info.Log);
    }
  }
}
