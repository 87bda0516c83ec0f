' Stores usage metrics in a SQLite table and reads them back as one metric string. Names and
' values are encoded before insert by turning each character code c into 256 - c behind a marker
' prefix, and decoded the same way on read; book ids stay plain. The connection and command are
' shared fields, so connectDb must run before createTable, truncateTable or getMetricsString.
' logMetric opens its own connection and closes it after the insert.
Imports System.Data.SQLite
Public Class SqliteDBUtility
    Private Shared DBCon As SQLiteConnection
    Private Shared command As SQLiteCommand
    Private Shared OBS_CODE As String = "#M#"
    Private Shared CHAR_LENGTH As Integer = 256

    ''' <summary>
    ''' Maps each code c to 256 - c, so applying it twice restores the text for codes 1 to 255; e.g.
    ''' 'A' (65) becomes Chr(191), and Chr(191) becomes 'A' again.
    ''' </summary>
    Private Shared Function convertString(str As String)

        If str.Length() = 0 Then
            Return str
        End If

        Dim convStr As String = ""
        Dim charCode As Integer

        For index As Integer = 0 To str.Length() - 1
            charCode = Asc(str(index))
            Dim Encode As Integer = CHAR_LENGTH - charCode
            convStr = convStr & Chr(Encode)
        Next

        Return convStr
    End Function

    ''' <summary>
    ''' Null or empty input comes back unchanged, so empty values are stored without the marker.
    ''' </summary>
    Private Shared Function obfuscateString(str As String)
        If IsNothing(str) OrElse str.Length() = 0 Then
            Return str
        End If
        Return OBS_CODE + convertString(str)
    End Function

    ''' <summary>
    ''' Null text, text shorter than the marker, or text not starting with it is returned as is, so
    ''' plain stored text passes through.
    ''' </summary>
    Private Shared Function unobfuscateString(str As String)
        If IsNothing(str) OrElse str.Length() < OBS_CODE.Length OrElse Not str.Substring(0, OBS_CODE.Length()) = OBS_CODE Then
            Return str
        End If

        Return convertString(str.Substring(OBS_CODE.Length(), str.Length() - OBS_CODE.Length()))
    End Function

    ''' <summary>
    ''' An error jumps to the label; on success, execution also falls into it, and the empty
    ''' Err.Description skips logging.
    ''' </summary>
    Public Shared Sub connectDb()
        On Error GoTo error_handler
        DBCon = New SQLiteConnection()
        command = New SQLiteCommand()
        DBCon.ConnectionString = DBConstants.CONNECTION_STRING
        DBCon.Open()
        command.Connection = DBCon
error_handler:
        ' The failure goes to the log file: a metric would call connectDb again and fail the same way.
        If Err.Description <> "" Then
            LoggerInstance.getLogger().logError("Error", Err.Description)
        End If
    End Sub

    Public Shared Sub createTable()
        command.CommandText = DBConstants.CREATE_TABLE_QUERY
        command.ExecuteNonQuery()
    End Sub

    Public Shared Sub CloseDB()
        DBCon.Close()
    End Sub

    Public Shared Sub truncateTable()
        command.CommandText = DBConstants.TRUNCATE_QUERY
        command.ExecuteNonQuery()
    End Sub

    Public Shared Function getMetricsString() As String
        Dim result As String = ""
        command.Connection = DBCon

        command.CommandText = DBConstants.SELECT_QUERY
        Dim reader As SQLiteDataReader = command.ExecuteReader()

        While reader.Read()
            result = result & "/metric-:"
            result = result & unobfuscateString(reader.Item(1))
            If reader.Item(2) <> "" Then
                result = result & "@v=" & unobfuscateString(reader.Item(2))
            End If
            If reader(3) <> "" Then
                result = result & "/bookId:" & reader(3)
            End If
        End While
        If Not result = "" Then
            result = result & Common.METRIC_SUFFIX_URL & KindleAddInUtility.getAppIdWithVersion
        End If
        reader.Close()
        Return result
    End Function

    ' The upload thread logs metrics too; one insert at a time shares the connection and command.
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.Synchronized)>
    Public Shared Sub logMetric(name As String, value As String, bookId As String)
        ' Each metric reopens the shared connection; the Finally below closes it even when the
        ' insert throws.
        connectDb()
        ' connectDb has logged why the database did not open; the metric is dropped.
        If DBCon.State <> Data.ConnectionState.Open Then Return
        command.CommandText = DBConstants.INSERT_QUERY
        With command.Parameters
            .Add(New SQLiteParameter(DBConstants.COLUMN_PLACEHOLDER_NAME, obfuscateString(name)))
            .Add(New SQLiteParameter(DBConstants.COLUMN_PLACEHOLDER_VALUE, obfuscateString(value)))
            .Add(New SQLiteParameter(DBConstants.COLUMN_PLACEHOLDER_BOOK_ID, bookId))
        End With

        Try
            command.ExecuteNonQuery()
        Finally
            CloseDB()
        End Try
    End Sub
End Class
