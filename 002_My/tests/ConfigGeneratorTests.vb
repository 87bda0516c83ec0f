' Two xUnit tests, one class each. The first runs ConfigGenerator.Main until it throws, checks
' that kca_cm.dll is now in the service root, then fills the private shared m_appModel that Main
' sets and checks that serializeAppModel's JSON reads back through the service's deserializer. The
' second writes DisabledItems values under a fixed SID in HKEY_USERS, expects
' CrashMonitor.isAppDisabled to turn true only after a matching entry exists, and removes the
' SID's keys afterwards.
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports KindleDesktopService
Imports KindleDesktopService.Models

Imports Xunit

Public Class ConfigGeneratorTests

    <Fact>
    Public Sub MainCopiesCrashMonitorAndItsModelIsReadByTheService()
        ' Deleting the file first means the Exists check below can only pass if Main copied it
        ' again.
        Dim target As String = Path.Combine(AppConfig.SERVICE_ROOT_FOLDER, "kca_cm.dll")
        File.Delete(target)
        ' Relative paths used during Main resolve against the folder of the test binaries.
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        ' Mono has no WindowsIdentity.User, so Main stops at the SID lookup, after the copy.
        Assert.Throws(Of NotImplementedException)(Sub() ConfigGenerator.Main())
        Assert.True(File.Exists(target))

        ' Read by reflection only after Main, since Main is what sets the field; the lines below
        ' overwrite its members so the assertions do not depend on this machine.
        Dim model As AppModel = CType(GetType(ConfigGenerator).GetField("m_appModel", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), AppModel)
        model.AppName = "KCA"
        model.RegistryConfig = New RegistryConfig() With {.CU_SID = "S-1-5-21-7", .AppId = New Registry() With {.RegKey = "Software\Amazon\KindleWordAddIn", .RegValue = "appId"}}
        ' 86400000 ms is 24 hours; the 3600000 below is one hour.
        model.UploadFilesData = New List(Of PeriodicFileUploadModel) From {New PeriodicFileUploadModel() With {.FilePath = "%TEMP%\a.log", .Interval = 86400000}}
        model.CustomAssemblies = New List(Of CustomAssemblyModel) From {New CustomAssemblyModel() With {.AssemblyPath = target, .ServiceAction = CustomAssemblyModel.SERVICE_ACTION.METRIC, .ActionInterval = 3600000}}

        Dim read As AppModel = KindleServiceUtility.deserializeJsonString(Of AppModel)(ConfigGenerator.serializeAppModel())
        Assert.Equal("KCA", read.AppName)
        Assert.Equal("appId", read.RegistryConfig.AppId.RegValue)
        Assert.Equal(86400000L, read.UploadFilesData(0).Interval)
        Assert.Equal(CustomAssemblyModel.SERVICE_ACTION.METRIC, read.CustomAssemblies(0).ServiceAction)
    End Sub

End Class

Public Class CrashMonitorTests

    Private Const SID As String = "S-1-5-21-99"

    ''' <summary>
    ''' Stores the text as UTF-16 bytes in a binary value; CreateSubKey opens the key if it already
    ''' exists.
    ''' </summary>
    Private Shared Sub setDisabledItem(version As String, name As String, text As String)
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.Users.CreateSubKey(SID & "\Software\Microsoft\Office\" & version & "\Word\Resiliency\DisabledItems")
            key.SetValue(name, Encoding.Unicode.GetBytes(text), Microsoft.Win32.RegistryValueKind.Binary)
        End Using
    End Sub

    <Fact>
    Public Sub IsAppDisabledDecodesEachVersionsDisabledItems()
        Try
            Assert.False(KindleCreateAddIn.CrashMonitor.isAppDisabled(SID))
            setDisabledItem("15.0", "A", "C:\other\SomeAddIn.dll")
            Assert.False(KindleCreateAddIn.CrashMonitor.isAppDisabled(SID))
            setDisabledItem("14.0", "B", "C:\x\KINDLECreateAddIn.vsto|vstolocal")
            Assert.True(KindleCreateAddIn.CrashMonitor.isAppDisabled(SID))
        Finally
            Microsoft.Win32.Registry.Users.DeleteSubKeyTree(SID)
        End Try
    End Sub

End Class
