' Office add-in entry point. At startup it loads the shared AppData, shows a first-run window once
' per version and starts log uploads. At shutdown it may show feedback windows, then checks for
' updates, then resets the logger.
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Word
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Core
Imports KindleCreateAddIn.KindleCreateAddIn

Public NotInheritable Class ThisAddIn
    Shared LOG As KCALogger = LoggerInstance.getLogger()
    Public Shared appData As AppData = New AppData

    ''' <summary>
    ''' Office calls this to get the ribbon, which is supplied by Kindle_Tab.
    ''' </summary>
    Protected Overrides Function CreateRibbonExtensibilityObject() As Microsoft.Office.Core.IRibbonExtensibility
        Return New Kindle_Tab
    End Function

    Private Sub ThisAddIn_Startup() Handles Me.Startup
        LOG.logInfo("Starting new Session. VERSION: " & KindleAddInUtility.getAppIdWithVersion())

        'Load the Application Data
        appData.loadAppData()

        If KindleAddInUtility.isFirstLaunchOfCurrentVersion Then
            Dim l_newInstallWindow As IFormWindow = New ShowOOBEWindow(New OOBEConfig)
            l_newInstallWindow.displayWindow()

        End If

        FileUploadManager.triggerUpload()

    End Sub

    Private Sub ThisAddIn_Shutdown() Handles Me.Shutdown
        LOG.logInfo("Closing Session")
        ' Feedback appears only when it is enabled and its scheduled time has passed.
        If appData.FeedbackEnabled AndAlso Now >= appData.NextFeedbackPopup Then
            Dim l_ratingWindow As New RandomFeedbackForm(New RandomFeedbackConfig)
            l_ratingWindow.displayWindow()
            ' The rating window's result decides whether the detailed feedback window follows.
            If l_ratingWindow.ShowUserFeedback Then
                Dim l_userFeedbackWindow As New UserFeedbackWindow(New UserFeedbackConfig)
                l_userFeedbackWindow.displayWindow()
            End If
        End If
        UpdatesHandler.promptForUpdateIfAvailable()
        ' Runs last so that logging still works for the steps above.
        LoggerInstance.resetLogger()
    End Sub


End Class
