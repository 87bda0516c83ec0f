Public Class LoggerInstance

    Private Shared m_kcaLogger As KCALogger
    Private Sub New()

    End Sub

    Public Shared Function getLogger() As KCALogger

        If IsNothing(m_kcaLogger) Then
            '    
            '   Return new at first time. Subsequently they return the old instance.
            '   This is a singleton class, thus only one instance is created.
            '    
            m_kcaLogger = New KCALogger()
        End If

        Return m_kcaLogger
    End Function

    ''' <summary>
    ''' After a reset, the next getLogger call builds a new instance. References already taken, such
    ''' as MetricManager.LOG, keep the old one.
    ''' </summary>
    Public Shared Sub resetLogger()
        m_kcaLogger = Nothing
    End Sub

End Class
