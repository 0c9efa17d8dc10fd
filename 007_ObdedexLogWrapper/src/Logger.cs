/*
 * Public logger that passes a class name, with an optional log-writer factory, to the base logger,
 * or takes it from the type whose method constructed it.
 */
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using Obdedex.LogWrapper.Base;

namespace Obdedex.LogWrapper
{
  public class Logger : Base.Logger
  {
    /// <summary>
    /// NoInlining here and on the helper keeps both as real stack frames, so the helper's fixed
    /// depth of 2 still reaches the constructing method.
    /// </summary>
    [MethodImpl(MethodImplOptions.NoInlining)]
    public Logger()
      : base(GetCurrentClassName()) {
    }

    public Logger(string fullClassName) : base(fullClassName) {
    }

    public Logger(string fullClassName, ICanBuildALogWriter logWriterFactory) : base(fullClassName, logWriterFactory) {
    }

    [MethodImpl(MethodImplOptions.NoInlining)]
    private static string GetCurrentClassName() {

      var frame = new StackFrame(2, false);

      return frame.GetMethod().DeclaringType.FullName;
    }
  }
}
