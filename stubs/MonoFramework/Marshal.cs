// Stand-in for System.Runtime.InteropServices.Marshal.ReleaseComObject, which under Mono throws for
// any object that is not a COM object, such as the managed stand-ins of the native file readers.
// Compiled into a part only when the build is not on Windows. COM objects go on to the framework's
// own Marshal; a managed object is released by disposing it.
using System.Reflection;

namespace System.Runtime.InteropServices
{
    internal static class Marshal
    {
        private static readonly Type FrameworkMarshal = typeof(object).Assembly.GetType("System.Runtime.InteropServices.Marshal");

        public static int ReleaseComObject(object o)
        {
            if (o == null)
                throw new ArgumentNullException("o");
            if (o.GetType().IsCOMObject)
                return (int)FrameworkMarshal.InvokeMember("ReleaseComObject", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Static, null, null, new[] { o });
            var disposable = o as IDisposable;
            if (disposable != null)
                disposable.Dispose();
            return 0;
        }
    }
}
