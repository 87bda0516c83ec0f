/*
 * Owns the single SQLite connection and command used for metrics. The static constructor opens the
 * database file and creates the table on first use of the class.
 */
namespace KindleDesktopService.ServiceCore
{
    using System.Data.SQLite;

    class SQLiteUtil
    {
        private static SQLiteConnection m_connection;
        /// <summary>
        /// Shared by every method: each call sets its own CommandText, and only logMetric uses
        /// parameters, which it clears first.
        /// </summary>
        private static SQLiteCommand m_command;

        static SQLiteUtil()
        {
            connectDB();
            createTable();
        }

        private static void connectDB()
        {
            m_connection = new SQLiteConnection();
            m_command = new SQLiteCommand();
            m_connection.ConnectionString = MetricsConstants.DB_CREATE_STRING;
            m_connection.Open();
            m_command.Connection = m_connection;
        }

        private static void createTable()
        {
            m_command.CommandText = MetricsConstants.CREATE_TABLE_QUERY;
            m_command.ExecuteNonQuery();
        }

        public static void purgeMetrics()
        {
            m_command.CommandText = MetricsConstants.TRUNCATE_QUERY;
            m_command.ExecuteNonQuery();
        }

        /// <summary>
        /// The reader runs on the shared command and stays open until the caller closes it;
        /// getMetricsString closes it before flushMetrics calls purgeMetrics.
        /// </summary>
        public static SQLiteDataReader getMetrics()
        {
            m_command.CommandText = MetricsConstants.SELECT_QUERY;
            return m_command.ExecuteReader();
        }

        public static void logMetric(Metric metric)
        {
            if (m_connection == null)
            {
                connectDB();
            }
            m_command.CommandText = MetricsConstants.INSERT_QUERY;
            m_command.Parameters.Clear();
            m_command.Parameters.Add(new SQLiteParameter(MetricsConstants.COLUMN_PLACEHOLDER_NAME, metric.MetricName));
            m_command.Parameters.Add(new SQLiteParameter(MetricsConstants.COLUMN_PLACEHOLDER_VALUE, metric.MetricValue));
            m_command.Parameters.Add(new SQLiteParameter(MetricsConstants.COLUMN_PLACEHOLDER_UNIT, metric.MetricUnit));
            m_command.ExecuteNonQuery();
        }
    }
}
