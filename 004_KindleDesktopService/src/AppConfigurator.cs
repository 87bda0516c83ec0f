/*
 * Starts the service. It creates the root folder, starts the metrics flush timer and a timer that
 * uploads the file at Constants.SERVICE_LOGS_FILE. It then reads every file in the config folder
 * as a JSON AppModel and sets each app up. Setting up an app adds one upload timer per
 * UploadFilesData entry and one CustomBackgroundWorker per CustomAssemblies entry. Each upload
 * timer's Elapsed handler hands a file path to a BackgroundWorker, which moves the file into the
 * uploads folder and sends it. The start-time and start metrics are logged only when the config
 * folder exists and every file in it loads.
 */
namespace KindleDesktopService
{
    using KindleDesktopService.Models;
    using KindleDesktopService.ServiceCore;
    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.IO;
    using System.Timers;

    public static class AppConfigurator
    {
        /// <summary>
        /// Read once when the class loads; its ServiceId becomes the AppId of the service-level app
        /// built in Initialize.
        /// </summary>
        private static AppData appData = AppContext.getAppData();

        private static ServiceLogger LOG = LoggerInstance.getLogger();
        /// <summary>
        /// Holds every AppModel that Initialize loaded, in the order Directory.GetFiles listed the
        /// config files; each call to Initialize replaces it.
        /// </summary>
        private static List<AppModel> m_AppModelList;

        private static void createEndpoints(AppModel appModel)
        {
        }

        private static void startBackgroundWorkers(AppModel appModel)
        {
            startUploadFilesThread(appModel);
        }

        private static void configureApp(AppModel appModel)
        {
            createEndpoints(appModel);
            startBackgroundWorkers(appModel);

            #region CustomBackgroundWorkers
            // The upload timers are already set up before this check, so an app with no custom
            // assemblies still gets its file uploads.
            if (appModel.CustomAssemblies == null)
            {
                return;
            }
            foreach (CustomAssemblyModel customAssembly in appModel.CustomAssemblies)
            {
                CustomBackgroundWorker worker = new CustomBackgroundWorker(customAssembly, appModel);
                worker.configureBackgroundWorker();
            }
            #endregion
        }
        
        public static void Initialize()
        {
            Stopwatch sw = Stopwatch.StartNew();
            Directory.CreateDirectory(AppConfig.SERVICE_ROOT_FOLDER);
            MetricsProcessor.init();

            // A minimal AppModel lets the service log take the same upload path as configured
            // apps. Its files go to the "KDS" subfolder with a prefix such as "KDS_<ServiceId>__";
            // the version part is empty because neither AppVersion nor RegistryConfig is set.
            AppModel appModelPlaceholder = new AppModel();
            appModelPlaceholder.AppName = "KDS";
            appModelPlaceholder.AppId = appData.ServiceId;
            BackgroundWorker bgWorker = new BackgroundWorker(appModelPlaceholder);
            #region Service level initializations
            Timer uploadsTimer;
            // Start background thread for uploading service level logs
            uploadsTimer = TimerThreadPool.getTimerThread(86400000);
            uploadsTimer.Elapsed += delegate(object sender, ElapsedEventArgs e) { uploadsTimer_Elapsed(sender, e, Constants.SERVICE_LOGS_FILE, bgWorker); };
            #endregion

            m_AppModelList = new List<AppModel>();

            // The service-level timers above keep running even when this returns early; only the
            // start metrics are skipped.
            if (!Directory.Exists(AppConfig.SERVICE_CONFIG_FOLDER))
            {
                MetricsProcessor.logMetric(new Metric("Service-init-failed", "no-config", ""));
                LOG.logError("Service initialize failed due to no config folder");
                return;
            }

            // Load configs registered locally
            string[] configFilePathList = Directory.GetFiles(AppConfig.SERVICE_CONFIG_FOLDER);
            // A config file that cannot be read or parsed throws out of Initialize, so the files
            // after it are not configured and no start metric is logged.
            foreach (string configFilePath in configFilePathList)
            {
                string jsonString = File.ReadAllText(configFilePath);
                AppModel appModel = KindleServiceUtility.deserializeJsonString<AppModel>(jsonString);
                m_AppModelList.Add(appModel);

                configureApp(appModel);
            }
            sw.Stop();
            MetricsProcessor.logMetric(new Metric("Service-start-time", sw.ElapsedMilliseconds.ToString(), "ms"));
            MetricsProcessor.logMetric(new Metric("Service-started", "", ""));
        }

        private static void startUploadFilesThread(AppModel appModel)
        {
            BackgroundWorker bgWorker = new BackgroundWorker(appModel);
            if (appModel == null)
            {
                return;
            }
            List<PeriodicFileUploadModel> uploadFilesConfig = appModel.UploadFilesData;
            if (uploadFilesConfig == null)
            {
                return;
            }
            foreach (PeriodicFileUploadModel uploadFileConfig in uploadFilesConfig)
            {
                Timer uploadsTimer;
                // Start background thread for uploading files
                uploadsTimer = TimerThreadPool.getTimerThread(uploadFileConfig.Interval);
                // The foreach variable is fresh on each pass, so every timer captures its own
                // entry's FilePath; all timers of one app share bgWorker.
                uploadsTimer.Elapsed += delegate (object sender, ElapsedEventArgs e) { uploadsTimer_Elapsed(sender, e, uploadFileConfig.FilePath, bgWorker); };
                LOG.logInfo("Started timer thread for upload " + appModel.AppName);
                MetricsProcessor.logMetric(new Metric("Upload-triggered-" + appModel.AppName, appModel.AppName, ""));
            }
        }

        private static void uploadsTimer_Elapsed(object sender, ElapsedEventArgs e, string filePath, BackgroundWorker bg)
        {
            bg.uploadFile(Environment.ExpandEnvironmentVariables(filePath));
        }
    }
}
