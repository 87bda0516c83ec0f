/*
 * Holds the SQLite file location, the table layout and the SQL text for the metrics store, plus
 * the URL parts used to send metrics.
 */
namespace KindleDesktopService.ServiceCore
{
    using System;
    using System.IO;

    class MetricsConstants
    {
        public static readonly string METRICS_DB_PATH = Path.Combine(AppConfig.SERVICE_ROOT_FOLDER, "KindleDesktopService.db");
        /// <summary>
        /// System.Data.SQLite connection string; Version=3 selects the SQLite 3 file format.
        /// </summary>
        public static readonly string DB_CREATE_STRING = "Data Source=" + METRICS_DB_PATH + ";Version=3;";

        public static readonly string TABLE_NAME = "M_T";
        public static readonly string KEY_COLUMN = "Ag";
        public static readonly string NAME_COLUMN = "Na";
        public static readonly string VALUE_COLUMN = "Va";
        public static readonly string UNIT_COLUMN = "Un";
        public static readonly string BOOK_ID_COLUMN = "BI;";

        public static readonly string COLUMN_PLACEHOLDER_KEY = "@key";
        public static readonly string COLUMN_PLACEHOLDER_NAME = "@name";
        public static readonly string COLUMN_PLACEHOLDER_VALUE = "@value";
        public static readonly string COLUMN_PLACEHOLDER_UNIT = "@unit";

        public static readonly int BATCH_COUNT = 10;

        /// <summary>
        /// The key column Ag is INTEGER PRIMARY KEY, so SQLite fills it on insert, and INSERT_QUERY
        /// sets only the name, value and unit.
        /// </summary>
        public static readonly string CREATE_TABLE_QUERY = "CREATE TABLE IF NOT EXISTS " + TABLE_NAME + "(" + KEY_COLUMN + " INTEGER PRIMARY KEY  NOT NULL, " + NAME_COLUMN + " TEXT, " + VALUE_COLUMN + " TEXT, " + UNIT_COLUMN + " TEXT);";
        public static readonly string INSERT_QUERY = "INSERT INTO " + TABLE_NAME + "(" + NAME_COLUMN + "," + VALUE_COLUMN + "," + UNIT_COLUMN + ") VALUES(" + COLUMN_PLACEHOLDER_NAME + "," + COLUMN_PLACEHOLDER_VALUE + "," + COLUMN_PLACEHOLDER_UNIT + ")";
        /// <summary>
        /// Each flush reads and deletes at most BATCH_COUNT rows, e.g. 25 stored metrics take three
        /// flushes of 10, 10 and 5.
        /// </summary>
        public static readonly string SELECT_QUERY = "SELECT * FROM " + TABLE_NAME + " LIMIT " + BATCH_COUNT;
        public static readonly string SELECT_ID_QUERY = "SELECT " + KEY_COLUMN + " FROM " + TABLE_NAME + " LIMIT " + BATCH_COUNT;
        /// <summary>
        /// Deletes the rows whose keys the inner SELECT returns, at most BATCH_COUNT of them.
        /// </summary>
        public static readonly string TRUNCATE_QUERY = "DELETE FROM " + TABLE_NAME + " WHERE " + KEY_COLUMN + " IN (" + SELECT_ID_QUERY + ")";

        /// <summary>
        /// Taken from the MetricsUrl app setting when present; flushMetrics appends the metric
        /// path, then METRICS_SUFFIX plus the ServiceId.
        /// </summary>
        public static readonly string METRICS_URL = System.Configuration.ConfigurationManager.AppSettings["MetricsUrl"] ?? "https://metrics.example/1/action";
        public static readonly string METRICS_SUFFIX = "?marketplaceId=MARKETPLACE_ID&requestId=kindleservice-request-id&session=kindleservice_";
    }
}
