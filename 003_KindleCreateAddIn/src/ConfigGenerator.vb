' Builds a configuration object for a desktop service and writes it as JSON to KCA.config in the
' service config folder. Main runs the steps in order: init creates the folder, populateAppModel
' fills the shared m_appModel, serializeAppModel turns it into JSON, and Main writes the file. The
' model lists a log file for periodic upload, a copied CrashMonitor assembly with a method to
' call, and the registry values that identify the app for the current user.
Imports System.IO
Imports System.Web.Script.Serialization
Imports KindleDesktopService

Public Class ConfigGenerator
    ''' <summary>
    ''' Shared state between populateAppModel and serializeAppModel, so populateAppModel must run
    ''' first.
    ''' </summary>
    Private Shared m_appModel As KindleDesktopService.Models.AppModel

    ''' <summary>
    ''' Returns the SID of the account running this process; it is stored as CU_SID.
    ''' </summary>
    Public Shared Function getInstalledUserSID() As String
        Return System.Security.Principal.WindowsIdentity.GetCurrent().User.ToString()
    End Function

    Public Shared Sub populateAppModel()
        m_appModel = New KindleDesktopService.Models.AppModel

        Dim l_UploadFilesData As KindleDesktopService.Models.PeriodicFileUploadModel
        Dim l_UploadFilesList As New List(Of KindleDesktopService.Models.PeriodicFileUploadModel)
        l_UploadFilesData = New KindleDesktopService.Models.PeriodicFileUploadModel()
        ' The log sits under the machine-wide application data folder, not a per-user one.
        l_UploadFilesData.FilePath = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Amazon\KindleAddIn\logs\KindleCreateAddIn.log")
        ' The interval is stored as given, with no conversion.
        l_UploadFilesData.Interval = 86400000
        l_UploadFilesList.Add(l_UploadFilesData)

        Dim l_CustomAssemblyList As New List(Of KindleDesktopService.Models.CustomAssemblyModel)
        Dim crashMonitorAssembly As New KindleDesktopService.Models.CustomAssemblyModel
        Dim crashMonitorDLLPath As String = Path.Combine(KindleDesktopService.AppConfig.SERVICE_ROOT_FOLDER, "kca_cm.dll")
        ' The source is a relative path, so it resolves against the current working directory;
        ' overwrite is True, so later runs replace the copy.
        IO.File.Copy("CrashMonitor.dll", crashMonitorDLLPath, True)

        crashMonitorAssembly.AssemblyPath = crashMonitorDLLPath
        ' ClassType and MethodName must match the namespace, class and method in CrashMonitor.vb,
        ' which is KindleCreateAddIn.CrashMonitor.isAppDisabled.
        crashMonitorAssembly.ClassType = "KindleCreateAddIn.CrashMonitor"
        crashMonitorAssembly.MethodName = "isAppDisabled"
        crashMonitorAssembly.ServiceAction = KindleDesktopService.Models.CustomAssemblyModel.SERVICE_ACTION.METRIC
        crashMonitorAssembly.ActionInterval = 3600000

        l_CustomAssemblyList.Add(crashMonitorAssembly)

        Dim registryConfig As New KindleDesktopService.Models.RegistryConfig

        ' Both registry entries read from the same HKCU key and differ only in the value name.
        Dim appIDReg As KindleDesktopService.Models.Registry _
            = New KindleDesktopService.Models.Registry()
        appIDReg.RegHive = "HKEY_CURRENT_USER"
        appIDReg.RegKey = "Software\Amazon\KindleWordAddIn"
        appIDReg.RegValue = "appId"

        Dim appVersionReg As KindleDesktopService.Models.Registry _
            = New KindleDesktopService.Models.Registry()
        appVersionReg.RegHive = "HKEY_CURRENT_USER"
        appVersionReg.RegKey = "Software\Amazon\KindleWordAddIn"
        appVersionReg.RegValue = "Version"

        registryConfig.CU_SID = getInstalledUserSID()
        registryConfig.AppId = appIDReg
        registryConfig.AppVersion = appVersionReg

        m_appModel.AppName = "KCA"
        m_appModel.RegistryConfig = registryConfig
        m_appModel.UploadFilesData = l_UploadFilesList
        m_appModel.CustomAssemblies = l_CustomAssemblyList
    End Sub

    Public Shared Function serializeAppModel() As String
        Dim jsonSerializer As New JavaScriptSerializer()
        Return jsonSerializer.Serialize(m_appModel)
    End Function

    'Initialize the Environment. Create required directories
    Public Shared Sub init()
        ' Runs before the write in Main; WriteAllText does not create missing folders.
        System.IO.Directory.CreateDirectory(AppConfig.SERVICE_CONFIG_FOLDER)
    End Sub

    Public Shared Sub Main()
        init()
        populateAppModel()
        Dim jsonString As String = serializeAppModel()
        IO.File.WriteAllText(Path.Combine(AppConfig.SERVICE_CONFIG_FOLDER, "KCA.config"), jsonString)
    End Sub
End Class
