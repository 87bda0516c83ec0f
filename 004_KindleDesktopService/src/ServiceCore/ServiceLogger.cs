namespace KindleDesktopService.ServiceCore
{
    using NLog;

    /// <summary>
    /// Wraps one named NLog logger; every message goes to the logger named by LOGGER_NAME.
    /// </summary>
    public class ServiceLogger
    {
        private Logger m_Logger;
        private readonly string LOGGER_NAME = "KindleDesktopServiceLog";

        public ServiceLogger()
        {
            m_Logger = NLog.LogManager.GetLogger(LOGGER_NAME);
        }

        /// <summary>
        /// // log informative messages into service log file
        /// </summary>
        public void logInfo(string msg, params object[] args)
        {
            m_Logger.Info(getLogMessage(msg, args));
        }

        /// <summary>
        /// // log warning messages into service log file
        /// </summary>
        public void logWarn(string msg, params object[] args)
        {
            m_Logger.Warn(getLogMessage(msg, args));
        }

        // log debug messages into service log file
        public void logDebug(string msg, params object[] args)
        {
            m_Logger.Debug(getLogMessage(msg, args));
        }

        /// <summary>
        /// // log errors into service log file
        /// </summary>
        public void logError(string msg, params object[] args)
        {
            m_Logger.Error(getLogMessage(msg, args));
        }

        /// <summary>
        /// Appends each non-null argument after a comma, e.g. ("Upload failed", "x") gives "Upload
        /// failed, x". A non-string argument is written as its ToString.
        /// </summary>
        private string getLogMessage(string msg, params object[] args)
        {
            string message = msg;
            if (args != null)
            {
                for (int i = 0; i <= args.Length - 1; i += 1)
                {
                    if (args[i] != null)
                    {
                        message = message + ", " + args[i];
                    }
                }
            }
            return message;
        }
    }
}
