Imports System.Xml.Linq

''' <summary>
''' Job 2: direct mode, where the program reads the shop database through the Ixrinix service. The
''' program starts in an AppDomain of its own, whose config sets DirectServicePath and
''' DirectSharedFolder.
''' </summary>
<TestFixture()>
Public Class DirectTests
    Public Class DirectProgram
        Inherits MarshalByRefObject

        Public Function Start() As Object()
            GetHashData()
            Return {GLOBAL_HashTable(HTKey.ServerName), GLOBAL_HashTable(HTKey.DatabaseName), GLOBAL_HashTable(HTKey.DBAuthMode),
                    GLOBAL_HashTable(HTKey.ConnectionString), GLOBAL_HashTable(HTKey.ServerLocation), GLOBAL_HashTable(HTKey.IsServer)}
        End Function

        Public Sub Print()
            KOTPrintFromFile()
        End Sub
    End Class

    <SetUp()>
    Public Sub SetUp()
        Shop.Reset()
    End Sub

    <Test()>
    Public Sub StartAndPrintThroughTheService()
        Dim strShared As String = Path.Combine(Path.GetTempPath(), "TalvoZoShare")
        Dim strConfig As String = Path.Combine(Path.GetTempPath(), "TalvoZoDirect.config")
        Dim xConfig As XDocument = XDocument.Load(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile)
        For Each xSetting As XElement In xConfig.Descendants("add")
            If xSetting.@key = "DirectServicePath" Then xSetting.@value = "http://localhost:" & If(Environment.GetEnvironmentVariable("TALVOZO_IXR_PORT"), "18080") & "/Service1.svc"
            If xSetting.@key = "DirectSharedFolder" Then xSetting.@value = strShared
        Next
        xConfig.Save(strConfig)
        ' The paper cut shows that the device's row was read through the service.
        Shop.AddDevice(1, "Kitchen", 211, bCut:=True)
        Shop.NewDeviceFile("Kitchen")
        Dim objDomain As AppDomain = AppDomain.CreateDomain("Direct", Nothing, New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = strConfig})
        Try
            Dim objProgram As DirectProgram = CType(objDomain.CreateInstanceAndUnwrap(GetType(DirectProgram).Assembly.FullName, GetType(DirectProgram).FullName), DirectProgram)
            Dim arrStart() As Object = objProgram.Start()
            StringAssert.StartsWith("localhost", arrStart(0))
            Assert.AreEqual({"Shop", "SQL Server", "", strShared & "\", True}, arrStart.Skip(1).ToArray())
            Directory.CreateDirectory(strShared & "\FR6Till1")
            Dim strJob As String = strShared & "\FR6Till1\Kitchen.K001.txt"
            File.WriteAllText(strJob, "through the service")
            objProgram.Print()
            Assert.AreEqual("through the service" & ChrW(27) & "|fP", Shop.DeviceText("Kitchen"))
            Assert.IsFalse(File.Exists(strJob))
        Finally
            AppDomain.Unload(objDomain)
        End Try
    End Sub
End Class
