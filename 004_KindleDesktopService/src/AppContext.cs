/*
 * Keeps one AppData for the process: the first getAppData call builds it and loads it from disk,
 * and later calls return that same object.
 */
namespace KindleDesktopService
{
    using System;

    public class AppContext
    {
        private static AppData m_AppData;

        private AppContext()
        {

        }
        public static AppData getAppData()
        {
            if (m_AppData == null)
            {
                m_AppData = new AppData();
                m_AppData.loadAppData();
            }
            return m_AppData;
        }
    }
}
