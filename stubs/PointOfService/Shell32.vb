' Stand-in for the Windows Shell's Shell.Application COM class (Shell32.Shell): only ShellExecute with the
' "printto" verb, which hands the file raw to the CUPS queue named in vArgs.
Namespace Shell32

    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ProgId("Shell.Application")>
    Public Class Shell
        Public Sub ShellExecute(ByVal File As String, Optional ByVal vArgs As Object = Nothing, Optional ByVal vDir As Object = Nothing,
                                Optional ByVal vOperation As Object = Nothing, Optional ByVal vShow As Object = Nothing)
            ' Any verb other than printto does nothing in this stub, whereas the Windows Shell
            ' runs the file type's handler for that verb, such as open.
            If LCase(CStr(vOperation)) <> "printto" Then Return
            Dim printer As String = Trim(CStr(vArgs)).Trim(""""c)
            Dim filePath As String = File.Replace("\", "/")
            If CStr(vDir) <> "" Then filePath = Path.Combine(CStr(vDir).Replace("\", "/"), filePath)
            If Run("lpstat", "-p """ & printer & """") <> 0 Then
                Throw New Exception("The printer " & printer & " was not found.")
            End If
            If Run("lp", "-d """ & printer & """ -o raw """ & filePath & """") <> 0 Then
                Throw New Exception("Printing " & filePath & " on " & printer & " failed.")
            End If
        End Sub

        Private Function Run(ByVal program As String, ByVal arguments As String) As Integer
            Dim info As New ProcessStartInfo(program, arguments)
            info.UseShellExecute = False
            info.RedirectStandardOutput = True
            info.RedirectStandardError = True
            Using proc As Process = Process.Start(info)
                proc.StandardOutput.ReadToEnd()
                proc.StandardError.ReadToEnd()
                proc.WaitForExit()
                Return proc.ExitCode
            End Using
        End Function
    End Class

End Namespace
