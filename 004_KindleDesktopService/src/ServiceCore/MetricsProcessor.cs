/*
 * Records metrics in the local SQLite store and sends them on a timer, in batches, as one GET URL.
 * logMetric encodes the name and value before storing them. getMetricsString reads up to
 * BATCH_COUNT rows, decodes them with restoreString and joins them into a path. flushMetrics sends
 * that path and then deletes a batch.
 */
namespace KindleDesktopService.ServiceCore
{
    using System;
    using System.Data.SQLite;
    using System.Net;
    using System.Timers;
    using KindleDesktopService;

    class MetricsProcessor
    {
        private static ServiceLogger LOG = LoggerInstance.getLogger();
        // encrypt key for metrics description
        private static int kFirstKey = 115;
        private static int kSecondKey = 107;

        private static AppData appData = KindleDesktopService.AppContext.getAppData();

        private static System.Timers.Timer metricsTimer;

        /// <summary>
        /// Initialize calls this once at start; each tick of the returned timer runs flushMetrics.
        /// </summary>
        public static void init()
        {
            metricsTimer = TimerThreadPool.getTimerThread(300000);
            metricsTimer.Elapsed += new ElapsedEventHandler(metrics_timer_Elapsed);
        }

        private static void metrics_timer_Elapsed(object sender, ElapsedEventArgs e)
        {
            flushMetrics();
        }

        // Swap adjacent odd and even bits
        private static char swapBits(char x)
        {
            // The masks 0xAAAA and 0x5555 together cover all 16 bits of a char. For 0x41, even is
            // 0x00 and odd is 0x41, so the result is 0x82. Swapping twice returns the input.
            UInt32 evenBits = 0xAAAA;
            UInt32 oddBits = 0x5555;

            UInt32 even = x & evenBits;
            UInt32 odd = x & oddBits;

            even >>= 1;
            odd <<= 1;

            return (char)(even | odd);
        }

        /// <summary>
        /// For each char it swaps bits, XORs with kFirstKey, swaps again, then XORs with
        /// kSecondKey. restoreString applies the same steps in reverse order, so the two methods
        /// undo each other.
        /// </summary>
        public static string obfuscateString(string text)
        {
            string obfuscatedString = "";
            for (int i = 0; i < text.Length; i++)
            {
                char c = (char)(swapBits((char)(swapBits(text[i]) ^ kFirstKey)) ^ kSecondKey);
                obfuscatedString += c;
            }
            return obfuscatedString;
        }

        public static string restoreString(string obfuscatedString)
        {
            string text = "";
            for (int i = 0; i < obfuscatedString.Length; i++)
            {
                char c = swapBits((char)(swapBits((char)(obfuscatedString[i] ^ kSecondKey)) ^ kFirstKey));
                text += c;
            }
            return text;
        }

        public static void logMetric(Metric metric)
        {
            // Only the name and value are encoded; the unit is stored as given and sent without
            // restoreString.
            metric.MetricName = obfuscateString(metric.MetricName);
            metric.MetricValue = obfuscateString(metric.MetricValue);
            SQLiteUtil.logMetric(metric);
        }

        /// <summary>
        /// Does nothing when offline or when no rows come back. The batch is deleted after the
        /// request whether or not the request threw, so a failed send also removes those rows.
        /// </summary>
        public static void flushMetrics()
        {
            if (!KindleServiceUtility.isOnline())
            {
                return;
            }
            string metricsString = getMetricsString();
            if (string.IsNullOrEmpty(metricsString))
            {
                return;
            }
            Uri metricsUri = new Uri(MetricsConstants.METRICS_URL + metricsString);
            try
            {
                KindleServiceUtility.SendRequest(metricsUri, "application/json", WebRequestMethods.Http.Get);
            }
            catch (Exception e)
            {
                LOG.logError("Exception occured while sending request: " + e.Message, e.ToString());
            }
            SQLiteUtil.purgeMetrics();
        }

        private static string getMetricsString()
        {
            string uriString = "";
            SQLiteDataReader reader = SQLiteUtil.getMetrics();
            // A null reader or a StepCount below 1 ends here with null, which flushMetrics treats
            // as nothing to send.
            if (reader == null || reader.StepCount < 1)
            {
                if (reader != null)
                {
                    reader.Close();
                }
                return null;
            }
            while (reader.Read())
            {
                // Each row adds a segment such as "/metric-:Service-start-time@v=42@u=ms". An
                // empty part leaves its marker out, so "Service-started" gives
                // "/metric-:Service-started".
                uriString += "/metric-:";
                if (!String.IsNullOrEmpty((string)reader[1]))
                {
                    uriString += restoreString((string)reader[1]);
                }
                if (!String.IsNullOrEmpty((string)reader[2]))
                {
                    uriString += "@v=" + restoreString((string)reader[2]);
                }
                if (!String.IsNullOrEmpty((string)reader[3]))
                {
                    uriString += "@u=" + reader[3];
                }
            }
            if (!String.IsNullOrEmpty(uriString))
            {
                // The suffix and ServiceId are added once, after all rows.
                uriString += MetricsConstants.METRICS_SUFFIX + appData.ServiceId;
            }
            reader.Close();
            return uriString;
        }
    }
}
