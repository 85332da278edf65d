''' <summary>
''' Jobs of DriverType 737 printed as HTML pages through the shell's "printto".
''' </summary>
<TestFixture()>
Public Class HtmlTests
    Private ReadOnly ESC As String = ChrW(27)

    <SetUp()>
    Public Sub SetUp()
        Shop.Reset()
    End Sub

    <Test()>
    Public Sub JobReachesThePrinterAsHtml()
        ' DriverType 737 makes the device print its jobs as HTML pages instead of sending them to
        ' a POS for .NET device.
        Shop.AddDevice(1, "Html1", 737)
        ' The queue's file count is taken first so that WaitForQueue returns only the page this
        ' job adds.
        Dim iBefore As Integer = Shop.QueueFiles("Html1").Length
        ' The R001 name makes this a bill job, and each OPOS escape sets the style of its line:
        ' ESC|cA centre, ESC|bC bold, ESC|rA right, ESC|2C double width.
        Dim strJob As String = Shop.Drop("Html1.R001.txt", ESC & "|cA" & ESC & "|bCTom & Jerry  Cafe" & vbCrLf & ESC & "|rA" & ESC & "|2CTotal 9" & vbCrLf & "plain" & ESC & "|fP")
        KOTPrintFromFile()
        Dim strPage As String = Shop.WaitForQueue("Html1", iBefore)
        ' Each space becomes &nbsp; and & becomes &amp;, so the double space before Cafe stays as
        ' two &nbsp;.
        StringAssert.Contains("<div class=""text-center text-bold"">Tom&nbsp;&amp;&nbsp;Jerry&nbsp;&nbsp;Cafe</div>", strPage)
        StringAssert.Contains("<div class=""text-right text-double-width"">Total&nbsp;9</div>", strPage)
        StringAssert.Contains("<div class=""text-left text-normal"">plain</div>", strPage)
        ' An empty spool folder shows that the job file is removed after printing.
        Assert.IsEmpty(Directory.GetFiles(Shop.SpoolFolder()))
    End Sub

    <Test()>
    Public Sub EscNGoesBackToNormalAndOtherEscapesAreDropped()
        ' ESC|N takes the line back to left and normal, ESC|100fP and ESC|1B leave no text, and
        ' the line feed starts a second div.
        Dim strPage As String = Opos2Html.Convert(ESC & "|cA" & ESC & "|bCa" & ESC & "|Nb" & ESC & "|100fP" & ESC & "|1B" & vbLf & "<x>")
        StringAssert.Contains("<div class=""text-left text-normal"">ab</div>", strPage)
        StringAssert.Contains("<div class=""text-left text-normal"">&lt;x&gt;</div>", strPage)
    End Sub

    <Test()>
    Public Sub MissingPrinterKeepsTheJobAndLogs()
        Shop.AddDevice(1, "Nowhere", 737)
        Dim strJob As String = Shop.Drop("Nowhere.K001.txt", "lost")
        ' The log length is taken before printing, so LogSince returns only the lines this job
        ' writes.
        Dim lLog As Long = Shop.LogLength()
        ' The handler clicks the first button, so the error dialog closes at once, and shown()
        ' gives back the message it displayed.
        Dim shown As Func(Of String) = Shop.OnDialog(Sub(frm) frm.cmdButton1.PerformClick())
        KOTPrintFromFile()
        StringAssert.StartsWith("Unable to Print with Nowhere", shown())
        Dim strLog As String = Shop.LogSince(lLog)
        StringAssert.Contains(Global.TalvoZo.My.Resources.TalvoZo.UnableToPrint & " Nowhere", strLog)
        StringAssert.Contains(Global.TalvoZo.My.Resources.TalvoZo.PrinterPortProblem, strLog)
        Assert.IsTrue(File.Exists(strJob))
    End Sub
End Class
