' A WCF client proxy for a remote service contract, together with the enum that the contract
' exchanges. Service1Client derives from ClientBase, and every contract method hands its arguments
' unchanged to the channel that the base class builds. Results, validation and errors therefore
' all come from the service and the channel, not from this class. The channel opens on the first
' call, and every later call through the same instance shares it. The enum's contract name and
' namespace must match the service's, or its values will not serialize.
Imports System.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Xml.Linq

Namespace IxrinixService

    ''' <summary>
    ''' The step-through attribute makes the debugger skip over these forwarding methods, so
    ''' breakpoints belong in the callers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Class Service1Client
        Inherits System.ServiceModel.ClientBase(Of TalvoZo.IxrinixService.IService1)
        Implements TalvoZo.IxrinixService.IService1

        ''' <summary>
        ''' Uses the single endpoint configured for this contract in the application configuration.
        ''' ClientBase throws if no endpoint, or more than one, is configured for it.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Picks a named endpoint from configuration and takes its binding and address from there.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Uses the named endpoint but replaces its address with the one given, here as a string
        ''' and in the next overload as an EndpointAddress.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Builds the endpoint entirely from code, so this overload needs no configuration entry.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' The first call through the channel opens it. If any call faults the channel, later calls
        ''' through this instance fail as well, and a new client has to be created.
        ''' </summary>
        Public Function ValidateLogin(ByVal UserName As String, ByVal Password As String, ByVal Message As Object) As System.Xml.Linq.XElement Implements TalvoZo.IxrinixService.IService1.ValidateLogin
            Return MyBase.Channel.ValidateLogin(UserName, Password, Message)
        End Function

        ''' <summary>
        ''' sXElement is sent to the service and then overwritten with the value the service
        ''' returns. output1 and Message are marked Out, so they only carry results, and anything
        ''' stored in them before the call is not sent. This overload carries the XML as a string,
        ''' whereas InsertUpdateDelete carries an XElement.
        ''' </summary>
        Public Function InsertUpdateDeleteForJScript(ByRef sXElement As String, <System.Runtime.InteropServices.Out()> ByRef output1 As Object, <System.Runtime.InteropServices.Out()> ByRef Message As Object, ByVal UserID As Integer, ByVal _ApplicayionType As Integer, ByVal _AllowEntryInDemo As Boolean, ByVal _Userrights_Add As Integer, ByVal _Userrights_Modify As Integer, ByVal _Userrights_Delete As Integer, ByVal _DigitAfterDecimalRateAndAmount As Integer, ByVal bExportData As Boolean, ByVal iMLDataType As TalvoZo.IxrinixService.GlobalHashTableMLExportImportDataType, ByVal iCreateLocationID As Integer, ByVal iModifyLocationID As Integer, ByVal iForOrToLocationID As Integer, ByVal iFromLocationID As Integer, ByVal strReturnKey As String, ByVal bFromOutside As Boolean, ByVal bSecurutyCheck As Boolean, ByVal bValidateXML As Boolean, ByVal iTimeOut As Integer, ByVal iCheckNoOfTime As Integer, ByVal IncomingVersion As String, ByVal IncomingHash As String, ByVal RemoteInsert As Boolean, ByVal CheckForDuplication As Boolean, ByVal HashString As String, ByVal iPriority As Integer) As Boolean Implements TalvoZo.IxrinixService.IService1.InsertUpdateDeleteForJScript
            Return MyBase.Channel.InsertUpdateDeleteForJScript(sXElement, output1, Message, UserID, _ApplicayionType, _AllowEntryInDemo, _Userrights_Add, _Userrights_Modify, _Userrights_Delete, _DigitAfterDecimalRateAndAmount, bExportData, iMLDataType, iCreateLocationID, iModifyLocationID, iForOrToLocationID, iFromLocationID, strReturnKey, bFromOutside, bSecurutyCheck, bValidateXML, iTimeOut, iCheckNoOfTime, IncomingVersion, IncomingHash, RemoteInsert, CheckForDuplication, HashString, iPriority)
        End Function

        ''' <summary>
        ''' The service fills listDataTypes along with the returned string. The caller's earlier
        ''' value is not sent.
        ''' </summary>
        Public Function GetJsonDataForJScript(<System.Runtime.InteropServices.Out()> ByRef listDataTypes As String, ByVal queryString As String) As String Implements TalvoZo.IxrinixService.IService1.GetJsonDataForJScript
            Return MyBase.Channel.GetJsonDataForJScript(listDataTypes, queryString)
        End Function

        ''' <summary>
        ''' dllName, className, methodName and parameterList pass through as plain strings with no
        ''' checks here. Both the returned array and message come back from the service.
        ''' </summary>
        Public Function ExecuteMobiData(<System.Runtime.InteropServices.Out()> ByRef message As String, ByVal dllName As String, ByVal className As String, ByVal methodName As String, ByVal parameterList As String, ByVal xmlAvailable As Boolean) As String() Implements TalvoZo.IxrinixService.IService1.ExecuteMobiData
            Return MyBase.Channel.ExecuteMobiData(message, dllName, className, methodName, parameterList, xmlAvailable)
        End Function

        ''' <summary>
        ''' xElement is passed ByRef, so after the call the caller's variable may point at a
        ''' different element than the one it sent. CompressData and bCompress travel with it
        ''' unchanged, and the service decides what to do with them.
        ''' </summary>
        Public Function InsertUpdateDelete(ByRef xElement As System.Xml.Linq.XElement, <System.Runtime.InteropServices.Out()> ByRef output1 As Object, <System.Runtime.InteropServices.Out()> ByRef Message As Object, ByVal UserID As Integer, ByVal _ApplicayionType As Integer, ByVal _AllowEntryInDemo As Boolean, ByVal _Userrights_Add As Integer, ByVal _Userrights_Modify As Integer, ByVal _Userrights_Delete As Integer, ByVal _DigitAfterDecimalRateAndAmount As Integer, ByVal bExportData As Boolean, ByVal iMLDataType As TalvoZo.IxrinixService.GlobalHashTableMLExportImportDataType, ByVal iCreateLocationID As Integer, ByVal iModifyLocationID As Integer, ByVal iForOrToLocationID As Integer, ByVal iFromLocationID As Integer, ByVal strReturnKey As String, ByVal bFromOutside As Boolean, ByVal bSecurutyCheck As Boolean, ByVal bValidateXML As Boolean, ByVal iTimeOut As Integer, ByVal iCheckNoOfTime As Integer, ByVal IncomingVersion As String, ByVal IncomingHash As String, ByVal RemoteInsert As Boolean, ByVal CheckForDuplication As Boolean, ByVal bSeedData As Boolean, ByVal CompressData() As Byte, ByVal bCompress As Boolean, ByVal iPriority As Integer, ByVal strConnectionString As String) As Boolean Implements TalvoZo.IxrinixService.IService1.InsertUpdateDelete
            Return MyBase.Channel.InsertUpdateDelete(xElement, output1, Message, UserID, _ApplicayionType, _AllowEntryInDemo, _Userrights_Add, _Userrights_Modify, _Userrights_Delete, _DigitAfterDecimalRateAndAmount, bExportData, iMLDataType, iCreateLocationID, iModifyLocationID, iForOrToLocationID, iFromLocationID, strReturnKey, bFromOutside, bSecurutyCheck, bValidateXML, iTimeOut, iCheckNoOfTime, IncomingVersion, IncomingHash, RemoteInsert, CheckForDuplication, bSeedData, CompressData, bCompress, iPriority, strConnectionString)
        End Function

        ''' <summary>
        ''' CompressData and xElement are both ByRef, so the service can send back a changed version
        ''' of either one. Only Message is result-only.
        ''' </summary>
        Public Function SendDataToRootLocation(ByRef CompressData() As Byte, ByRef xElement As System.Xml.Linq.XElement, <System.Runtime.InteropServices.Out()> ByRef Message As Object, ByVal _DigitAfterDecimalRateAndAmount As Integer, ByVal iFromLocationID As Integer, ByVal iForLocationID As Integer, ByVal iOutBoxID As Double, ByVal iUserID As Integer, ByVal IncomingHash As String, ByVal IncomingVersion As String, ByVal iPriority As Integer) As Boolean Implements TalvoZo.IxrinixService.IService1.SendDataToRootLocation
            Return MyBase.Channel.SendDataToRootLocation(CompressData, xElement, Message, _DigitAfterDecimalRateAndAmount, iFromLocationID, iForLocationID, iOutBoxID, iUserID, IncomingHash, IncomingVersion, iPriority)
        End Function

        ''' <summary>
        ''' Returns raw bytes from the service. Any decoding or decompression is left to the caller.
        ''' </summary>
        Public Function ReceiveDataFromRootLocation(<System.Runtime.InteropServices.Out()> ByRef message As Object, ByVal iLocationID As Integer, ByVal ID As Decimal, ByVal TopCount As Integer) As Byte() Implements TalvoZo.IxrinixService.IService1.ReceiveDataFromRootLocation
            Return MyBase.Channel.ReceiveDataFromRootLocation(message, iLocationID, ID, TopCount)
        End Function

        ''' <summary>
        ''' Unlike PrintBill below, this returns a byte array. Message is result-only.
        ''' </summary>
        Public Function PrintKOT(<System.Runtime.InteropServices.Out()> ByRef Message As Object, ByVal serialNumber As Double, ByVal ConnectionString As String, ByVal StationName As String, ByVal posPrintOptionData As String, ByVal voucherOptionData As String, ByVal CreateLocation As Integer, ByVal ModifyLocation As Integer, ByVal ForLocation As Integer, ByVal MLDefaultLocation As Integer, ByVal SaleOperaionType As Integer, ByVal DateDisplayFormat As String, ByVal TimeDisplayFormat As String, ByVal bDirectAccess As Boolean, ByVal dblKOTNumber As Double, ByVal bIsRePrint As Boolean, ByVal bChangeSetting As Boolean, ByVal bPrintTag As Boolean, ByVal bMoveKot As Boolean, ByVal strOldTable As String) As Byte() Implements TalvoZo.IxrinixService.IService1.PrintKOT
            Return MyBase.Channel.PrintKOT(Message, serialNumber, ConnectionString, StationName, posPrintOptionData, voucherOptionData, CreateLocation, ModifyLocation, ForLocation, MLDefaultLocation, SaleOperaionType, DateDisplayFormat, TimeDisplayFormat, bDirectAccess, dblKOTNumber, bIsRePrint, bChangeSetting, bPrintTag, bMoveKot, strOldTable)
        End Function

        ''' <summary>
        ''' Returns only a Boolean, and any detail comes back through Message.
        ''' </summary>
        Public Function PrintBill(<System.Runtime.InteropServices.Out()> ByRef Message As Object, ByVal serialNumber As Double, ByVal StationName As String, ByVal POSPrintOption As String, ByVal VoucherOption As String, ByVal CreateLocation As Integer, ByVal ModifyLocation As Integer, ByVal ForLocation As Integer, ByVal CurrentLocation As Integer, ByVal MainDateDisplayFormat As String, ByVal MainTimeDisplayFormat As String, ByVal MLDefaultLocation As Integer) As Boolean Implements TalvoZo.IxrinixService.IService1.PrintBill
            Return MyBase.Channel.PrintBill(Message, serialNumber, StationName, POSPrintOption, VoucherOption, CreateLocation, ModifyLocation, ForLocation, CurrentLocation, MainDateDisplayFormat, MainTimeDisplayFormat, MLDefaultLocation)
        End Function

        ''' <summary>
        ''' The result arrives as a byte array rather than as a DataSet. The caller has to rebuild
        ''' the data from those bytes.
        ''' </summary>
        Public Function ExecuteDataset(<System.Runtime.InteropServices.Out()> ByRef Message As Object, ByVal sCommandText As String, ByVal iTimeOut As Integer) As Byte() Implements TalvoZo.IxrinixService.IService1.ExecuteDataset
            Return MyBase.Channel.ExecuteDataset(Message, sCommandText, iTimeOut)
        End Function

        ''' <summary>
        ''' The _PARAM variants take their parameters as one string next to the command text. How
        ''' that string is read is decided by the service.
        ''' </summary>
        Public Function ExecuteDataset_PARAM(<System.Runtime.InteropServices.Out()> ByRef Message As Object, ByVal strQuery As String, ByVal param As String, ByVal iTimeOut As Integer) As Byte() Implements TalvoZo.IxrinixService.IService1.ExecuteDataset_PARAM
            Return MyBase.Channel.ExecuteDataset_PARAM(Message, strQuery, param, iTimeOut)
        End Function

        ''' <summary>
        ''' Returns nothing except the element written back through the ByRef xElement.
        ''' </summary>
        Public Sub AddXmlForQuery(ByRef xElement As System.Xml.Linq.XElement, ByVal sQuery As String) Implements TalvoZo.IxrinixService.IService1.AddXmlForQuery
            MyBase.Channel.AddXmlForQuery(xElement, sQuery)
        End Sub

        ''' <summary>
        ''' strData is ByRef, so the service can replace the caller's string. Message is
        ''' result-only.
        ''' </summary>
        Public Function SaveDataToInbox(ByRef strData As String, <System.Runtime.InteropServices.Out()> ByRef Message As Object, ByVal dblOutboxID As Double, ByVal iCurrentLocationID As Integer, ByVal iFromLocationID As Integer) As Boolean Implements TalvoZo.IxrinixService.IService1.SaveDataToInbox
            Return MyBase.Channel.SaveDataToInbox(strData, Message, dblOutboxID, iCurrentLocationID, iFromLocationID)
        End Function

        ''' <summary>
        ''' All three arguments are ByRef, so they are sent and then overwritten with the values
        ''' from the service.
        ''' </summary>
        Public Sub GetServerAndDB(ByRef ServerName As String, ByRef DBName As String, ByRef AuthMode As String) Implements TalvoZo.IxrinixService.IService1.GetServerAndDB
            MyBase.Channel.GetServerAndDB(ServerName, DBName, AuthMode)
        End Sub

        Public Function GetRunningVersion() As Double Implements TalvoZo.IxrinixService.IService1.GetRunningVersion
            ' Even without parentheses this is still a full call over the channel.
            Return MyBase.Channel.GetRunningVersion
        End Function

        ''' <summary>
        ''' The Integer result comes straight from the service.
        ''' </summary>
        Public Function ExecuteNonQuery(<System.Runtime.InteropServices.Out()> ByRef Message As Object, ByVal sCommandText As String, ByVal iTimeOut As Integer, ByVal CompressData() As Byte, ByVal bCompress As Boolean) As Integer Implements TalvoZo.IxrinixService.IService1.ExecuteNonQuery
            Return MyBase.Channel.ExecuteNonQuery(Message, sCommandText, iTimeOut, CompressData, bCompress)
        End Function

        ''' <summary>
        ''' The stored procedure name and its parameter string are sent unchanged.
        ''' </summary>
        Public Function ExecuteNonQuery_SP(<System.Runtime.InteropServices.Out()> ByRef Message As Object, ByVal spName As String, ByVal sqlParams As String, ByVal iTimeOut As Integer, ByVal blnShowDeadlock As Boolean) As Integer Implements TalvoZo.IxrinixService.IService1.ExecuteNonQuery_SP
            Return MyBase.Channel.ExecuteNonQuery_SP(Message, spName, sqlParams, iTimeOut, blnShowDeadlock)
        End Function

        ''' <summary>
        ''' Combines the parameter string with the compression arguments taken by ExecuteNonQuery.
        ''' </summary>
        Public Function ExecuteNonQuery_PARAM(<System.Runtime.InteropServices.Out()> ByRef Message As Object, ByVal sCommandText As String, ByVal sqlParams As String, ByVal iTimeOut As Integer, ByVal blnShowDeadlock As Boolean, ByVal CompressData() As Byte, ByVal bCompress As Boolean) As Integer Implements TalvoZo.IxrinixService.IService1.ExecuteNonQuery_PARAM
            Return MyBase.Channel.ExecuteNonQuery_PARAM(Message, sCommandText, sqlParams, iTimeOut, blnShowDeadlock, CompressData, bCompress)
        End Function

        ''' <summary>
        ''' No value is returned. The caller sees only that the call completed or that it threw.
        ''' </summary>
        Public Sub AccessToHOData(ByVal statement As String, ByVal TableData As String, ByVal LocID As Integer, ByVal isTableData As Boolean) Implements TalvoZo.IxrinixService.IService1.AccessToHOData
            MyBase.Channel.AccessToHOData(statement, TableData, LocID, isTableData)
        End Sub

        ''' <summary>
        ''' listFields is filled by the service. Message is ByVal here, unlike in most other
        ''' methods, so nothing comes back through it.
        ''' </summary>
        Public Function GetXMLData(<System.Runtime.InteropServices.Out()> ByRef listFields() As String, ByVal queryString As String, ByVal Message As Object, ByVal XMLRoot As String, ByVal XMLFirstElement As String) As System.Xml.Linq.XElement Implements TalvoZo.IxrinixService.IService1.GetXMLData
            Return MyBase.Channel.GetXMLData(listFields, queryString, Message, XMLRoot, XMLFirstElement)
        End Function

        ''' <summary>
        ''' The result is typed Object, so callers must cast it to the type they expect.
        ''' </summary>
        Public Function ExecuteScalar(<System.Runtime.InteropServices.Out()> ByRef Message As Object, ByVal sCommandText As String, ByVal iTimeOut As Integer) As Object Implements TalvoZo.IxrinixService.IService1.ExecuteScalar
            Return MyBase.Channel.ExecuteScalar(Message, sCommandText, iTimeOut)
        End Function

        ''' <summary>
        ''' Same as ExecuteScalar, with a separate parameter string.
        ''' </summary>
        Public Function ExecuteScalar_PARAM(<System.Runtime.InteropServices.Out()> ByRef Message As Object, ByVal sCommandText As String, ByVal param As String, ByVal iTimeOut As Integer) As Object Implements TalvoZo.IxrinixService.IService1.ExecuteScalar_PARAM
            Return MyBase.Channel.ExecuteScalar_PARAM(Message, sCommandText, param, iTimeOut)
        End Function
    End Class

