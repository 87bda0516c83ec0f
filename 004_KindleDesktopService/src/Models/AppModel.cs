/*
 * Describes one configured app as read from a JSON config file: its name, an optional id and
 * version, a registry section, the files to upload periodically and the assemblies to run.
 */
namespace KindleDesktopService.Models
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.Serialization;

    [DataContract()]
    public class AppModel
    {
        /// <summary>
        /// Prefers the AppId from the config. When that is null or empty, it asks the registry
        /// section, passing its CU_SID. It returns an empty string when there is no registry
        /// section either.
        /// </summary>
        public string getAppId()
        {
            if (!String.IsNullOrEmpty(AppId))
            {
                return AppId;
            }
            if (this.RegistryConfig == null)
            {
                return String.Empty;
            }
            return this.RegistryConfig.getAppId(this.RegistryConfig.CU_SID);
        }

        /// <summary>
        /// Uses the same order as getAppId: the configured AppVersion first, then the registry
        /// lookup, then an empty string.
        /// </summary>
        public string getAppVersion()
        {
            if (!String.IsNullOrEmpty(AppVersion))
            {
                return AppVersion;
            }
            if (this.RegistryConfig == null)
            {
                return String.Empty;
            }
            return this.RegistryConfig.getAppVersion(this.RegistryConfig.CU_SID);
        }

        private string m_appName;
        private string m_appId;
        private string m_appVersion;

        private RegistryConfig m_registryConfig;
        /// <summary>
        /// Null when the config has no such list; startUploadFilesThread then starts no upload
        /// timers for the app.
        /// </summary>
        private List<PeriodicFileUploadModel> m_uploadFilesData;
        private List<CustomAssemblyModel> m_customAssemblies;

        /// <summary>
        /// IsRequired marks the name as mandatory for data contract deserialization; the name also
        /// sets the app's upload subfolder and upload prefix.
        /// </summary>
        [DataMember(IsRequired = true)]
        public string AppName
        {
            get { return this.m_appName; }
            set { this.m_appName = value; }
        }

        [DataMember()]
        public RegistryConfig RegistryConfig
        {
            get { return this.m_registryConfig; }
            set { this.m_registryConfig = value; }
        }

        [DataMember()]
        public List<CustomAssemblyModel> CustomAssemblies
        {
            get { return this.m_customAssemblies; }
            set { this.m_customAssemblies = value; }
        }
        
        [DataMember()]
        public List<PeriodicFileUploadModel> UploadFilesData
        {
            get { return this.m_uploadFilesData; }
            set { this.m_uploadFilesData = value; }
        }

        [DataMember()]
        public string AppVersion
        {
            get
            {
                return this.m_appVersion;
            }
            set
            {
                this.m_appVersion = value;
            }
        }

        [DataMember()]
        public string AppId
        {
            get
            {
                return this.m_appId;
            }
            set
            {
                this.m_appId = value;
            }
        }
    }
}
