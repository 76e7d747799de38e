namespace TelviRex
{
    /// <summary>Writes diagnostics to the debug listeners.</summary>
    public static class DebugUtility
    {
        public static void WriteLine(string message)
        {
            System.Diagnostics.Debug.WriteLine(message);
        }

        public static void WriteLine(string format, params object[] args)
        {
            System.Diagnostics.Debug.WriteLine(string.Format(format, args));
        }
    }
}
