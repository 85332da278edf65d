' Stand-in for POS for .NET (Microsoft.PointOfService): a logical device is a file named after it in the
' devices folder (HKLM\SOFTWARE\POSfor.NET value "Configuration"); printed text and drawer openings are appended to it.
Namespace Microsoft.PointOfService

    Public Enum DeviceType
        PosPrinter
        CashDrawer
    End Enum

    Public Enum PrinterStation
        None = 0
        Journal = 1
        Receipt = 2
        Slip = 4
    End Enum

    Public Enum ErrorCode
        Success = 0
        Closed = 101
        Claimed = 102
        NotClaimed = 103
        NoService = 104
        Disabled = 105
        Illegal = 106
        NoHardware = 107
        Offline = 108
        NoExist = 109
        Exists = 110
        Failure = 111
        Timeout = 112
        Busy = 113
        Extended = 114
    End Enum

    Public Class PosControlException
        Inherits Exception

        Private ReadOnly mErrorCode As ErrorCode

        Public Sub New(ByVal message As String, ByVal errorCode As ErrorCode)
            MyBase.New(message)
            mErrorCode = errorCode
        End Sub

        Public ReadOnly Property ErrorCode() As ErrorCode
            Get
                Return mErrorCode
            End Get
        End Property
    End Class

    Public Class DeviceInfo
        Private ReadOnly mType As DeviceType
        Private ReadOnly mLogicalName As String
        Friend ReadOnly FilePath As String

        Friend Sub New(ByVal type As DeviceType, ByVal logicalName As String, ByVal filePath As String)
            mType = type
            mLogicalName = logicalName
            Me.FilePath = filePath
        End Sub

        Public ReadOnly Property Type() As DeviceType
            Get
                Return mType
            End Get
        End Property

        Public ReadOnly Property LogicalName() As String
            Get
                Return mLogicalName
            End Get
        End Property
    End Class

    Public Class PosExplorer
        Public Shared PosRegistryKey As String = "SOFTWARE\POSfor.NET"

        Private mFolder As String

        Public Sub New()
            Refresh()
        End Sub

        ' Reads the devices folder again from the registry.
        Public Sub Refresh()
            mFolder = ""
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(PosRegistryKey)
                If key IsNot Nothing Then
                    mFolder = CStr(key.GetValue("Configuration", ""))
                End If
            End Using
        End Sub

        Public Function GetDevice(ByVal type As DeviceType, ByVal logicalName As String) As DeviceInfo
            If mFolder = "" OrElse String.IsNullOrEmpty(logicalName) Then Return Nothing
            Dim filePath As String = Path.Combine(mFolder, logicalName)
            If Not File.Exists(filePath) Then Return Nothing
            Return New DeviceInfo(type, logicalName, filePath)
        End Function

        Public Function CreateInstance(ByVal device As DeviceInfo) As PosCommon
            If device.Type = DeviceType.CashDrawer Then
                Return New CashDrawer(device.FilePath)
            End If
            Return New PosPrinter(device.FilePath)
        End Function
    End Class

    Public MustInherit Class PosCommon
        Protected ReadOnly FilePath As String
        Private mOpened As Boolean
        Private mClaimed As Boolean
        Private mEnabled As Boolean

        Protected Sub New(ByVal filePath As String)
            Me.FilePath = filePath
        End Sub

        Public Sub Open()
            If Not File.Exists(FilePath) Then
                Throw New PosControlException("The device " & FilePath & " does not exist.", ErrorCode.NoExist)
            End If
            mOpened = True
        End Sub

        ''' <summary>
        ''' The timeout is ignored, and the claim succeeds whenever the device is open. In POS for
        ''' .NET, Claim waits up to that many milliseconds while another application holds the
        ''' device, and throws with ErrorCode.Timeout if the device is not freed in time.
        ''' </summary>
        Public Sub Claim(ByVal timeout As Integer)
            If Not mOpened Then Throw New PosControlException("The device is not open.", ErrorCode.Closed)
            mClaimed = True
        End Sub

        Public ReadOnly Property Claimed() As Boolean
            Get
                Return mClaimed
            End Get
        End Property

        Public Sub Release()
            mEnabled = False
            mClaimed = False
        End Sub

        Public Sub Close()
            Release()
            mOpened = False
        End Sub

        Public Property DeviceEnabled() As Boolean
            Get
                Return mEnabled
            End Get
            Set(ByVal value As Boolean)
                If Not mClaimed Then Throw New PosControlException("The device is not claimed.", ErrorCode.NotClaimed)
                mEnabled = value
            End Set
        End Property

        ' Appends text to the device's file; the device must be enabled.
        Protected Sub Send(ByVal data As String)
            If Not mEnabled Then Throw New PosControlException("The device is not enabled.", ErrorCode.Disabled)
            File.AppendAllText(FilePath, data, New System.Text.UTF8Encoding(False))
        End Sub
    End Class

    Public Class PosPrinter
        Inherits PosCommon

        Friend Sub New(ByVal filePath As String)
            MyBase.New(filePath)
        End Sub

        ''' <summary>
        ''' The station argument is ignored, so journal, receipt and slip text all land in the same
        ''' device file. In POS for .NET, PrintNormal prints on the station it is given.
        ''' </summary>
        Public Sub PrintNormal(ByVal station As PrinterStation, ByVal data As String)
            Send(data)
        End Sub
    End Class

    Public Class CashDrawer
        Inherits PosCommon

        Friend Sub New(ByVal filePath As String)
            MyBase.New(filePath)
        End Sub

        Public Sub OpenDrawer()
            Send("OpenDrawer" & vbLf)
        End Sub
    End Class

End Namespace