End Namespace

''' <summary>
''' A single-member enum declared outside the IxrinixService namespace blocks.
''' </summary>
Public Enum LogType
    Message
End Enum

Namespace IxrinixService
    ''' <summary>
    ''' The contract Name and Namespace differ from the VB enum name. They must match the service's
    ''' contract exactly, or values will not deserialize on either side.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/IxrinixService.Common", Name:="GlobalHashTable.MLExportImportDataType")>
    Public Enum GlobalHashTableMLExportImportDataType As Integer

        ''' <summary>
        ''' Because of EnumMember, the serializer sends each value by its member name, not by its
        ''' number, so -1 is carried as "Master". A number with no listed member cannot be
        ''' serialized.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>
        Master = -1

        <System.Runtime.Serialization.EnumMemberAttribute()>
        AccountingVoucher = 0

        <System.Runtime.Serialization.EnumMemberAttribute()>
        OpeningVoucherAccounts = 1

        <System.Runtime.Serialization.EnumMemberAttribute()>
        CustomerService = 2

        <System.Runtime.Serialization.EnumMemberAttribute()>
        RateChange = 3

        ''' <summary>
        ''' The numbers skip from 3 to 6. A value of 4 or 5 in an instance of this enum would fail
        ''' to serialize.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>
        PhysicalStock = 6

        <System.Runtime.Serialization.EnumMemberAttribute()>
        StockJournal = 7

        <System.Runtime.Serialization.EnumMemberAttribute()>
        Purchase = 8

        <System.Runtime.Serialization.EnumMemberAttribute()>
        PurchaseReturn = 9

        <System.Runtime.Serialization.EnumMemberAttribute()>
        Sale = 10

        <System.Runtime.Serialization.EnumMemberAttribute()>
        SaleReturn = 11

        <System.Runtime.Serialization.EnumMemberAttribute()>
        StockTransfer = 12

        <System.Runtime.Serialization.EnumMemberAttribute()>
        OpeningStock = 13

        <System.Runtime.Serialization.EnumMemberAttribute()>
        SaleOrder = 14

        <System.Runtime.Serialization.EnumMemberAttribute()>
        PurchaseOrder = 15

        <System.Runtime.Serialization.EnumMemberAttribute()>
        InventoryMaster = 16

        <System.Runtime.Serialization.EnumMemberAttribute()>
        AccountMaster = 17

        <System.Runtime.Serialization.EnumMemberAttribute()>
        CustomerMaster = 18

        ''' <summary>
        ''' The numbers skip 19 here and later 21, with the same effect on serialization.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>
        SaleRestaurant = 20

        <System.Runtime.Serialization.EnumMemberAttribute()>
        RecdFromCustomer = 22

        <System.Runtime.Serialization.EnumMemberAttribute()>
        IssueToJobber = 23

        <System.Runtime.Serialization.EnumMemberAttribute()>
        RecdFromJobber = 24

        <System.Runtime.Serialization.EnumMemberAttribute()>
        IssueToCustomer = 25

        <System.Runtime.Serialization.EnumMemberAttribute()>
        PurchaseChallan = 26

        <System.Runtime.Serialization.EnumMemberAttribute()>
        PurchaseChallanReturn = 27

        <System.Runtime.Serialization.EnumMemberAttribute()>
        SaleChallan = 28

        <System.Runtime.Serialization.EnumMemberAttribute()>
        SaleChallanReturn = 29

        <System.Runtime.Serialization.EnumMemberAttribute()>
        StockTransferOrder = 30

        ''' <summary>
        ''' The highest listed value. Any new member has to be added on the service side too, or the
        ''' service will reject it.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>
        WorkOrder = 31
    End Enum

End Namespace
