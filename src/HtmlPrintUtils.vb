''' <summary>
''' Prints a page on a Windows printer through the shell's "printto" verb.
''' </summary>
Public Class HtmlPrintUtils
    ''' <summary>
    ''' With bOposText the file holds OPOS spool text, which is first turned into an HTML page in the
    ''' temp folder; else the file is printed as it is. False, with the reason in the log, when the
    ''' shell cannot print it.
    ''' </summary>
    Public Function PrintHtmlFile(ByVal strFileName As String, ByVal bOposText As Boolean, ByVal strPrinterName As String) As Boolean
        Try
            Dim strHtmlFile As String = strFileName
            If bOposText Then
                strHtmlFile = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString & ".html")
                IO.File.WriteAllText(strHtmlFile, Opos2Html.Convert(IO.File.ReadAllText(strFileName, System.Text.Encoding.UTF8)), System.Text.Encoding.UTF8)
            End If
            Dim objShell As Object = CreateObject("Shell.Application")
            objShell.ShellExecute(strHtmlFile, """" & strPrinterName & """", "", "printto", 0)
            Return True
        Catch ex As Exception
            logger.Log(My.Resources.TalvoZo.UnableToPrint & " " & strPrinterName & " : " & ex.Message, LogType.Message)
            Return False
        End Try
    End Function
End Class
