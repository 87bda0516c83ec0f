/*
 * Shares one ServiceLogger, made on first request; after resetLogger the next call makes a new
 * one, but the static LOG fields keep the old one.
 */
namespace KindleDesktopService.ServiceCore
{
    public class LoggerInstance
    {
        private static ServiceLogger m_serviceLogger;

        private LoggerInstance()
        {
        }

        public static ServiceLogger getLogger()
        {
            if (m_serviceLogger == null)
            {
                m_serviceLogger = new ServiceLogger();
            }
            return m_serviceLogger;
        }

        public static void resetLogger()
        {
            m_serviceLogger = null;
        }
    }
}
