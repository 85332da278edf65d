''' <summary>
''' KOT and bill jobs on POS for .NET devices (DriverType 211), scheduled jobs,
''' the print error dialog and the poll loop.
''' </summary>
<TestFixture()>
Public Class OposTests
    Private ReadOnly ESC As String = ChrW(27)

    <SetUp()>
    Public Sub SetUp()
        Shop.Reset()
        ' Kitchen cuts the paper and has OpenDrawer 653; the drawer openings show up in Drawer1's
        ' output, as DrawerOpenings counts them.
        Shop.AddDevice(1, "Kitchen", 211, bCut:=True, iOpenDrawer:=653)
        Shop.AddDevice(2, "Drawer1", 211)
        Shop.AddDevice(3, "Bar", 211)
        Shop.AddStation(1, "Till1", 2, DBNull.Value)
        For Each strDevice As String In {"Kitchen", "Drawer1", "Bar"}
            Shop.NewDeviceFile(strDevice)
        Next
    End Sub

    Private Function DrawerOpenings() As Integer
        ' Splitting on OpenDrawer gives one piece more than there are occurrences:
        ' "aOpenDrawerbOpenDrawer" splits into 3 pieces, which counts as 2 openings.
        Return Shop.DeviceText("Drawer1").Split({"OpenDrawer"}, StringSplitOptions.None).Length - 1
    End Function

    <Test()>
    Public Sub BillPrintsWithCutAndOpensTheDrawer()
        ' R001 makes this a bill job; its text passes through unchanged, Ä included, and ESC|fP is
        ' appended because Kitchen cuts.
        Dim strJob As String = Shop.Drop("Kitchen.R001.txt", "Bill 1 Ä" & vbCrLf)
        KOTPrintFromFile()
        Assert.AreEqual("Bill 1 Ä" & vbCrLf & ESC & "|fP", Shop.DeviceText("Kitchen"))
        Assert.AreEqual(1, DrawerOpenings())
        Assert.IsFalse(File.Exists(strJob))
        ' A KOT job never opens the drawer; with OpenDrawer 654 a "Pre" bill opens it after printing.
        Shop.Sql("UPDATE OPOSMaster SET OpenDrawer = 654, PCutPaperAfterPrint = 0 WHERE OPOSName = 'Kitchen'")
        Shop.Drop("Kitchen.K002.txt", "KOT 2")
        KOTPrintFromFile()
        Assert.AreEqual(1, DrawerOpenings())
        Shop.Drop("Kitchen.Pre003.txt", "Pre 3")
        KOTPrintFromFile()
        Assert.AreEqual(2, DrawerOpenings())
        StringAssert.EndsWith("KOT 2Pre 3", Shop.DeviceText("Kitchen"))
    End Sub

    <Test()>
    Public Sub OneScanPrintsForTwoDevices()
        ' A single call to KOTPrintFromFile handles the files of both devices.
        Shop.Drop("Kitchen.K001.txt", "for the kitchen")
        Shop.Drop("Bar.K002.txt", "for the bar")
        KOTPrintFromFile()
        StringAssert.StartsWith("for the kitchen", Shop.DeviceText("Kitchen"))
        ' Bar does not cut, so its output is exactly the job text.
        Assert.AreEqual("for the bar", Shop.DeviceText("Bar"))
        Assert.IsEmpty(Directory.GetFiles(Shop.SpoolFolder()))
    End Sub

    <Test()>
    Public Sub FutureDxtHoldsTheJobBack()
        Dim strJob As String = Shop.Drop("Kitchen.K001.txt", "later")
        ' The .dxt file with the same base name holds a time in invariant M/d/yyyy h:mm:ss tt
        ' form, and a time an hour ahead keeps the job in the folder.
        Dim strDxt As String = Shop.Drop("Kitchen.K001.dxt", Now.AddHours(1).ToString("M/d/yyyy h:mm:ss tt", Globalization.CultureInfo.InvariantCulture))
        KOTPrintFromFile()
        Assert.IsTrue(File.Exists(strJob))
        Assert.AreEqual("", Shop.DeviceText("Kitchen"))
        ' Once the time is in the past, the next scan prints the job and deletes both files.
        File.WriteAllText(strDxt, Now.AddMinutes(-1).ToString("M/d/yyyy h:mm:ss tt", Globalization.CultureInfo.InvariantCulture))
        KOTPrintFromFile()
        Assert.IsFalse(File.Exists(strJob))
        Assert.IsFalse(File.Exists(strDxt))
        StringAssert.StartsWith("later", Shop.DeviceText("Kitchen"))
    End Sub

    ''' <summary>
    ''' Nobody answers the dialog: it retries by itself after its countdown.
    ''' </summary>
    <Test()>
    Public Sub UnknownDeviceLeavesTheJobAndTheDialogRetriesByItself()
        Shop.AddDevice(4, "Ghost", 211)
        Dim strJob As String = Shop.Drop("Ghost.K001.txt", "boo")
        Dim lLog As Long = Shop.LogLength()
        ' Starting ErrorTimerTop at 600 shows that the retry afterwards resets it to 0.
        ErrorTimerTop = 600
        ' The handler leaves the dialog open, so the dialog has to close by itself after its
        ' countdown, which is why the scan takes more than 5 seconds.
        Dim shown As Func(Of String) = Shop.OnDialog(Sub(frm) Exit Sub)
        Dim dtStart As Date = Now
        KOTPrintFromFile()
        Assert.That((Now - dtStart).TotalSeconds, [Is].GreaterThan(5))
        StringAssert.StartsWith("Unable to Print with Ghost" & vbNewLine & "Total job pending :1", shown())
        Assert.AreEqual(0, ErrorTimerTop)
        Assert.IsTrue(File.Exists(strJob))
        StringAssert.Contains(Global.TalvoZo.My.Resources.TalvoZo.PrintingError & " : " & Global.TalvoZo.My.Resources.TalvoZo.CheckLDN, Shop.LogSince(lLog))
    End Sub

    <Test()>
    Public Sub MissingPosForNetIsLogged()
        ' The POS for .NET registry key is opened writable, and its Configuration value is deleted
        ' so the program finds POS for .NET missing; the Finally block puts the value back even
        ' when an assert fails.
        Dim objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Microsoft.PointOfService.PosExplorer.PosRegistryKey, True)
        Dim strFolder As String = objKey.GetValue("Configuration")
        Dim strJob As String = Shop.Drop("Kitchen.K001.txt", "no pos")
        Dim lLog As Long = Shop.LogLength()
        objKey.DeleteValue("Configuration")
        Try
            Dim shown As Func(Of String) = Shop.OnDialog(Sub(frm) frm.cmdButton1.PerformClick())
            KOTPrintFromFile()
            StringAssert.StartsWith("Unable to Print with Kitchen", shown())
        Finally
            objKey.SetValue("Configuration", strFolder)
        End Try
        StringAssert.Contains(Global.TalvoZo.My.Resources.TalvoZo.PrintingError & " : " & Global.TalvoZo.My.Resources.TalvoZo.POSForNetMissing, Shop.LogSince(lLog))
        Assert.IsTrue(File.Exists(strJob))
    End Sub

    ''' <summary>
    ''' The main form's poll loop: the dialog's 1 Min holds the next scan back for 600 ticks.
    ''' </summary>
    <Test()>
    Public Sub OneMinuteHoldsThePollLoopBack()
        Shop.AddDevice(4, "Ghost", 211)
        Dim strGhost As String = Shop.Drop("Ghost.K001.txt", "boo")
        Using frm As New frmMain
            ' The second button is the dialog's 1 Min, which sets ErrorTimerTop to 600.
            Dim shown As Func(Of String) = Shop.OnDialog(Sub(dlg) dlg.cmdButton2.PerformClick())
            frm.Show()
            Pump(Function() shown() IsNot Nothing)
            Assert.AreEqual(600, ErrorTimerTop)
            File.Delete(strGhost)
            Dim strJob As String = Shop.Drop("Kitchen.K002.txt", "after a minute")
            ' For 1.5 seconds the new Kitchen job must stay unprinted while ErrorTimerCount counts
            ' up, and the range 5 to 30 allows for timing slack.
            Pump(Function() False, 1500)
            Assert.IsTrue(File.Exists(strJob))
            Assert.That(ErrorTimerCount, [Is].InRange(5, 30))
            ' At 599, one below ErrorTimerTop, the next tick lets the poll loop scan again and
            ' print the job.
            ErrorTimerCount = 599
            Pump(Function() Not File.Exists(strJob))
            StringAssert.StartsWith("after a minute", Shop.DeviceText("Kitchen"))
        End Using
    End Sub

    ''' <summary>
    ''' Pump handles window messages so that frmMain's timer fires on this thread; it stops when
    ''' bDone is true or the time runs out, and it does not fail by itself on timeout.
    ''' </summary>
    Private Sub Pump(ByVal bDone As Func(Of Boolean), Optional ByVal iMilliseconds As Integer = 10000)
        Dim dtEnd As Date = Now.AddMilliseconds(iMilliseconds)
        Do Until bDone() OrElse Now > dtEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub
End Class
