using System;
using System.Globalization;
using System.Linq;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// This class provides logging capabilities for the application.
    /// </summary>
    public static class Logger
    {
        /// <summary>
        /// Raised when a trace log message is generated.
        /// </summary>
        public static event EventHandler<LogEventArgs> OnTrace;

        /// <summary>
        /// Raised when a debug log message is generated.
        /// </summary>
        public static event EventHandler<LogEventArgs> OnDebug;

        /// <summary>
        /// Raised when a warn log message is generated.
        /// </summary>
        public static event EventHandler<LogEventArgs> OnWarn;

        /// <summary>
        /// Raised when an error log message is generated.
        /// </summary>
        public static event EventHandler<LogEventArgs> OnError;

        internal static void Trace(object message)
        {
            OnTrace?.Invoke(null, new LogEventArgs(message));
        }

        internal static void Debug(object message)
        {
            OnDebug?.Invoke(null, new LogEventArgs(message));
        }

        internal static void Warn(object message)
        {
            OnWarn?.Invoke(null, new LogEventArgs(message));
        }

        internal static void Error(object message)
        {
            OnError?.Invoke(null, new LogEventArgs(message));
        }

        internal static void Error(object message, Exception exception)
        {
            OnError?.Invoke(null, new LogEventArgs(message, exception));
        }

        internal static string BuildMethodCall(string methodName, params object[] parameters)
        {
            var parameterList = BuildParameterList(parameters);
            return $"{methodName}({parameterList})";
        }

        internal static string BuildParameterList(params object[] parameters)
        {
            if (parameters == null)
                return string.Empty;
            return string.Join(", ", parameters.Select(GetDisplayString));
        }

        private static string GetDisplayString(object parameter)
        {
            if (parameter is string)
                return $"\"{parameter}\"";
            if (parameter is bool)
                return parameter.ToString().ToLower(CultureInfo.CurrentCulture);
            return parameter != null ? parameter.ToString() : "null";
        }
    }
}
