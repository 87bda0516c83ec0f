/*
 * Holds the service's id and keeps it the same across runs by storing it as JSON in appdata.dat
 * under the service root folder.
 */
namespace KindleDesktopService
{
    using KindleDesktopService.ServiceCore;
    using System;
    using System.IO;
    using System.Runtime.Serialization;
    using System.Runtime.Serialization.Json;

    public class AppData
    {
        private static ServiceLogger LOG = LoggerInstance.getLogger();
        private string m_serviceId;
        private static readonly string APPDATA_FILE = Path.Combine(AppConfig.SERVICE_ROOT_FOLDER, "appdata.dat");

        [DataMember]
        public string ServiceId
        {
            get
            {
                return this.m_serviceId;
            }
            set
            {
                this.m_serviceId = value;
            }
        }

        /// <summary>
        /// Reads the stored id if the file exists; otherwise it makes a new GUID and writes it, so
        /// the first run creates the file and later runs reuse the id.
        /// </summary>
        public void loadAppData()
        {
            if (File.Exists(APPDATA_FILE))
            {
                AppData stored = KindleServiceUtility.deserializeJsonString<AppData>(File.ReadAllText(APPDATA_FILE));
                this.ServiceId = stored.ServiceId;
            }
            else
            {
                this.ServiceId = System.Guid.NewGuid().ToString();
                this.persistAppData();
            }
        }

        public void persistAppData()
        {
            // A failed write is only logged; the id then lives in memory, and the next load finds
            // no file and makes a new id.
            try
            {
                File.WriteAllText(APPDATA_FILE, KindleServiceUtility.serializeObjectToString<AppData>(this));
            }
            catch (Exception)
            {
                LOG.logError("Error is persisting appdata");
            }
        }
    }
}
