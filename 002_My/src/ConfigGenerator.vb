' Builds a monitoring-service configuration for one app and saves it as JSON. Main calls init to
' create the config folder, then populateAppModel to fill the shared m_appModel with a log file to
' upload, a copied crash-monitor assembly to call, and two current-user registry values, then
' serializeAppModel to turn that field into JSON. Serializing must come after populating, since
' the two share data only through the shared field.
Imports KindleDesktopService
Imports KindleDesktopService.Models
Imports System.IO
Imports System.Security.Principal
Imports System.Web.Script.Serialization

Public Class ConfigGenerator

    Private Shared m_appModel As AppModel

    ''' <summary>
    ''' Gets the SID of the account running this process, which is saved as CU_SID so the
    ''' HKEY_CURRENT_USER entries below can be tied to that user.
    ''' </summary>
    Public Shared Function getInstalledUserSID() As String
        Return WindowsIdentity.GetCurrent().User.ToString()
    End Function

    Public Shared Sub populateAppModel()
        m_appModel = New AppModel()

        ' File path model for the service
        Dim uploadFilesModel As List(Of PeriodicFileUploadModel) = New List(Of PeriodicFileUploadModel)()
        Dim fileUploadModel As PeriodicFileUploadModel

        fileUploadModel = New PeriodicFileUploadModel()
        fileUploadModel.FilePath = Path.Combine(
            Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
            "Amazon\KindleAddIn\logs\KindleCreateAddIn.log"
        )
        ' 86,400,000 ms is 24 hours, so the log is uploaded once a day.
        fileUploadModel.Interval = 86400000
        uploadFilesModel.Add(fileUploadModel)

        ' Method path model for the service
        Dim crashMonitorModel As New List(Of CustomAssemblyModel)()
        Dim cmModel As CustomAssemblyModel = New CustomAssemblyModel()
        ' The source path is relative to the current working directory, and True overwrites a copy
        ' left by an earlier run.
        File.Copy("CrashMonitor.dll", Path.Combine(AppConfig.SERVICE_ROOT_FOLDER, "kca_cm.dll"), True)
        cmModel.AssemblyPath = Path.Combine(AppConfig.SERVICE_ROOT_FOLDER, "kca_cm.dll")
        cmModel.ClassType = "KindleCreateAddIn.CrashMonitor"
        cmModel.MethodName = "isAppDisabled"
        cmModel.ServiceAction = CustomAssemblyModel.SERVICE_ACTION.METRIC
        ' 3,600,000 ms is one hour between calls.
        cmModel.ActionInterval = 3600000
        crashMonitorModel.Add(cmModel)

        Dim regConfig As RegistryConfig = New RegistryConfig()
        Dim appId As Registry = New Registry()
        appId.RegHive = "HKEY_CURRENT_USER"
        appId.RegKey = "Software\Amazon\KindleWordAddIn"
        appId.RegValue = "appId"

        Dim appVersion As Registry = New Registry()
        appVersion.RegHive = "HKEY_CURRENT_USER"
        appVersion.RegKey = "Software\Amazon\KindleWordAddIn"
        appVersion.RegValue = "Version"

        regConfig.CU_SID = getInstalledUserSID()
        regConfig.AppId = appId
        regConfig.AppVersion = appVersion

        m_appModel.AppName = "KCA"
        m_appModel.RegistryConfig = regConfig
        m_appModel.UploadFilesData = uploadFilesModel
        m_appModel.CustomAssemblies = crashMonitorModel

    End Sub

    Public Shared Function serializeAppModel() As String
        Dim jSerializer As New JavaScriptSerializer()
        Return jSerializer.Serialize(m_appModel)
    End Function

    Public Shared Sub init()
        Directory.CreateDirectory(AppConfig.SERVICE_CONFIG_FOLDER)
    End Sub


    Public Shared Sub Main()
        init()
        populateAppModel()
        Dim serializedData As String = serializeAppModel()
        ' Replaces any existing KCA.config; the folder exists because init ran first.
        File.WriteAllText(Path.Combine(AppConfig.SERVICE_CONFIG_FOLDER, "KCA.config"), serializedData)
    End Sub

End Class
