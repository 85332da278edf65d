''' <summary>
''' The start in SQL Server mode, the barcode details of the station and the look-ups.
''' </summary>
<TestFixture()>
Public Class StartTests
    <SetUp()>
    Public Sub SetUp()
        ' Reset runs GetHashData only on its first call in the process, then empties the master
        ' tables, reseeds FormatMaster (1 is COM1) and recreates Till1's spool folder, so each
        ' test starts from the same rows.
        Shop.Reset()
    End Sub

    <Test()>
    Public Sub StartReadsConfigAndAsksTheServerItsName()
        Assert.AreEqual("Till1", GLOBAL_HashTable(HTKey.SystemName))
        Assert.AreEqual(My.Computer.Name, GLOBAL_HashTable(HTKey.ServerMachineName))
        Assert.AreEqual(True, GLOBAL_HashTable(HTKey.IsServer))
        ' ServerLocation keeps its trailing backslash; Shop.SpoolFolder appends "FR6" and the
        ' station straight onto it, giving the FR6Share folder's FR6Till1.
        Assert.AreEqual(Application.StartupPath & "\FR6Share\", GLOBAL_HashTable(HTKey.ServerLocation))
        ' PassWord "-1" encrypted in the config means no password.
        StringAssert.Contains("user id=sa;password=;", GLOBAL_HashTable(HTKey.ConnectionString))
    End Sub

    <Test()>
    Public Sub MainFormStartsAndShowsTheAppName()
        Using frm As New frmMain
            frm.Show()
            ' DoEvents handles the messages the form has queued before its title and print timer
            ' are read.
            Application.DoEvents()
            Assert.AreEqual(GLOBAL_HashTable(HTKey.AppName), frm.Text)
            Assert.IsTrue(frm.TimerPrint.Enabled)
        End Using
    End Sub

    <Test()>
    Public Sub BarcodeDetailsWithAndWithoutAPrinter()
        Shop.AddStation(1, "Till1", DBNull.Value, 9)
        Shop.AddStation(2, "Till2", DBNull.Value, DBNull.Value)
        ' Till1 reaches Zebra through BCPrinterID 9, but Zebra belongs to station 2, so
        ' BarcodeStationName comes back as the owner Till2, and PortID 1 names COM1.
        Shop.AddBarcodePrinter(9, "Zebra", 1, 2)
        SetBarcodeDetails("Till1")
        Assert.AreEqual("Zebra", GLOBAL_HashTable(HTKey.BarcodePrinterName))
        Assert.AreEqual("COM1", GLOBAL_HashTable(HTKey.BarcodePortName))
        Assert.AreEqual("Till2", GLOBAL_HashTable(HTKey.BarcodeStationName))
        SetBarcodeDetails("Till2")
        ' Till2 has no BCPrinterID, so the port is the string "0" and the station name set by the
        ' previous call is cleared.
        Assert.AreEqual("0", GLOBAL_HashTable(HTKey.BarcodePort))
        Assert.AreEqual("", GLOBAL_HashTable(HTKey.BarcodeStationName))
    End Sub

    ''' <summary>
    ''' A database without BarcodePrinterMaster means "no barcode printer"; any other failure is logged.
    ''' </summary>
    <Test()>
    Public Sub BarcodeDetailsOnADatabaseWithoutTheTables()
        ' Kept so that the Finally block points the program back at Shop.db even when an assert
        ' fails.
        Dim strShop As String = GLOBAL_HashTable(HTKey.ConnectionString)
        Dim strOld As String = Path.Combine(Shop.DataFolder, "Old.db")
        File.Delete(strOld)
        Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & strOld)
            cn.Open()
            Call New Mono.Data.Sqlite.SqliteCommand("CREATE TABLE FormatMaster (FormatID INT, FormatType NVARCHAR(50))", cn).ExecuteNonQuery()
        End Using
        Try
            ' Old.db has FormatMaster but no BarcodePrinterMaster.
            HashTableAddOrUpdate(HTKey.ConnectionString, strShop.Replace("initial catalog=Shop", "initial catalog=Old"))
            ' Preset so the empty-string check below proves SetBarcodeDetails cleared the value
            ' rather than leaving it alone.
            HashTableAddOrUpdate(HTKey.BarcodeStationName, "Till9")
            Dim lLog As Long = Shop.LogLength()
            SetBarcodeDetails("Till1")
            Assert.AreEqual("", GLOBAL_HashTable(HTKey.BarcodeStationName))
            Assert.AreEqual("", Shop.LogSince(lLog))
            Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & strOld)
                cn.Open()
                Call New Mono.Data.Sqlite.SqliteCommand("CREATE TABLE BarcodePrinterMaster (BCPrinterID INT, BCPrinterName NVARCHAR(50), PortID INT, StationID INT, isFixed BIT)", cn).ExecuteNonQuery()
            End Using
            ' With BarcodePrinterMaster now present, the failure is no longer a missing table, so
            ' it is logged with the station name; lLog is unchanged because the first call logged
            ' nothing.
            SetBarcodeDetails("Till1")
            StringAssert.Contains(Global.TalvoZo.My.Resources.TalvoZo.NoBarcodePrinter & " 'Till1'", Shop.LogSince(lLog))
        Finally
            HashTableAddOrUpdate(HTKey.ConnectionString, strShop)
        End Try
    End Sub

    <Test()>
    Public Sub DeviceLookUpReadsTheRowOrLogsNoDevice()
        Shop.AddDevice(7, "Kitchen", 211, iPrintFormat:=392)
        Dim lLog As Long = Shop.LogLength()
        ' Upper-case "KITCHEN" still finds the row named Kitchen, since PrintFormat 392 is read
        ' and nothing is logged.
        SetDeviceVariable("KITCHEN")
        Assert.AreEqual(392, CInt(GLOBAL_HashTable(HTKey.PrintFormat)))
        Assert.AreEqual("", Shop.LogSince(lLog))
        SetDeviceVariable("Cellar")
        StringAssert.Contains(Global.TalvoZo.My.Resources.TalvoZo.NoDevicefound & " 'Cellar'", Shop.LogSince(lLog))
    End Sub

    <Test()>
    Public Sub ReturnIDDescByNumberAndByText()
        Shop.AddDevice(7, "Kitchen", 211)
        Shop.AddStation(4, "O'Brien Till", DBNull.Value, DBNull.Value)
        Assert.AreEqual("Kitchen", ReturnIDDesc("OPOSMaster", "OPOSName", "OPOSId", 7))
        ' The apostrophe tests a text key that holds a quote; the ID comes back as the string "4",
        ' and a name with no row gives "".
        Assert.AreEqual("4", ReturnIDDesc("StationMaster", "StationID", "StationName", "O'Brien Till"))
        Assert.AreEqual("", ReturnIDDesc("StationMaster", "StationID", "StationName", "Nobody"))
    End Sub

    <Test()>
    Public Sub ReplaceLastOccurrenceKeepsTextWithoutTheSearch()
        Assert.AreEqual("a.b.tx1", "a.b.txt".ReplaceLastOccurrence("t", "1"))
        ' The search text does not occur, so the string comes back unchanged.
        Assert.AreEqual("a.b.txt", "a.b.txt".ReplaceLastOccurrence("dxt", "1"))
    End Sub
End Class
