Imports System.Xml.Linq

''' <summary>
''' Direct mode, where the program reads the shop database through the Ixrinix service. The
''' program starts as a user starts it (mono TalvoZo.exe, its My application and frmMain) in a
''' process of its own, from a copy of its folder whose config sets DirectServicePath and
''' DirectSharedFolder.
''' </summary>
<TestFixture()>
Public Class DirectTests
    <SetUp()>
    Public Sub SetUp()
        Shop.Reset()
    End Sub

    ''' <summary>
    ''' frmMain's Load and its timer ask the service on the UI thread; a call that never ends there
    ''' leaves the jobs unprinted, and the wait is bounded so that it fails instead of hanging.
    ''' </summary>
    <Test()>
    Public Sub StartAndPrintThroughTheService()
        Dim strShared As String = Path.Combine(Path.GetTempPath(), "TalvoZoShare")
        Dim strProgram As String = Path.Combine(Path.GetTempPath(), "TalvoZoDirect")
        If Directory.Exists(strShared) Then Directory.Delete(strShared, True)
        Directory.CreateDirectory(strShared & "\FR6Till1")
        Directory.CreateDirectory(strProgram)
        For Each strFile As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(strFile, Path.Combine(strProgram, Path.GetFileName(strFile)), True)
        Next
        Dim xConfig As XDocument = XDocument.Load(Path.Combine(strProgram, "TalvoZo.exe.config"))
        For Each xSetting As XElement In xConfig.Descendants("add")
            If xSetting.@key = "DirectServicePath" Then xSetting.@value = "http://localhost:" & If(Environment.GetEnvironmentVariable("TALVOZO_IXR_PORT"), "18080") & "/Service1.svc"
            If xSetting.@key = "DirectSharedFolder" Then xSetting.@value = strShared
        Next
        xConfig.Save(Path.Combine(strProgram, "TalvoZo.exe.config"))
        ' The paper cut shows that the device's row was read through the service.
        Shop.AddDevice(1, "Kitchen", 211, bCut:=True)
        Shop.NewDeviceFile("Kitchen")
        Dim strExpected As String = ""
        For i As Integer = 1 To 5
            File.WriteAllText(strShared & "\FR6Till1\Kitchen.K00" & i & ".txt", "job " & i)
            strExpected &= "job " & i & ChrW(27) & "|fP"
            Threading.Thread.Sleep(20)
        Next
        Using objProgram As Process = Process.Start(New ProcessStartInfo("mono", "TalvoZo.exe") With {.WorkingDirectory = strProgram, .UseShellExecute = False})
            Try
                Shop.WaitUntil(Function() Shop.DeviceText("Kitchen") = strExpected, 30)
                Assert.AreEqual(strExpected, Shop.DeviceText("Kitchen"))
                Assert.IsEmpty(Directory.GetFiles(strShared & "\FR6Till1"))
                Assert.IsFalse(objProgram.HasExited)
            Finally
                objProgram.Kill()
                objProgram.WaitForExit()
            End Try
        End Using
    End Sub
End Class
