''' <summary>
''' Holds one metric as a name, a value and a book id, all set once in the constructor.
''' MetricManager.logMetric passes them on to SqliteDBUtility.
''' </summary>
Public Class Metric
    Private _metricName As String
    Private _metricValue As String
    Private _bookId As String

    ''' <summary>
    ''' An omitted value or book id becomes an empty string, not Nothing.
    ''' </summary>
    Public Sub New(metricName As String, Optional metricValue As String = "", Optional bookId As String = "")
        _metricName = metricName
        _metricValue = metricValue
        _bookId = bookId
    End Sub

    Public Function getMetricName() As String
        Return _metricName
    End Function

    Public Function getMetricValue() As String
        Return _metricValue
    End Function

    Public Function getBookId() As String
        Return _bookId
    End Function
End Class
