' Builds a feedback package and returns its zip path. The public properties are written as JSON to
' a timestamped file in a staging folder under the program folder, and that whole folder is then
' zipped into a file named from the app id and the current time. Ratings and Comments are not set
' here, so the caller fills them in before calling. If serializing, writing or zipping throws, the
' error is logged as a metric and Nothing is returned.
Imports System.IO
Imports System.IO.Compression

Public Class FeedbackHandler

    Public Property AppVersion As String
    Public Property CurTime As String
    Public Property AppId As String
    Public Property Ratings As Integer
    Public Property Comments As String

    ''' <summary>
    ''' Creates feedback json file and returns the feedback zip file
    ''' </summary>
    ''' <returns>File path of feedback zip file</returns>
    Public Function getFeedbackZipFile() As String
        Dim zipFilePath As String = Nothing
        Dim feedbackDir As DirectoryInfo =
            Directory.CreateDirectory(Path.Combine(KindleAddInUtility.getProgramFolder(), Common.FEEDBACK_DIR))
        Dim feedbackFilesDir As DirectoryInfo = Directory.CreateDirectory(Path.Combine(feedbackDir.FullName,
                                                                                        Common.FEEDBACK_FILES_DIR))
        Dim feedbackFileName As String = Path.Combine(feedbackFilesDir.FullName,
                                                      Now.ToString("yyyyMMdd_HHmmss") &
                                                           Common.FEEDBACK_FILE_EXTENSION)
        AppId = KindleAddInUtility.GetAppID()
        AppVersion = KindleAddInUtility.getCurrentVersion()
        ' Now is converted to String implicitly, so the stored time follows the current culture's
        ' date format.
        CurTime = Now
        Try
            Dim jsonContent As String = JsonParser.serializeObjectToString(Me)
            File.WriteAllText(feedbackFileName, jsonContent)
            zipFilePath = Path.Combine(feedbackDir.FullName,
                                      String.Concat(AppId + "_", Now.ToString("yyyyMMdd_HHmmss")) &
                                           Common.FEEDBACK_ZIP_FILE_SUFFIX)
            ' CreateFromDirectory throws if a zip with this name already exists, so a second call
            ' within the same second goes to the Catch and returns Nothing.
            ZipFile.CreateFromDirectory(feedbackFilesDir.FullName, zipFilePath)
        Catch ex As Exception
            zipFilePath = Nothing
            MetricManager.logMetric(New Metric("ERROR", ex.ToString(), ""))
        End Try
        If Not IsNothing(zipFilePath) Then
            ' The staging folder is deleted only after a zip was made, so a failed attempt leaves
            ' its JSON file to be packed with the next one.
            Directory.Delete(feedbackFilesDir.FullName, recursive:=True)
        End If
        Return zipFilePath
    End Function
End Class
