/*
 * Hosts the program as a Windows service. The logger and app data are fetched when the instance is
 * built. Start logs a message and a metric, then runs AppConfigurator.Initialize. Stop logs a
 * metric, stops the timer threads and resets the shared logger.
 */
using KindleDesktopService.ServiceCore;
using System;
using System.ServiceProcess;

namespace KindleDesktopService
{
    public class KindleDesktopServiceBase : ServiceBase
    {
        
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Nothing in this class reassigns this field, so after OnStop resets the logger it still
        /// holds the earlier instance.
        /// </summary>
        private ServiceLogger LOG = LoggerInstance.getLogger();
        private AppData appData = AppContext.getAppData();

        public KindleDesktopServiceBase()
        {
            this.ServiceName = AppConfig.SERVICE_NAME;
            InitializeComponent();
        }

        protected override void OnStart(string[] args)
        {
            LOG.logInfo("Service started", appData.ServiceId);

            // A failure here is logged and swallowed, so OnStart returns normally and the service
            // runs even if initialization failed.
            try
            {
                MetricsProcessor.logMetric(new Metric("Service-on-start", "", ""));
                AppConfigurator.Initialize();
            }
            catch (Exception e)
            {
                LOG.logError("Error occurred on instantiation." + e.Message, e.ToString());
            }
            

        }

        protected override void OnStop()
        {
            try
            {
                MetricsProcessor.logMetric(new Metric("Service-stopped", "", ""));
                TimerThreadPool.stopAllTimerThreads();
            }
            catch (Exception e)
            {
                // This try keeps a failing logger from throwing out of OnStop.
                try
                {
                    LOG.logError("Error occurred on stop." + e.Message, e.ToString());
                }
                catch (Exception) { }
            } finally
            {
                // Runs in finally so the logger is reset even if stopping the timers threw.
                LoggerInstance.resetLogger();
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
        }

        #endregion
    }
}
