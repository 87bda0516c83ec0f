Imports System.IO

''' <summary>
''' The add-in's own settings that outlive a session, kept as JSON in the program folder.
''' </summary>
Public Class AppData
    Private Shared ReadOnly APPDATA_FILE As String = "appdata.json"

    Private Shared Function getAppDataPath() As String
        Return Path.Combine(KindleAddInUtility.getProgramFolder(), APPDATA_FILE)
    End Function

    Public Property FeedbackEnabled As Boolean = True
    Public Property NextFeedbackPopup As Date = Now.AddDays(Common.FEEDBACK_POP_UP_DURATION_DAYS)

    ''' <summary>
    ''' A missing or unreadable file keeps the defaults, which are then written.
    ''' </summary>
    Public Sub loadAppData()
        Dim filePath As String = getAppDataPath()
        Try
            If File.Exists(filePath) Then
                Dim stored As AppData = JsonParser.getObjectFromJsonString(Of AppData)(File.ReadAllText(filePath))
                FeedbackEnabled = stored.FeedbackEnabled
                NextFeedbackPopup = stored.NextFeedbackPopup.ToLocalTime()
                Return
            End If
        Catch ex As Exception
            MetricManager.logMetric("ERROR", ex.Message)
        End Try
        persistAppData()
    End Sub

    Public Sub persistAppData()
        Try
            File.WriteAllText(getAppDataPath(), JsonParser.serializeObjectToString(Me))
        Catch ex As Exception
            MetricManager.logMetric("ERROR", ex.Message)
        End Try
    End Sub
End Class
