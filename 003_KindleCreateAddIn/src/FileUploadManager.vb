' Moves finished files into an uploads folder under the program folder, then posts each one to a
' remote log endpoint on a background thread. The static constructor makes sure the folder exists
' before any move or upload. triggerUpload starts uploadFiles only when a connection check passes.
' Each file is sent in one POST, and the response is collected through ResponseCallBack into a
' RequestState while the thread waits up to the timeout; TimeoutCallback aborts a request that
' runs too long. Only a file answered with status OK is deleted, so the rest stay queued for the
' next trigger.
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Threading

Public Class FileUploadManager

    Private Shared ReadOnly m_uploadsFolder As String = IO.Path.Combine(KindleAddInUtility.getProgramFolder(), Common.UPLOADS_FOLDER)
    Private Shared ReadOnly m_contentTypeHeaderName As String = "X-Content-Type"
    Private Shared ReadOnly m_deviceTypeHeaderName As String = "X-DeviceType"
    Private Shared ReadOnly m_DSNHeaderName As String = "X-DSN"
    Private Shared ReadOnly m_DETUrlSuffix As String = "/logs?key="
    Private Shared ReadOnly m_DETDSNSuffix As String = "&dsn="
    Private Shared ReadOnly m_DETDeviceSuffix As String = "&device-type="
    Private Shared ReadOnly m_DETFormatSuffix As String = "&format="
    Private Shared ReadOnly m_DETformatValue As String = "CrashReport"
    Private Shared ReadOnly m_contentTypeHeaderValue As String = "application/octet-stream"
    Private Shared ReadOnly m_contentType As String = "Text/Plain"
    Private Shared ReadOnly m_requestMethod As String = "POST"
    ''' <summary>
    ''' 2 * 60 * 1000 = 120000 milliseconds, two minutes; the same limit is used for the abort timer
    ''' and for the thread's wait on the response.
    ''' </summary>
    Private Shared ReadOnly m_requestTimeOut As Integer = 2 * 60 * 1000
    Private Shared LOG As KCALogger = LoggerInstance.getLogger()
    Shared Sub New()
        Directory.CreateDirectory(m_uploadsFolder)
    End Sub

    Public Shared Sub AddToUploadsQueue(filePath As String)
        Try
            ' Keeps the file name, so a file of the same name already waiting in the folder makes
            ' File.Move throw; the source file then stays where it was and only the metric and
            ' error log record it.
            File.Move(filePath, Path.Combine(m_uploadsFolder, Path.GetFileName(filePath)))
        Catch e As Exception
            MetricManager.logMetric(New Metric("Add-to-uploads-failed"))
            LOG.logError("Add-to-uploads-failed", e)
        End Try
    End Sub

    ''' <summary>
    ''' Returns without uploading when the connection check fails; queued files remain in the folder
    ''' for a later call.
    ''' </summary>
    Public Shared Sub triggerUpload()
        If Not KindleAddInUtility.CheckForInternetConnection() Then
            Return
        End If
        ' A background thread does not keep the process alive, so an upload still running at exit
        ' is simply cut off.
        Dim worker = New Thread(New ThreadStart(AddressOf uploadFiles))
        worker.IsBackground = True
        worker.Start()
    End Sub

    ''' <summary>
    ''' Example: for file name "a.log" the result is DET_HOST &amp; "/logs?key=a.log&amp;dsn=" &amp;
    ''' DET_DSN_NAME &amp; "&amp;device-type=" &amp; DET_DEVICE_TYPE &amp;
    ''' "&amp;format=CrashReport", with the file name appended as it stands.
    ''' </summary>
    Private Shared Function generateUrl(fileName As String) As String
        Dim uri As String
        uri = Common.DET_HOST + m_DETUrlSuffix + fileName
        uri = uri + (m_DETDSNSuffix + Common.DET_DSN_NAME)
        uri = uri + (m_DETDeviceSuffix + Common.DET_DEVICE_TYPE)
        uri = uri + (m_DETFormatSuffix + m_DETformatValue)
        Return uri
    End Function

    Private Shared Sub uploadFiles()
        Dim reader As System.IO.FileStream = Nothing
        Try
            ' GetFiles takes its list once, so files moved in while the loop runs wait for the
            ' next trigger.
            For Each fileName In Directory.GetFiles(m_uploadsFolder)
                LOG.logInfo("Uploading file: " + fileName)

                Dim uri = New Uri(generateUrl(Path.GetFileName(fileName)))
                Dim writer As Stream
                Dim buffer() As Byte
                Dim bytesInBuffer As Integer
                Dim request As HttpWebRequest
                Dim response As HttpWebResponse
                Dim result As IAsyncResult

                request = WebRequest.Create(uri)
                reader = New FileStream(fileName, FileMode.Open)
                request.Headers.Set(m_contentTypeHeaderName, m_contentTypeHeaderValue)
                request.Headers.Set(m_deviceTypeHeaderName, Common.DET_DEVICE_TYPE)
                request.Headers.Set(m_DSNHeaderName, Common.DET_DSN_NAME)
                request.ContentType = m_contentType
                request.Method = m_requestMethod
                ' ContentLength must equal the bytes written to the request stream below, which is
                ' the whole file length.
                request.ContentLength = reader.Length

                writer = request.GetRequestStream()
                ' VB ReDim takes an upper bound, so the array has Length + 1 elements and only the
                ' first Length are sent; a file longer than Integer.MaxValue bytes makes the
                ' conversion throw and ends the loop.
                ReDim buffer(CType(reader.Length, Integer))
                bytesInBuffer = reader.Read(buffer, 0, CType(reader.Length, Integer))
                writer.Write(buffer, 0, CType(reader.Length, Integer))
                writer.Close()
                reader.Close()

                Dim state As New RequestState
                state.request = request
                result = request.BeginGetResponse(New AsyncCallback(AddressOf ResponseCallBack), state)
                ' Runs once: if the handle is not signalled within the timeout, TimeoutCallback
                ' aborts the request, and the callback then receives no response.
                ThreadPool.RegisterWaitForSingleObject(result.AsyncWaitHandle, New WaitOrTimerCallback(AddressOf TimeoutCallback), request, m_requestTimeOut, True)

                ' The callback stores the response; wait for it (or the timeout) before reading it.
                SpinWait.SpinUntil(Function() Volatile.Read(state.response) IsNot Nothing, m_requestTimeOut)
                response = state.response
                ' A non-OK status keeps the file for a later attempt.
                If response.StatusCode <> HttpStatusCode.OK Then
                    MetricManager.logMetric(New Metric("File-upload-failure"))
                Else
                    MetricManager.logMetric(New Metric("File-upload-success"))
                    File.Delete(fileName)
                End If
                LOG.logInfo("Upload Status: " & response.StatusCode)
                ' Closing frees the connection for the next upload.
                response.Close()
            Next
        Catch e As Exception
            ' A failure before the file was read leaves it open; closing it keeps it free to move or delete.
            If reader IsNot Nothing Then reader.Close()
            ' Any exception ends the whole loop, so files after the failing one are not tried
            ' until the next trigger.
            LOG.logInfo("Exception in file upload: " + e.Message, e)
        End Try
    End Sub

    Private Shared Sub ResponseCallBack(ByVal result As IAsyncResult)
        ' AsyncState is the RequestState passed to BeginGetResponse in uploadFiles.
        Dim state As RequestState = result.AsyncState
        Dim request = state.request
        Dim resp As HttpWebResponse
        Try
            resp = request.EndGetResponse(result)
        Catch e As WebException
            ' An answer other than 2xx comes as a WebException that carries the response, so the
            ' upload loop checks its status. Without a response, the wait runs out and the loop's Catch logs it.
            resp = e.Response
        End Try
        ' uploadFiles polls this field, so setting it is what ends that thread's wait.
        state.response = resp
    End Sub

    ''' <summary>
    ''' timedOut is False when the response arrived first, and then nothing is done; the state
    ''' object is the HttpWebRequest registered in uploadFiles.
    ''' </summary>
    Private Shared Sub TimeoutCallback(ByVal state As Object, ByVal timedOut As Boolean)
        If (timedOut) Then
            Dim request As HttpWebRequest = state
            If (request IsNot Nothing) Then
                request.Abort()
            End If
        End If
    End Sub

End Class

''' <summary>
''' Carries the request into ResponseCallBack and the response back to the upload thread.
''' </summary>
Public Class RequestState
    ' This class stores the State of the request.
    Private Shared BUFFER_SIZE As Integer = 1024
    Public requestData As StringBuilder
    Public bufferRead() As Byte
    Public request As WebRequest
    Public response As WebResponse
    Public responseStream As Stream

    Public Sub New()
        bufferRead = New Byte(BUFFER_SIZE) {}
        requestData = New StringBuilder("")
        request = Nothing
        responseStream = Nothing
    End Sub
End Class
