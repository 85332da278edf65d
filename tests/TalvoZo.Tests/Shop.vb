Imports Mono.Data.Sqlite

''' <summary>
''' What the tests share: the shop database (the SQLite file behind the SQL Server stand-in), the
''' devices folder of the stand-ins, this station's spool folder, Error.Log and the dialogs.
''' </summary>
Module Shop
    Public ReadOnly Devices As String = Environment.GetEnvironmentVariable("TALVOZO_DEVICES")
    Public ReadOnly DataFolder As String = Environment.GetEnvironmentVariable("TALVOZO_DATA")
    Private bStarted As Boolean = False
    Private objDialogTimer As Timer

    ''' <summary>
    ''' Starts the program's state once (GetHashData, as frmMain does), then empties the tables, the
    ''' spool folder and the retry timer.
    ''' </summary>
    Public Sub Reset()
        If Not bStarted Then
            GetHashData()
            bStarted = True
        End If
        For Each strTable As String In {"OPOSMaster", "StationMaster", "BarcodePrinterMaster", "FormatMaster"}
            Sql("DELETE FROM " & strTable)
        Next
        Dim arrPorts() As String = {"COM1", "LPT1", "PNT1", "PNT2", "Default", "PNT7"}
        For i As Integer = 0 To arrPorts.Length - 1
            Sql("INSERT INTO FormatMaster (FormatID, FormatType) VALUES (@p0, @p1)", i + 1, arrPorts(i))
        Next
        If Directory.Exists(SpoolFolder()) Then Directory.Delete(SpoolFolder(), True)
        Directory.CreateDirectory(SpoolFolder())
        ErrorTimerTop = 0
        ErrorTimerCount = 0
        If objDialogTimer IsNot Nothing Then objDialogTimer.Stop()
    End Sub

    Public Sub Sql(ByVal strSql As String, ByVal ParamArray arrValues() As Object)
        Using cn As New SqliteConnection("Data Source=" & Path.Combine(DataFolder, "Shop.db"))
            cn.Open()
            Using cmd As New SqliteCommand(strSql, cn)
                For i As Integer = 0 To arrValues.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, arrValues(i))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Sub AddDevice(ByVal iID As Integer, ByVal strName As String, ByVal iDriverType As Integer, Optional ByVal iDevicePort As Integer = 0, Optional ByVal iPrintFormat As Integer = 284, Optional ByVal bCut As Boolean = False, Optional ByVal iOpenDrawer As Integer = 58)
        Sql("INSERT INTO OPOSMaster (OPOSId, OPOSName, DriverType, DevicePort, PrintFormat, PCutPaperAfterPrint, OpenDrawer) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
            iID, strName, iDriverType, iDevicePort, iPrintFormat, If(bCut, 1, 0), iOpenDrawer)
    End Sub

    Public Sub AddStation(ByVal iID As Integer, ByVal strName As String, ByVal objCashDrawer As Object, ByVal objBCPrinterID As Object)
        Sql("INSERT INTO StationMaster (StationID, StationName, CashDrawer, BCPrinterID) VALUES (@p0, @p1, @p2, @p3)", iID, strName, objCashDrawer, objBCPrinterID)
    End Sub

    Public Sub AddBarcodePrinter(ByVal iID As Integer, ByVal strName As String, ByVal iPortID As Integer, ByVal iStationID As Integer)
        Sql("INSERT INTO BarcodePrinterMaster (BCPrinterID, BCPrinterName, PortID, StationID, isFixed) VALUES (@p0, @p1, @p2, @p3, 0)", iID, strName, iPortID, iStationID)
    End Sub

    Public Function SpoolFolder(Optional ByVal strStation As String = "Till1") As String
        Return GLOBAL_HashTable(HTKey.ServerLocation) & "FR6" & strStation
    End Function

    Public Function Drop(ByVal strFileName As String, ByVal strText As String, Optional ByVal strStation As String = "Till1") As String
        Dim strPath As String = SpoolFolder(strStation) & "\" & strFileName
        Directory.CreateDirectory(SpoolFolder(strStation))
        File.WriteAllText(strPath, strText)
        Return strPath
    End Function

    ''' <summary>
    ''' A fresh logical device (POS for .NET stand-in) or port file: it exists, and is empty.
    ''' </summary>
    Public Sub NewDeviceFile(ByVal strName As String)
        File.WriteAllText(Path.Combine(Devices, strName), "")
    End Sub

    Public Function DeviceText(ByVal strName As String) As String
        Dim strPath As String = Path.Combine(Devices, strName)
        Return If(File.Exists(strPath), File.ReadAllText(strPath), "")
    End Function

    ''' <summary>
    ''' The jobs that a CUPS queue saved into the devices folder, oldest first.
    ''' </summary>
    Public Function QueueFiles(ByVal strQueue As String) As String()
        Return Directory.GetFiles(Devices, strQueue & "-*.prn").OrderBy(Function(f) File.GetLastWriteTime(f)).ToArray()
    End Function

    ''' <summary>
    ''' The newest job of the queue once it has more than iBefore jobs, or "" after 10 seconds.
    ''' </summary>
    Public Function WaitForQueue(ByVal strQueue As String, ByVal iBefore As Integer) As String
        WaitUntil(Function() QueueFiles(strQueue).Length > iBefore)
        Dim arrFiles() As String = QueueFiles(strQueue)
        Return If(arrFiles.Length > iBefore, File.ReadAllText(arrFiles.Last()), "")
    End Function

    ''' <summary>
    ''' Polls bDone every 100 ms until it holds or iSeconds have gone by.
    ''' </summary>
    Public Sub WaitUntil(ByVal bDone As Func(Of Boolean), Optional ByVal iSeconds As Integer = 10)
        For i As Integer = 1 To iSeconds * 10
            If bDone() Then Exit Sub
            Threading.Thread.Sleep(100)
        Next
    End Sub

    Public Function LogLength() As Long
        Dim strLog As String = Path.Combine(Application.StartupPath, "Error.Log")
        Return If(File.Exists(strLog), New FileInfo(strLog).Length, 0)
    End Function

    ''' <summary>
    ''' What Error.Log gained after it was lLength long.
    ''' </summary>
    Public Function LogSince(ByVal lLength As Long) As String
        Using fs As New FileStream(Path.Combine(Application.StartupPath, "Error.Log"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            fs.Seek(lLength, SeekOrigin.Begin)
            Return New StreamReader(fs).ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' Acts on the next message box that opens (the print error dialog is modal, so this runs from a
    ''' timer inside its loop); returns what the box showed.
    ''' </summary>
    Public Function OnDialog(ByVal objAction As Action(Of frmMessageBox)) As Func(Of String)
        Dim strShown As String = Nothing
        objDialogTimer = New Timer With {.Interval = 200}
        Dim objTimer As Timer = objDialogTimer
        AddHandler objTimer.Tick, Sub()
                                      Dim frm As frmMessageBox = Application.OpenForms.OfType(Of frmMessageBox)().FirstOrDefault()
                                      If frm Is Nothing OrElse Not frm.Visible Then Exit Sub
                                      objTimer.Stop()
                                      strShown = frm.lblMessage.Text
                                      objAction(frm)
                                  End Sub
        objTimer.Start()
        Return Function() strShown
    End Function
End Module
