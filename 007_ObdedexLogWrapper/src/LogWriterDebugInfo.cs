/*
 * Holds what a LogWriterDebug captures: a call count, the latest level, statement, exception and
 * method name, and a running text of every statement.
 */
using System;
using System.Text;

namespace Obdedex.LogWrapper {
  public class LogWriterDebugInfo {
    private int _counter;

    private string _lastLogStatement;
    private LogLevel _lastLogLevel;
    private Exception _lastException;
    private String _lastMethodName;
    private StringBuilder _log = new StringBuilder();

    public int Counter {
      get { return _counter; }
      internal set { _counter = value; }
    }
    public String LastLogStatement {
      get { return _lastLogStatement; }
      // Each assignment appends a line to the accumulated Log, so the history grows with every
      // call until Reset.
      internal set {
        _lastLogStatement = value;
        _log.AppendLine(_lastLogStatement);
      }
    }
    [Obsolete("Use 'LastLogStatement'")]
    public String LastMessage {
      get { return this.LastLogStatement; }
    }
    public LogLevel LastLogLevel {
      get { return _lastLogLevel; }
      internal set { _lastLogLevel = value; }
    }
    public Exception LastException {
      get { return _lastException; }
      internal set { _lastException = value; }
    }
    public String LastMethodName {
      get { return _lastMethodName; }
      internal set { _lastMethodName = value; }
    }

    public String Log {
      get { return _log.ToString(); }
    }

    /// <summary>
    /// Returns all values to defaults: Fatal as the level, empty strings rather than null, and a
    /// new empty buffer for Log.
    /// </summary>
    public void Reset() {
      _counter = 0;
      _lastLogStatement = String.Empty;
      _lastMethodName = String.Empty;
      _lastLogLevel = LogLevel.Fatal;
      _lastException = null;
      _log = new StringBuilder();
    }
  }
}
