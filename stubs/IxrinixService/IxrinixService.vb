' Stand-in for the Ixrinix web service (IxrinixService, Service1.svc over basicHttpBinding): only the
' operations TalvoZo calls in direct mode, answered through SqlClient on the connection string it is given.

<ServiceContract(Name:="IService1", [Namespace]:="http://tempuri.org/")>
Public Interface IService1

    <OperationContract(Action:="http://tempuri.org/IService1/ExecuteDataset", ReplyAction:="http://tempuri.org/IService1/ExecuteDatasetResponse")>
    <ServiceKnownType(GetType(String()))>
    Function ExecuteDataset(<Out()> ByRef Message As Object, ByVal sCommandText As String, ByVal iTimeOut As Integer) As Byte()

    <OperationContract(Action:="http://tempuri.org/IService1/GetServerAndDB", ReplyAction:="http://tempuri.org/IService1/GetServerAndDBResponse")>
    Sub GetServerAndDB(ByRef ServerName As String, ByRef DBName As String, ByRef AuthMode As String)

    <OperationContract(Action:="http://tempuri.org/IService1/ExecuteScalar", ReplyAction:="http://tempuri.org/IService1/ExecuteScalarResponse")>
    <ServiceKnownType(GetType(String()))>
    Function ExecuteScalar(<Out()> ByRef Message As Object, ByVal sCommandText As String, ByVal iTimeOut As Integer) As Object

End Interface

Public Class Service1
    Implements IService1

    Public Shared ConnectionString As String

    Public Function ExecuteDataset(<Out()> ByRef Message As Object, ByVal sCommandText As String, ByVal iTimeOut As Integer) As Byte() Implements IService1.ExecuteDataset
        Message = Nothing
        Try
            Dim ds As New DataSet
            Using con As New SqlConnection(ConnectionString)
                Dim cmd As New SqlCommand(sCommandText, con)
                cmd.CommandTimeout = iTimeOut
                Dim da As New SqlDataAdapter(cmd)
                da.Fill(ds)
            End Using
            Using ms As New MemoryStream
                Using gz As New GZipStream(ms, CompressionMode.Compress)
                    Dim bf As New BinaryFormatter
                    bf.Serialize(gz, ds)
                End Using
                Return ms.ToArray()
            End Using
        Catch ex As Exception
            Message = ex.Message
            Return Nothing
        End Try
    End Function

    Public Sub GetServerAndDB(ByRef ServerName As String, ByRef DBName As String, ByRef AuthMode As String) Implements IService1.GetServerAndDB
        Dim csb As New SqlConnectionStringBuilder(ConnectionString)
        ServerName = csb.DataSource
        DBName = csb.InitialCatalog
        AuthMode = "SQL Server"
    End Sub

    Public Function ExecuteScalar(<Out()> ByRef Message As Object, ByVal sCommandText As String, ByVal iTimeOut As Integer) As Object Implements IService1.ExecuteScalar
        Message = Nothing
        Try
            Using con As New SqlConnection(ConnectionString)
                Dim cmd As New SqlCommand(sCommandText, con)
                cmd.CommandTimeout = iTimeOut
                con.Open()
                Dim result As Object = cmd.ExecuteScalar()
                If result Is DBNull.Value Then Return Nothing ' the proxy knows no DBNull type
                Return result
            End Using
        Catch ex As Exception
            Message = ex.Message
            Return Nothing
        End Try
    End Function

End Class

Module Program

    Sub Main(ByVal args As String())
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: IxrinixServiceStandIn.exe <address> <connectionString>")
            Environment.Exit(1)
        End If
        Service1.ConnectionString = args(1)
        Dim host As New ServiceHost(GetType(Service1), New Uri(args(0)))
        host.AddServiceEndpoint(GetType(IService1), New BasicHttpBinding(), "")
        host.Open()
        Console.WriteLine("Listening on " & args(0))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
