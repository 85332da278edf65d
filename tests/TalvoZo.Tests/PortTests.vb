''' <summary>
''' DOS mode (DriverType 212) through ports and Windows printers, and barcode labels.
''' FormatMaster (Shop.Reset): 1 COM1, 2 LPT1, 3 PNT1, 4 PNT2, 5 Default, 6 PNT7 (no such printer).
''' </summary>
<TestFixture()>
Public Class PortTests
    <SetUp()>
    Public Sub SetUp()
        Shop.Reset()
        Shop.NewDeviceFile("COM1")
    End Sub

    <Test()>
    Public Sub ComJobGoesThroughCmdToThePort()
        Shop.AddDevice(1, "Counter", 212, iDevicePort:=1)
        Dim strJob As String = Shop.Drop("Counter.K001.txt", "to the serial port" & vbCrLf)
        KOTPrintFromFile()
        Shop.WaitUntil(Function() Shop.DeviceText("COM1") <> "" And Directory.GetFiles(Shop.SpoolFolder()).Length = 0)
        Assert.AreEqual("to the serial port" & vbCrLf, Shop.DeviceText("COM1"))
        Assert.IsEmpty(Directory.GetFiles(Shop.SpoolFolder()))
    End Sub

    <Test()>
    Public Sub PntAndDefaultJobsGoRawToTheirPrinters()
        Shop.AddDevice(1, "Counter", 212, iDevicePort:=3)
        Shop.AddDevice(2, "Office", 212, iDevicePort:=5)
        Dim iPnt1 As Integer = Shop.QueueFiles("PNT1").Length
        Dim iDefault As Integer = Shop.QueueFiles("Default").Length
        Shop.Drop("Counter.K001.txt", "raw to PNT1" & ChrW(27) & "|fP")
        Shop.Drop("Office.R002.txt", "raw to the default printer")
        KOTPrintFromFile()
        Assert.AreEqual("raw to PNT1" & ChrW(27) & "|fP", Shop.WaitForQueue("PNT1", iPnt1))
        Assert.AreEqual("raw to the default printer", Shop.WaitForQueue("Default", iDefault))
        Assert.IsEmpty(Directory.GetFiles(Shop.SpoolFolder()))
    End Sub

    ''' <summary>
    ''' PrintFormat 392 pages the text through a GDI PrintDocument; Mono sends the queue PostScript,
    ''' which Ghostscript turns back into text.
    ''' </summary>
    <Test()>
    Public Sub PrintFormat392PrintsThroughPrintDocument()
        Shop.AddDevice(1, "Counter", 212, iDevicePort:=4, iPrintFormat:=392)
        Dim iBefore As Integer = Shop.QueueFiles("PNT2").Length
        Shop.Drop("Counter.R001.txt", "Balance due 42")
        KOTPrintFromFile()
        Assert.AreNotEqual("", Shop.WaitForQueue("PNT2", iBefore))
        Dim PI As New ProcessStartInfo("gs", "-q -dNOPAUSE -dBATCH -sDEVICE=txtwrite -sOutputFile=- """ & Shop.QueueFiles("PNT2").Last() & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim strText As String = Process.Start(PI).StandardOutput.ReadToEnd()
        StringAssert.Contains("Balance due 42", strText)
        Assert.IsEmpty(Directory.GetFiles(Shop.SpoolFolder()))
    End Sub

    ''' <summary>
    ''' A job that reaches no printer stays under its .txt name for the next scan, and the dialog
    ''' shows: on PNT7, on a device without a port row, on a default printer that refuses jobs, and a
    ''' barcode label on PNT7.
    ''' </summary>
    <Test()>
    Public Sub MissingPrinterPutsTheJobBack()
        Shop.AddDevice(1, "Counter", 212, iDevicePort:=6)
        Shop.AddDevice(2, "NoPort", 212, iDevicePort:=9)
        Shop.AddDevice(3, "Office", 212, iDevicePort:=5)
        Shop.AddStation(1, "Till1", DBNull.Value, 9)
        Shop.AddBarcodePrinter(9, "Zebra", 6, 1)
        SetBarcodeDetails("Till1")
        Dim lLog As Long = Shop.LogLength()
        For Each strName As String In {"Counter.K001.txt", "NoPort.K002.txt", "Office.K003.txt", "Zebra.b004.txt"}
            Dim strJob As String = Shop.Drop(strName, "nowhere")
            Dim shown As Func(Of String) = Shop.OnDialog(Sub(frm) frm.cmdButton1.PerformClick())
            Process.Start("cupsreject", "Default").WaitForExit()
            If strName.StartsWith("Zebra") Then BarcodePrintFromFile() Else KOTPrintFromFile()
            Process.Start("cupsaccept", "Default").WaitForExit()
            StringAssert.StartsWith("Unable to Print with " & strName.Split("."c)(0), shown(), strName)
            Assert.AreEqual({strName}, Directory.GetFiles(Shop.SpoolFolder()).Select(AddressOf Path.GetFileName), strName)
            File.Delete(strJob)
        Next
        Dim strLog As String = Shop.LogSince(lLog)
        StringAssert.Contains(Global.TalvoZo.My.Resources.TalvoZo.UnableToPrint & " PNT7", strLog)
        StringAssert.Contains(Global.TalvoZo.My.Resources.TalvoZo.PrinterPortProblem, strLog)
    End Sub

    <Test()>
    Public Sub BarcodeLabelPrintsOnlyOnTheBarcodeStation()
        Shop.AddStation(1, "Till1", DBNull.Value, 9)
        Shop.AddStation(2, "Till2", DBNull.Value, 8)
        Shop.AddBarcodePrinter(9, "Zebra", 1, 1)
        Shop.AddBarcodePrinter(8, "Label", 1, 2)
        SetBarcodeDetails("Till1")
        Dim strLabel As String = Shop.Drop("Zebra.b001.txt", "^XA label ^XZ")
        BarcodePrintFromFile()
        Shop.WaitUntil(Function() Not File.Exists(strLabel) And Shop.DeviceText("COM1") <> "")
        Assert.AreEqual("^XA label ^XZ", Shop.DeviceText("COM1"))
        Assert.IsFalse(File.Exists(strLabel))
        ' Till2's printer belongs to Till2, so this station (Till1) leaves its labels.
        SetBarcodeDetails("Till2")
        strLabel = Shop.Drop("Label.b002.txt", "^XA other ^XZ", "Till2")
        Dim lLog As Long = Shop.LogLength()
        BarcodePrintFromFile()
        Assert.IsTrue(File.Exists(strLabel))
        StringAssert.Contains(Global.TalvoZo.My.Resources.TalvoZo.NoBarcodePrint, Shop.LogSince(lLog))
    End Sub
End Class
