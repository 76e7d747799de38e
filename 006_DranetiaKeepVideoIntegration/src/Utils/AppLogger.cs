using System;
using System.Windows;
using NLog;

namespace Dranetia.Keep.VideoIntegration.Utils
{
    /// <summary>
    /// The integration's log, written through NLog (its configuration decides where to).
    /// DisplayError also shows the message to the user.
    /// </summary>
    public static class AppLogger
    {
        private static readonly Logger Log = LogManager.GetLogger("Dranetia.Keep.VideoIntegration");

        public static void Trace(string message) { Log.Trace(message); }
        public static void Debug(string message) { Log.Debug(message); }
        public static void Info(string message) { Log.Info(message); }
        public static void Warn(string message) { Log.Warn(message); }
        public static void Error(string message) { Log.Error(message); }
        public static void Fatal(string message) { Log.Fatal(message); }

        public static void ErrorException(Exception ex)
        {
            Log.Error(ex, ex.Message);
        }

        public static void DisplayError(string message)
        {
            DisplayError(message, "Error", MessageBoxButton.OK, MessageBoxImage.Error);
        }

        public static void DisplayError(string message, string caption, MessageBoxButton button, MessageBoxImage image)
        {
            Log.Error(message);
            MessageBox.Show(message, caption, button, image);
        }

        /// <summary>The most detailed level the log writes; Off when it writes nothing.</summary>
        public static LogLevel GetLogLevel()
        {
            foreach (var level in LogLevel.AllLoggingLevels)
                if (Log.IsEnabled(level))
                    return level;
            return LogLevel.Off;
        }
    }
}
