/*
 * Records each log call into two LogWriterDebugInfo objects instead of writing output: one owned
 * by this writer, and the static OverallDebugInfo shared by every LogWriterDebug. Log resolves the
 * calling method's full name by walking the stack. SetInfo then stores that name with the level,
 * statement and exception, holding the target's lock. Reporting Trace as the current level and no
 * file paths lets callers log at every level with no output target.
 */
using System;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Reflection;
using System.Runtime.CompilerServices;
using Obdedex.LogWrapper.Base;

namespace Obdedex.LogWrapper {
  public class LogWriterDebug : LogWriter {
    private readonly LogWriterDebugInfo _debugInfo = new LogWriterDebugInfo();

    [SuppressMessage("Microsoft.Security", "CA2104:DoNotDeclareReadOnlyMutableReferenceTypes")]
    public static readonly LogWriterDebugInfo OverallDebugInfo = new LogWriterDebugInfo();

    public override LogLevel CurrentLogLevel {
      get { return LogLevel.Trace; }
    }
    public LogWriterDebugInfo DebugInfo {
      get { return _debugInfo; }
    }

    public LogWriterDebug(string loggerName)
      : base(loggerName) {
    }

    public override ReadOnlyCollection<String> GetLogFilePaths() {
      return new ReadOnlyCollection<string>(new string[] { });
    }

    public override void Log(Type wrapperType, LogLevel level, string logStatement) {
      Log(wrapperType, level, logStatement, null);
    }

    public override void Log(Type wrapperType, LogLevel level, String logStatement, Exception ex) {
      string methodName = GetMethodName(wrapperType);
      SetInfo(DebugInfo, ex, level, methodName, logStatement);
      SetInfo(OverallDebugInfo, ex, level, methodName, logStatement);
    }

    /// <summary>
    /// NoInlining keeps this method as its own stack frame, so indices from the StackTrace built
    /// here line up with the new StackFrame created below.
    /// </summary>
    [MethodImpl(MethodImplOptions.NoInlining)]
    private static String GetMethodName(Type wrapperType) {
      int frameCountThatIsWrapperType = GetFrameCountThatIsType(wrapperType, new StackTrace());

      // The frame just past the outermost wrapper frame is the wrapper's caller. For example,
      // frames GetMethodName, Log, Log, Wrapper.Info, User.Run give index 3, so User.Run is named.
      var wrapperFrame = new StackFrame(frameCountThatIsWrapperType + 1, false);
      var wrapperMethod = wrapperFrame.GetMethod();

      return wrapperMethod.DeclaringType.FullName + "." + wrapperMethod.Name;
    }

    private static int GetFrameCountThatIsType(Type wrapperType, StackTrace trace) {
      var frames = trace.GetFrames();
      int framesCountThatIsDeclaringType = 0;

      for (int i = 0; frames.Length > i; i++) {
        // Later matches overwrite earlier ones, so the highest-index wrapper frame wins. With no
        // match the result stays 0, and frame 1, Log itself, gets named.
        if (ReferenceEquals(frames[i].GetMethod().DeclaringType, wrapperType)) {
          framesCountThatIsDeclaringType = i;
        }
      }

      return framesCountThatIsDeclaringType;
    }

    /// <summary>
    /// Every call increments Counter and overwrites all Last* values; a null ex clears
    /// LastException. Writers on several threads share OverallDebugInfo, so each call holds its lock.
    /// </summary>
    private static void SetInfo(LogWriterDebugInfo info, Exception ex, LogLevel level, String methodName, String logStatement) {
      lock (info) {
        info.Counter += 1;
        info.LastException = ex;
        info.LastLogLevel = level;
        info.LastMethodName = methodName;
        info.LastLogStatement = logStatement;
      }
    }
  }
}
