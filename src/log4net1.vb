''' <summary>
''' The program's log. GetHashData configures log4net from the log4net section of the config, whose
''' file appender writes Error.Log beside the exe.
''' </summary>
Public Module log4net1
    Public Class logger
        Private Shared ReadOnly objLog As log4net.ILog = log4net.LogManager.GetLogger(GetType(logger))

        Public Shared Sub Log(ByVal strMessage As String, ByVal etLogType As LogType)
            objLog.Error(strMessage)
        End Sub
    End Class
End Module
