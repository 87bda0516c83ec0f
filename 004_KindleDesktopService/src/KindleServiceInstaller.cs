using System.ComponentModel;
using System.Configuration.Install;
using System.ServiceProcess;

namespace KindleDesktopService
{
    /// <summary>
    /// Lets installutil find and run this installer.
    /// </summary>
    [RunInstaller(true)]
    public class KindleServiceInstaller : Installer
    {
        private ServiceProcessInstaller process;
        private ServiceInstaller service;
        private System.ComponentModel.IContainer components = null;

        public KindleServiceInstaller()
        {
            InitializeComponent();
            process = new ServiceProcessInstaller();
            service = new ServiceInstaller();

            // LocalSystem needs no account name or password at install time.
            process.Account = ServiceAccount.LocalSystem;
            // Must match the name set in KindleDesktopServiceBase, which reads the same constant.
            service.ServiceName = AppConfig.SERVICE_NAME;
            service.StartType = ServiceStartMode.Automatic;
            // Both installers must be added. The process installer supplies the account the
            // service runs under.
            Installers.Add(process);
            Installers.Add(service);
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
