/*
 * Tests the logger through debug writers whose recorded calls can be read back: level filtering,
 * default naming, switching the shared factory and what each call records.
 */
using System;
using Obdedex.LogWrapper;
using Xunit;

namespace Obdedex.LogWrapper.Tests {
  // One class, so the tests that change the shared factory never run side by side.
  public class LoggerTests {
    /// <summary>
    /// Reports Info as its current level, so the logger should drop Debug calls and pass Warn calls
    /// through.
    /// </summary>
    private class InfoLevelWriter : LogWriterDebug {
      public InfoLevelWriter(string name) : base(name) { }
      public override LogLevel CurrentLogLevel { get { return LogLevel.Info; } }
    }

    private class InfoLevelFactory : ICanBuildALogWriter {
      public IWriteLogs GetLogWriter(string loggerName) { return new InfoLevelWriter(loggerName); }
    }

    [Fact]
    public void LoggerWritesOnlyAtLevelsItsWriterAllows() {
      var logger = new Logger("Some.Class", new InfoLevelFactory());
      var info = ((LogWriterDebug)logger.LogWriter).DebugInfo;

      logger.Debug("too verbose");
      logger.Warn("kept");

      // Counter is 1, not 2, because only the Warn call reached the writer.
      Assert.Equal(1, info.Counter);
      Assert.Equal("kept", info.LastLogStatement);
    }

    [Fact]
    public void ParameterlessLoggerIsNamedAfterItsCreatingClass() {
      Assert.Equal(typeof(LoggerTests).FullName, new Logger().LoggerName);
    }

    [Fact]
    public void SetLogWriterFactorySwitchesObservingLoggersAndNullFallsBack() {
      // Clears the shared factory first, since an earlier test may have left one set.
      Logger.SetLogWriterFactory(null);
      using (var logger = new FactoryObservingLogger("Observed")) {
        Assert.IsType<LogWriterNull>(logger.LogWriter);

        Logger.SetLogWriterFactory(new LogWriterDebugFactory());
        Assert.IsType<LogWriterDebug>(logger.LogWriter);

        // Setting null again shows the fallback to the null writer and leaves the factory cleared
        // for later tests.
        Logger.SetLogWriterFactory(null);
        Assert.IsType<LogWriterNull>(logger.LogWriter);
      }
    }

    [Fact]
    public void DebugWriterRecordsTheCall() {
      var logger = new Logger("Recorded", new LogWriterDebugFactory());
      var info = ((LogWriterDebug)logger.LogWriter).DebugInfo;
      var error = new InvalidOperationException("boom");

      logger.Info("first");
      logger.Error("second", error);

      Assert.Equal(2, info.Counter);
      Assert.Equal(LogLevel.Error, info.LastLogLevel);
      Assert.Equal("second", info.LastLogStatement);
      Assert.Same(error, info.LastException);
      // The recorded method name is the caller's full type name, a dot, then the method name.
      Assert.Equal(typeof(LoggerTests).FullName + "." + nameof(DebugWriterRecordsTheCall), info.LastMethodName);
      // Log holds each statement followed by a newline, in call order.
      Assert.Equal("first" + Environment.NewLine + "second" + Environment.NewLine, info.Log);
    }
  }
}
