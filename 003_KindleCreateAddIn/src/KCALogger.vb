Imports System
Imports NLog
''' <summary>
''' Wraps one NLog logger named by LOGGER_NAME. All four levels build their text through
''' getLogMessage, so NLog receives a finished string and never applies its own placeholder
''' formatting.
''' </summary>
Public Class KCALogger
    
    Private ReadOnly LOGGER_NAME As String = "KindleCreateAddInLog"
    Private m_Logger As Logger

    '  A singleton logger class that represents the application specific internal 
    '  logger system as oppose to the NLog logger instance. NLog logger instance
    '  is specified through the LOGGER_NAME variable.
    '
    Public Sub New()
        ' NLog returns the same logger for the same name, so several KCALogger instances still
        ' write through one configured logger.
        m_Logger = NLog.LogManager.GetLogger(LOGGER_NAME)
    End Sub

    '
    '    Represents INFO level logs for KCA Add In internal debug and error logging
    '    Logs will be available under one or more of the logging targets configured
    '    in nlog.config file in current folder. Nlog configuration can also be changed
    '    and specified using log4j.config or other sources. Please refer to NLog
    '    documentation for details.
    '
    '    @param msg : Log message
    '    @param args : Variable number of arguments to support log placeholders
    '
    Public Sub logInfo(ByVal msg As String, ByVal ParamArray args() As Object)
        m_Logger.Info(getLogMessage(msg, args))
    End Sub

    '
    '    Represents WARN level logs for KCA Add In internal debug and error logging
    '    Logs will be available under one or more of the logging targets configured
    '    in nlog.config file in current folder. Nlog configuration can also be changed
    '    and specified using log4j.config or other sources. Please refer to NLog
    '    documentation for details.
    '
    '    @param msg : Log message
    '    @param args : Variable number of arguments to support log placeholders
    '

    Public Sub logWarn(ByVal msg As String, ByVal ParamArray args() As Object)
        m_Logger.Warn(getLogMessage(msg, args))
    End Sub
    '    
    '    Represents DEBUG level logs for KCA Add In internal debug and error logging
    '    Logs will be available under one or more of the logging targets configured
    '    in nlog.config file in current folder. Nlog configuration can also be changed
    '    and specified using log4j.config or other sources. Please refer to NLog
    '    documentation for details.
    '
    '    @param msg : Log message
    '    @param args : Variable number of arguments to support log placeholders
    '
    Public Sub logDebug(ByVal msg As String, ByVal ParamArray args() As Object)
        m_Logger.Debug(getLogMessage(msg, args))
    End Sub
    '    
    '    Represents ERROR level logs for KCA Add In internal debug and error logging
    '    Logs will be available under one or more of the logging targets configured
    '    in nlog.config file in current folder. Nlog configuration can also be changed
    '    and specified using log4j.config or other sources. Please refer to NLog
    '    documentation for details.
    '
    '    @param msg : Log message
    '    @param args : Variable number of arguments to support log placeholders
    '
    Public Sub logError(ByVal msg As String, ByVal ParamArray args() As Object)
        m_Logger.Error(getLogMessage(msg, args))
    End Sub

    ''' <summary>
    ''' Args are appended, not substituted into msg. Each arg that is not Nothing is added after ",
    ''' " using ToString, and Nothing args are dropped. For example, ("Saved", "a", Nothing, 3)
    ''' gives "Saved, a, 3".
    ''' </summary>
    Private Function getLogMessage(ByVal msg As String, ByVal ParamArray args As Object()) As String
        Dim logMsg As String = msg

        ' This is Nothing only when a caller passes an explicit Nothing array. An empty ParamArray
        ' arrives as a zero-length array and skips the loop.
        If IsNothing(args) Then
            Return logMsg
        End If
        For i As Integer = 0 To args.Length - 1
            If Not IsNothing(args(i)) Then
                logMsg = logMsg & ", " & args(i).ToString
            End If
        Next
        Return logMsg
    End Function
End Class
