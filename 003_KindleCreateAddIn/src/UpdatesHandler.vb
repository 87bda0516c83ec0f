' Checks a web service for a newer add-in version, downloads its installer in the background and
' offers it to the user later. checkForUpdates fetches the version JSON and compares it with the
' installed version and with any installer already downloaded. It starts a download only when the
' offered version is newer than both. When the download finishes, the installer and the JSON
' record are saved to fixed locations. promptForUpdateIfAvailable reads that record back and shows
' the update popup if its version is above the installed one.
Imports System.Net

Public Class UpdatesHandler

    <Serializable()>
    Public Class UpdateInfoJson

        Private m_version As String
        Property Version() As String
            Get
                Return m_version
            End Get
            Set(ByVal value As String)
                m_version = value
            End Set
        End Property

        Private m_url As String
        Property Url() As String
            Get
                Return m_url
            End Get
            Set(ByVal value As String)
                m_url = value
            End Set
        End Property

        Private m_featureList As List(Of String)
        Property Features As List(Of String)
            Get
                Return m_featureList
            End Get
            Set(ByVal value As List(Of String))
                m_featureList = value
            End Set
        End Property
    End Class

    'Define members
    Private Shared WithEvents downloadClient As New WebClient
    ''' <summary>
    ''' Unlike the shared members, each UpdatesHandler has its own timer, and that timer calls the
    ''' shared check.
    ''' </summary>
    Dim WithEvents updateTimer As Windows.Forms.Timer
    Private Shared temporaryDownloadFilePath As String
    Private Shared UpdateInfoJsonObj As UpdateInfoJson
    Private Shared availableVersionObj As UpdateInfoJson
    Private Shared existingVersion As String = KindleAddInUtility.getCurrentVersion()
    Private Shared availableVersion As String = Nothing
    Private Shared LOG As KCALogger = LoggerInstance.getLogger()

    ''' <summary>
    ''' Reads the saved record from disk, so it prompts only for an installer whose download has
    ''' already completed.
    ''' </summary>
    Public Shared Sub promptForUpdateIfAvailable()
        If updateAvailable() Then
            InstallUpdate(availableVersionObj)
        End If
    End Sub

    Public Shared Sub checkForUpdates()


        If Not KindleAddInUtility.CheckForInternetConnection() Then
            Exit Sub
        End If

        LOG.logInfo("Checking for Updates")
        'Get the json string from the updates service
        If downloadClient.IsBusy Then
            Exit Sub
        End If
        Dim resultJson As String = KindleAddInUtility.SendRequest(New Uri(Common.UPDATES_JSON_URL), Common.UPDATES_JSON_CONTENT_TYPE, Common.UPDATES_JSON_METHOD)
        If IsNothing(resultJson) Then
            Exit Sub
        End If

        ' Kept in a shared field because DownloadFileCompleted later writes this record to the
        ' features file.
        UpdateInfoJsonObj = JsonParser.getObjectFromJsonString(Of UpdateInfoJson)(resultJson)
        'get the available version info from downloaded installer
        availableVersion = UpdatesHandler.getAvailableInstallerVersion()
        existingVersion = KindleAddInUtility.getCurrentVersion()

        If IsNothing(UpdateInfoJsonObj) Then
            Exit Sub
        End If

        Dim checkNewVersion As Boolean = UpdatesHandler.isGreaterVersion(UpdateInfoJsonObj.Version, existingVersion)
        ' True when no record was downloaded yet or the offered version is newer than the
        ' downloaded one; e.g. offered 2.1 against downloaded 2.0 gives True, and against
        ' downloaded 2.1 gives False.
        Dim checkDownloadedVersion As Boolean = If(Not IsNothing(availableVersionObj) AndAlso Not UpdatesHandler.isGreaterVersion(UpdateInfoJsonObj.Version, availableVersionObj.Version), False, True)
        'Download latest executable if check true
        If checkNewVersion AndAlso checkDownloadedVersion Then
            UpdatesHandler.downloadNewUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Closes any update popup already open before showing the new one modally, so only one is on
    ''' screen.
    ''' </summary>
    Private Shared Sub InstallUpdate(updateJson As UpdateInfoJson)
        If Not IsNothing(updateJson) Then
            Dim popup = New AutoUpdatePopUp(updateJson.Features)
            Dim form As Windows.Forms.Form
            If Windows.Forms.Application.OpenForms.OfType(Of AutoUpdatePopUp)().Any() Then
                For Each form In Windows.Forms.Application.OpenForms.OfType(Of AutoUpdatePopUp)().ToList()
                    form.Dispose()
                    form.Close()
                Next
            End If
            popup.ShowDialog()
        End If
    End Sub


    Private Shared Sub downloadNewUpdate()
        LOG.logInfo("Downloading new update")

        Try
            ' GetTempFileName creates an empty file, and the download writes over it.
            temporaryDownloadFilePath = System.IO.Path.GetTempFileName()
            ' The client is shared, so a handler from an earlier download is taken off first.
            RemoveHandler downloadClient.DownloadFileCompleted, AddressOf DownloadFileCompleted
            AddHandler downloadClient.DownloadFileCompleted, AddressOf DownloadFileCompleted
            downloadClient.DownloadFileAsync(New Uri(UpdateInfoJsonObj.Url), temporaryDownloadFilePath)
        Catch ex As Exception
            MetricManager.logMetric(New Metric("Download-update-failed", "", ""))
            LOG.logError("Exception occured during download of update", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when the installer or its features file is missing or the JSON yields no
    ''' object; otherwise it returns the saved version and leaves the record cached in
    ''' availableVersionObj.
    ''' </summary>
    Public Shared Function getAvailableInstallerVersion() As String
        If Not IO.File.Exists(KindleAddInUtility.getAvailableInstaller()) Then
            Return Nothing
        Else
            If Not IO.File.Exists(KindleAddInUtility.getFeaturesJson()) Then
                Return Nothing
            Else
                Dim json As String = System.IO.File.ReadAllText(KindleAddInUtility.getFeaturesJson())
                availableVersionObj = JsonParser.getObjectFromJsonString(Of UpdateInfoJson)(json)
                If IsNothing(availableVersionObj) Then
                    Return Nothing
                Else
                    Return availableVersionObj.Version
                End If
            End If
        End If
    End Function

    Private Shared Function updateAvailable() As Boolean
        availableVersion = getAvailableInstallerVersion()
        existingVersion = KindleAddInUtility.getCurrentVersion()

        If IsNothing(availableVersion) Then
            Return False
        End If

        Return isGreaterVersion(availableVersion, existingVersion)
    End Function

    ''' <summary>
    ''' Strictly greater, so equal versions such as 2.0.1 and 2.0.1 give False; a null old version
    ''' leaves nothing to compare, so any new version wins.
    ''' </summary>
    Private Shared Function isGreaterVersion(newVersion As String, oldVersion As String) As Boolean
        If IsNothing(oldVersion) Then Return True
        ' Compared part by part as numbers, so 1.10.0 is greater than 1.9.0.
        Return (Not (New Version(newVersion).CompareTo(New Version(oldVersion)) <= 0))
    End Function

    ''' <summary>
    ''' Runs when the asynchronous download ends: the temp file from downloadNewUpdate becomes the
    ''' installer, and the fetched record becomes the features file.
    ''' </summary>
    Private Shared Sub DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        'Keep the existing installer if the download did not complete
        If e.Error IsNot Nothing OrElse e.Cancelled Then
            Exit Sub
        End If

        Dim availableFile = KindleAddInUtility.getAvailableInstaller()
        Dim mappingFile = KindleAddInUtility.getFeaturesJson()
        'Delete the file if it is already present
        If IO.File.Exists(availableFile) Then
            IO.File.Delete(availableFile)
        End If

        'Also delete any other version json file
        If IO.File.Exists(mappingFile) Then
            IO.File.Delete(mappingFile)
        End If

        'Copy the file to a different location
        FileIO.FileSystem.CopyFile(temporaryDownloadFilePath, availableFile)
        IO.File.Delete(temporaryDownloadFilePath)

        'Also store the download file mapping information
        System.IO.File.WriteAllText(mappingFile, JsonParser.serializeObjectToString(UpdateInfoJsonObj))
    End Sub

    'Start timer for getting updates info
    Public Sub startUpdateTimer()
        updateTimer.Start()
    End Sub

    Public Sub timerTick() Handles updateTimer.Tick
        UpdatesHandler.checkForUpdates()
    End Sub

    ''' <summary>
    ''' The timer is only created here and starts ticking once startUpdateTimer is called; Interval
    ''' is in milliseconds.
    ''' </summary>
    Sub New()
        updateTimer = New Windows.Forms.Timer
        updateTimer.Interval = Common.UPDATES_PERIOD
    End Sub
End Class
