/*
 * Passes a class name, and optionally a log-writer factory, to the base factory-observing logger,
 * or finds the name of the creating type from the stack.
 */
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using Obdedex.LogWrapper.Base;

namespace Obdedex.LogWrapper {
  internal class FactoryObservingLogger : Base.FactoryObservingLogger {
    [MethodImpl(MethodImplOptions.NoInlining)]
    public FactoryObservingLogger()
      : base(GetCurrentClassName()) {      
    }

    public FactoryObservingLogger(string fullClassName)
      : base(fullClassName) {
    }

    public FactoryObservingLogger(string fullClassName, ICanBuildALogWriter logWriterFactory)
      : base(fullClassName, logWriterFactory) {
    }

    [MethodImpl(MethodImplOptions.NoInlining)]
    private static string GetCurrentClassName() {

      // Frame 0 is this method and frame 1 the parameterless constructor, so frame 2 is the method
      // that created the logger.
      var frame = new StackFrame(2, false);

      return frame.GetMethod().DeclaringType.FullName;
    }
  }
}
