' Records metrics through SqliteDBUtility and later uploads them in a single request. logMetric
' stores a Metric, adding the current book id and an error log entry when the name is "ERROR".
' flushMetrics opens the database, creates the table, and, when online, sends the stored metrics
' as a query appended to a GET URL. It then closes the database.
Imports System.Net
Imports System.IO
Imports System.Security.Cryptography
Public Class MetricManager

    Private Shared LOG As KCALogger = LoggerInstance.getLogger()

    ''' <summary>
    ''' Returns the whole response body as text. Exceptions from GetResponse reach the caller.
    ''' </summary>
    Private Shared Function SendRequest(uri As Uri, contentType As String,
           method As String) As String

        Dim reader As StreamReader
        Dim request As WebRequest = WebRequest.Create(uri)
        request.ContentType = contentType
        request.Method = method

        Dim responseData As String

        Dim response As Stream = request.GetResponse().GetResponseStream()
        reader = New StreamReader(response)
        responseData = reader.ReadToEnd()
        reader.Close()
        response.Close()

        Return responseData
    End Function

    Public Shared Sub logMetric(metric As Metric)
        SqliteDBUtility.logMetric(metric.getMetricName(), metric.getMetricValue(), metric.getBookId())
    End Sub

    Public Shared Sub logMetric(metricName As String, metricValue As String)
        ' Only the exact name "ERROR" is also written to the error log.
        If metricName = "ERROR" Then
            LOG.logError(metricName, metricValue)
        End If
        logMetric(New Metric(metricName, metricValue, KindleAddInUtility.getBookId()))
    End Sub

    Public Shared Sub flushMetrics()
        LOG.logInfo("Uploading metrics ")

        SqliteDBUtility.connectDb()
        SqliteDBUtility.createTable()

        If KindleAddInUtility.CheckForInternetConnection Then
            Dim metrics As String = SqliteDBUtility.getMetricsString()
            ' An empty string means nothing is stored, so both the request and the truncation are
            ' skipped.
            If metrics <> "" Then
                Dim newLogsUri As Uri = New Uri(Common.FORESTER_URL + metrics)
                Try
                    SendRequest(newLogsUri, "application/json", "GET")
                Catch ex As Exception
                    LOG.logError("Error in uploading metrics: " + ex.Message, ex)
                End Try
                ' Runs whether or not the request succeeded, because the Catch above absorbs the
                ' exception.
                SqliteDBUtility.truncateTable()
            End If
        End If
        SqliteDBUtility.CloseDB()
    End Sub

End Class
