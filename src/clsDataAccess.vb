Imports System.Data.SqlClient

''' <summary>
''' Runs the program's queries on the shop database through SqlClient or, in direct mode
''' (DirectServicePath set), through the Ixrinix service, which sends a DataSet back compressed.
''' A failed query throws, with the server's message.
''' </summary>
Public Class clsDataAccess
    ''' <summary>
    ''' blnShowDeadlock and bCompress are taken for the callers' sake: every caller passes False, and
    ''' neither changes the query.
    ''' </summary>
    Public Shared Function ExecuteDataSet(ByVal strConnectionString As String, ByVal strQuery As String, ByVal iTimeOut As Integer, ByVal blnShowDeadlock As Boolean, ByVal bCompress As Boolean) As DataSet
        If DirectServicePath <> "" Then
            Dim Message As Object = Nothing
            Dim arrData() As Byte
            Using client As IxrinixService.Service1Client = ServiceClient()
                arrData = client.ExecuteDataset(Message, strQuery, iTimeOut)
            End Using
            CheckMessage(Message)
            Return DeCompressDataSet(arrData)
        End If
        Dim ds As New DataSet
        Using cn As New SqlConnection(strConnectionString)
            Dim da As New SqlDataAdapter(strQuery, cn)
            da.SelectCommand.CommandTimeout = iTimeOut
            da.Fill(ds)
        End Using
        Return ds
    End Function

    Public Shared Function ExecuteScalar(ByVal strConnectionString As String, ByVal strQuery As String) As Object
        If DirectServicePath <> "" Then
            Dim Message As Object = Nothing
            Dim objResult As Object
            Using client As IxrinixService.Service1Client = ServiceClient()
                objResult = client.ExecuteScalar(Message, strQuery, 600)
            End Using
            CheckMessage(Message)
            Return objResult
        End If
        Using cn As New SqlConnection(strConnectionString)
            Dim cmd As New SqlCommand(strQuery, cn)
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Shared Function ServiceClient() As IxrinixService.Service1Client
        Dim client As New IxrinixService.Service1Client()
        SetEndPointAddress(client, DirectServicePath)
        Return client
    End Function

    Private Shared Sub CheckMessage(ByVal Message As Object)
        If Message IsNot Nothing AndAlso Message.ToString <> "" Then
            Throw New Exception(Message.ToString)
        End If
    End Sub
End Class
