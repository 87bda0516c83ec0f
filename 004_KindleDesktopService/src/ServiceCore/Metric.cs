/*
 * Holds one metric's name, value and unit as strings.
 */
namespace KindleDesktopService.ServiceCore
{
    class Metric
    {
        private string m_metricName;
        private string m_metricValue;
        private string m_metricUnit;

        /// <summary>
        /// MetricsProcessor.logMetric overwrites the name and value in place with encoded text, so
        /// an instance logged twice is encoded twice; the unit is stored as given.
        /// </summary>
        public Metric(string metricName, string metricValue, string metricUnit)
        {
            m_metricName = metricName;
            m_metricValue = metricValue;
            m_metricUnit = metricUnit;
        }

        public string MetricUnit
        {
            get
            {
                return m_metricUnit;
            }
            set
            {
                m_metricUnit = value;
            }
        }

        public string MetricValue
        {
            get
            {
                return m_metricValue;
            }
            set
            {
                m_metricValue = value;
            }
        }

        public string MetricName
        {
            get
            {
                return m_metricName;
            }
            set
            {
                m_metricName = value;
            }
        }
    }
}
