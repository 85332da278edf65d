Imports Microsoft.PointOfService
Imports System.IO
Imports System.Data
Imports Microsoft.VisualBasic.FileIO

Module MdlPrint1
#Region "Start Of Intialised Variables"
    ''' <summary>
    ''' Replaced on every OPOS job in KOTPrintFromFile, together with device and CashDevice, so
    ''' after a scan these hold whatever the last OPOS job looked up.
    ''' </summary>
    Public POSEx As PosExplorer
    Public Printer As PosPrinter = Nothing
    Public AutoCounter As Integer = 5
    Public device As DeviceInfo = Nothing
    Public CashDevice As DeviceInfo = Nothing

    ''' <summary>
    ''' Column count of the printer, loaded from PNoOfCols by SetDeviceVariable.
    ''' </summary>
    Private iCol As Integer = 0
    Private strQuery As String = ""

    Private ds As DataSet = Nothing
    Private ds1 As DataSet = Nothing
    Private ds2 As DataSet = Nothing

    Private lngLayoutID As Long
    Private lngTableLayoutID As Long
    Private strTemp As String = ""
    Private strWhere As String = ""

    Private iTime As Integer = 0

    Private iMatrixDetail As Integer = 0       'deciding Matrix print if 1 then print matrix and if 0 then printing with short codes
    Private iSalesPersonDetail As Integer = 0  'to decide sales person detail is to be displayed or not
    Private iPrintShortDetail As Integer = 0   'decides that after item name short code is to printed
    Private bDescriptionOneLine As Integer = 0 'deciding weather description should be printed in one line or multiple lines
    Private iItemRemarks As Integer = 0        'deciding weather item remarks printing or not
    Private iAmtInWords As Integer = 0
    Private iTenderAndReturn As Integer = 0     'deciding the printing of tender and retuned amount
    Private iNetSavingBill As Integer = 0       'deciding the printing of Net and savings on bill
    Private iTaxAnalysis As Integer = 0
    Private iGatePass As Integer = 0            'printing of gate pass form
    Private iDeliveryDetail As Integer = 0      'printing of delivery details
    Private iCustomerName As Integer = 0    'printing of customer name
    Private iCustomerCardNo As Integer = 0      'printing of customer card
    Private iCustomerAddr As Integer = 0        'printing of customer address
    Private iCustomerEarnedPoint As Integer = 0     'printing of earned point
    Private iCustomerTotalPoints As Integer = 0     'printing of total points
    Private iMemoInBarCode As Integer = 0
    Private iPrintTableNo As Integer = 0
    Private iPrintKOTNumber As Integer = 0
    Private iPrintNoOfCustomer As Integer = 0
    Private iPrintKOTDateTime As Integer = 0
    Private iPrintCouponOption As Integer = 0
    Private iPrintSeparator As Integer = 0
    Private iPrintSeparatorOnGrouping As Integer = 0
    ''' <summary>
    ''' Reloaded by SetDeviceVariable for each new printer name; when True, KOTPrintFromFile sends a
    ''' cut sequence after the job text on the OPOS route.
    ''' </summary>
    Private bCutPaper As Boolean = False
    ''' <summary>
    ''' Reloaded from OpenDrawer by SetDeviceVariable. KOTPrintFromFile compares it with 653 and 654
    ''' to open the drawer before or after the print, and any other value leaves the drawer closed.
    ''' </summary>
    Private iOpenDrawer As Integer = 58
    Private iPrintLogo As Integer = 0
    Private iPrintExcnageTotal As Integer = 0

    Private iItemCodeType As Integer = 0
    Private iSubTotal As Integer = 0            'To Decide the Printing of Sub Total on Bill
    Private iMOPDetail As Integer = 0           'printing of MOP Detail
    Private iDecimalQty As Integer = 0          'printing of decimal in quantity
    Private iDecimalKOTQty As Integer = 0
    Private iDecimalCouponQty As Integer = 0
    Private iKOTUnit As Integer = 0
    Private iCouponUnit As Integer = 0
    Private iSortItem As Integer = 0
    Private iItemizedTax As Integer = 0
    Private iItemizedDisc As Integer = 0        'deciding that discount are printed item wise or not
    Private iItemCode As Integer = 0            'printing of item code
    Private iGroupingOn As Integer = 0          'To decide the printing of grouping
    Private iCounterDetail As Integer = 0      'printing of counter option
    Private iNoOfCopies As Integer = 0
    Private iNoOfLinesAfterPrint As Integer = 0
    Private iDisplayMode As String = ""            'defines lite mode of display device
    Private iBlinkRate As Integer = 0           'defines blink(Flash) time of lites
    Private iTotalNoOfLines As Integer = 0      'defines no of lines
    Private iTotalNoOfCharacter As Integer = 0  'defines no of characters per line
    Private iNoOfDecimalInRate As Integer = 0   'defines no of decimal places in display device

    Private iPrintGrouping As Integer = 0         'print grouping on the coupon
    Private iPrintCouponTable As Integer = 0      ' TO print the table in coupons
    Private iPrintCouponDate As Integer = 0       'To print the Date on coupon
    Private strHTMLCSSSTyle As String = ""
    ''' <summary>
    ''' Same default as PrintDriverType in KOTPrintFromFile, so with no database row both select the
    ''' OPOS route. SetDeviceVariable overwrites it from DriverType.
    ''' </summary>
    Private iDriverType As Integer = 211
    Private strLogoFile As Integer = 0
    Private strHeaderBold As String = ""
    Private strHeaderNormal As String = ""
    Private strDocumentTitle As String = ""
    Private strFooterBold As String = ""
    Private strFooterNormal As String = ""
    Private strCouponHeader As String = ""
    Private Const strFillCharacter As String = " "
    Private Const strLineCharacter As String = "-"
    Private Const strColCharacter As String = " "
    Private iAmountColumn As Integer = 0
    Private iPriceColumn As Integer = 0
    Private iQtyColumn As Integer = 0
    Private iProductNameColumn As Integer = 0
    Private iSrlNumberColumn As Integer = 0
    Private iTaxColumn As Integer = 0
    Private iDiscColumn As Integer = 0
    Private iItemCodeColumn As Integer = 0
    Private iUnitNameColumn As Integer = 0
    Private iSrlNumberColumnT As Integer = 0
    Private iQtyColumnT As Integer = 0
    Private iPriceColumnT As Integer = 0
    Private iAmountColumnT As Integer = 0
    Private iSValue As Integer = 0
    Private iPrintKOT As Integer = 0
    Private iPrintMemoIDOnKOT As Integer = 0
    Private iPrintHeaderFrom As Integer = 0 'if 1 then print header from company master and if 0 then from poleposheader
    Private iBillPrinterID As Integer = 0   'to check bill print with header and printer as defined in station master
    Private iDeviceType As Integer = 0
    Private iDevicePort As Integer = 0
    Private repstr As String = ""
    Private strDevice As String = ""
    ''' <summary>
    ''' The last OPOSName found by SetDeviceVariable; a failed lookup leaves the earlier name in
    ''' place.
    ''' </summary>
    Private strTempPrinterName As String = ""
    ''' <summary>
    ''' Device name passed to PosExplorer.GetDevice for the cash drawer; a lookup that finds no row
    ''' keeps the earlier name.
    ''' </summary>
    Private strTempCashDrawerName As String = ""
    Private strKOTQuery As String = ""
    ''' <summary>
    ''' Read from the global hash table once, when the module is first used, so the key must be
    ''' filled before any member of this module runs.
    ''' </summary>
    Private strSQLMachineName As String = GLOBAL_HashTable(HTKey.ServerMachineName)
    Private frmPrev As New System.Windows.Forms.Form
    Private WithEvents frmDesign As New System.Windows.Forms.Form
    ''' <summary>
    ''' Escape character that opens the cut sequence sent to OPOS printers.
    ''' </summary>
    Private ESC = Chr(27)
#End Region
    ''' <summary>
    ''' Paired opening and closing markers; each Start constant has a matching End constant that
    ''' differs from it only by the slash.
    ''' </summary>
    Public Const Const_StartCommand As String = "<NP>"
    Public Const Const_EndCommand As String = "</NP>"
    Public Const Const_StartFontName As String = "<FONTNAME>"
    Public Const Const_EndFontName As String = "</FONTNAME>"
    Public Const Const_StartFontSize As String = "<FONTSIZE>"
    Public Const Const_EndFontSize As String = "</FONTSIZE>"
    Public Const Const_StartFontBold As String = "<FONTBOLD>"
    Public Const Const_EndFontBold As String = "</FONTBOLD>"
    Public Const Const_StartFontItalic As String = "<FONTITALIC>"
    Public Const Const_EndFontItalic As String = "</FONTITALIC>"
    Public Const Const_StartFontUnderLine As String = "<FONTUNDERLINE>"
    Public Const Const_EndFontUnderLine As String = "</FONTUNDERLINE>"
    Public Const Const_StartAlignment As String = "<ALIGNMENT>"
    Public Const Const_EndAlignment As String = "</ALIGNMENT>"
    Public Const Const_StartFontSetting As String = "<FONTSETTING>"
    Public Const Const_EndFontSetting As String = "</FONTSETTING>"
    ''' <summary>
    ''' Loads the settings of one OPOS device, found by its OPOSName, into the module fields that
    ''' KOTPrintFromFile reads next (driver type, paper cut and drawer timing), and stores
    ''' PrintFormat in the hash table for DOSPrinting.
    ''' </summary>
    Public Sub SetDeviceVariable(ByVal printer As String)
        Dim ds As DataSet
        Dim strquery As String = ""
        Try
            ' Single quotes are doubled after ReplaceFixedCharacters, so a name that contains one
            ' still forms a valid SQL string literal.
            strquery = "SELECT * FROM OPOSMaster WHERE OPOSName = '" & Replace(ReplaceFixedCharacters(printer, False, 0), "'", "''") & "'"
            ds = clsDataAccess.ExecuteDataSet(GLOBAL_HashTable(HTKey.ConnectionString).ToString, strquery, 600, False, False)
            ' Only the first matching row is used. When there is no row, or the query throws, the
            ' fields keep their previous values and the only trace is the log entry, so the caller
            ' carries on with the settings of the last device it found.
            If ds.Tables(0).Rows.Count > 0 Then
                strTempPrinterName = ds.Tables(0).Rows(0)("OPOSName")
                iCol = CInt(ds.Tables(0).Rows(0)("PNoOfCols"))
                bCutPaper = CBool(ds.Tables(0).Rows(0)("PCutPaperAfterPrint")) 'cutting paper after printing
                iOpenDrawer = CInt(ds.Tables(0).Rows(0)("OpenDrawer"))       'opening drawer for cash and pre-billing

                iPrintLogo = (ds.Tables(0).Rows(0)("PrintLogo")) 'printing logo for thermal and dot matrix
                iNoOfCopies = CInt(ds.Tables(0).Rows(0)("NumberOfCopy"))
                iNoOfLinesAfterPrint = CInt(ds.Tables(0).Rows(0)("PNoOfLinesAfterPrint")) 'no of lines to be printed after print

                iDisplayMode = CStr(ds.Tables(0).Rows(0)("LDDisplayMode"))
                iBlinkRate = CInt(ds.Tables(0).Rows(0)("LDBlinkRate"))
                iTotalNoOfLines = CInt(ds.Tables(0).Rows(0)("LDNoOfLine"))
                iTotalNoOfCharacter = CInt(ds.Tables(0).Rows(0)("LDNoOfCharacter"))
                ' The column may be absent, so the style is read only when the table carries it,
                ' and the field otherwise keeps its earlier value.
                If ds.Tables(0).Columns.Contains("HTMLCSSSTyle") Then
                    strHTMLCSSSTyle = CStr(ds.Tables(0).Rows(0)("HTMLCSSSTyle"))
                End If
                iDriverType = CInt(ds.Tables(0).Rows(0)("DriverType"))
                ' DOSPrinting reads this key, not a module field, to decide whether a PNT or
                ' Default job is drawn through a PrintDocument.
                HashTableAddOrUpdate(HTKey.PrintFormat, ds.Tables(0).Rows(0)("PrintFormat"))
                Exit Sub
            End If
            logger.Log(My.Resources.TalvoZo.NoDevicefound + " '" + printer + "'" + vbNewLine + My.Resources.TalvoZo.PleaseCheckDeviceName, LogType.Message)
        Catch ex As Exception
            logger.Log(My.Resources.TalvoZo.NoDevicefound + " '" + printer + "'" + vbNewLine + My.Resources.TalvoZo.PleaseCheckDeviceName, LogType.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Finds the OPOS name of the cash drawer assigned to a station, by joining the station's
    ''' CashDrawer id to OPOSMaster, and leaves it in strTempCashDrawerName for KOTPrintFromFile.
    ''' </summary>
    Public Sub SetDeviceVariableForCashDrawer(ByVal Station As String)
        Dim ds As DataSet
        Dim strquery As String = ""
        Try
            strquery = "Select OPOSName from OPOSMASTER O inner join STATIONMASTER S on S.CashDrawer=O.OPOSId Where S.StationName='" & Replace(ReplaceFixedCharacters(Station, False, 0), "'", "''") & "'"
            ds = clsDataAccess.ExecuteDataSet(GLOBAL_HashTable(HTKey.ConnectionString).ToString, strquery, 600, False, False)
            ' When no row matches, the earlier drawer name stays, so GetDevice later looks for
            ' that name or for the initial empty string.
            If ds.Tables(0).Rows.Count > 0 Then
                strTempCashDrawerName = ds.Tables(0).Rows(0)("OPOSName")
                Exit Sub
            End If
            logger.Log(My.Resources.TalvoZo.NoDevicefound + " '" + Station + "'" + vbNewLine + My.Resources.TalvoZo.PleaseCheckDeviceName, LogType.Message)
        Catch ex As Exception
            logger.Log(My.Resources.TalvoZo.NoDevicefound + " '" + Station + "'" + vbNewLine + My.Resources.TalvoZo.PleaseCheckDeviceName, LogType.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the barcode printer assigned to a station into four hash-table keys that
    ''' BarcodePrintFromFile and DOSBarcodePrinting read. Printers flagged isFixed = 1 are excluded
    ''' by the join condition.
    ''' </summary>
    Public Sub SetBarcodeDetails(ByVal Station As String)
        Dim ds As DataSet
        Dim strquery As String = ""
        Try
            strquery = "Select BP.BCPrinterName,BP.PortID,FM.FormatType,S.StationName From BarcodePrinterMaster BP inner join FormatMaster FM on Bp.PortID=FM.FormatID inner join StationMaster S on BP.StationID=S.StationID and BP.isFixed<>1 and BP.BCPrinterID=(Select BCPrinterID from StationMaster where StationName='" & Replace(ReplaceFixedCharacters(Station, False, 0), "'", "''") & "')"
            ds = clsDataAccess.ExecuteDataSet(GLOBAL_HashTable(HTKey.ConnectionString).ToString, strquery, 600, False, False)
            ' Only the first row is used. FormatType becomes BarcodePortName, and
            ' DOSBarcodePrinting looks inside it for COM, LPT, PNT or Default.
            If ds.Tables(0).Rows.Count > 0 Then
                HashTableAddOrUpdate(HTKey.BarcodePort, ds.Tables(0).Rows(0)("PortID"))
                HashTableAddOrUpdate(HTKey.BarcodePortName, ds.Tables(0).Rows(0)("FormatType"))
                HashTableAddOrUpdate(HTKey.BarcodePrinterName, ds.Tables(0).Rows(0)("BCPrinterName"))
                HashTableAddOrUpdate(HTKey.BarcodeStationName, ds.Tables(0).Rows(0)("StationName"))
            Else
                ' With no row the keys are reset to port "0" and empty names. The empty station
                ' name then fails the station check in BarcodePrintFromFile, and nothing is
                ' printed.
                HashTableAddOrUpdate(HTKey.BarcodePort, "0")
                HashTableAddOrUpdate(HTKey.BarcodePortName, "")
                HashTableAddOrUpdate(HTKey.BarcodePrinterName, "")
                HashTableAddOrUpdate(HTKey.BarcodeStationName, "")
            End If
        Catch ex As Exception
            ' A database without the barcode table is treated like a station without a barcode
            ' printer. Any other error is only logged and leaves the keys as they were.
            If ex.Message.Contains("Invalid object name 'BarcodePrinterMaster") Then
                HashTableAddOrUpdate(HTKey.BarcodePort, "0")
                HashTableAddOrUpdate(HTKey.BarcodePortName, "")
                HashTableAddOrUpdate(HTKey.BarcodePrinterName, "")
                HashTableAddOrUpdate(HTKey.BarcodeStationName, "")
            Else
                logger.Log(My.Resources.TalvoZo.NoBarcodePrinter + " '" + Station + "'" + vbNewLine + My.Resources.TalvoZo.PleaseCheckDeviceName, LogType.Message)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Prints the barcode jobs waiting in the folder of the configured barcode station, in the
    ''' order set by clsCompareFileInfo. It stops at the first job that cannot be read or printed,
    ''' so later files stay in the folder for the next run.
    ''' </summary>
    Public Sub BarcodePrintFromFile()
        Dim barcodesetfile As String = ""
        Dim objDir As System.IO.DirectoryInfo
        Dim printstring As String = ""
        Dim objFile As System.IO.FileInfo
        Dim impdata As String = ""
        Dim dirs() As System.IO.FileInfo = Nothing
        Dim i, counter As Integer
        Dim FileDir As String
        Dim PrintDocument As String = ""
        Dim PrintFile As String = ""
        Dim Timeout As Integer = 0
        FileDir = GLOBAL_HashTable(HTKey.ServerLocation)
        ' The folder is the server location, then the fixed "FR6" prefix, then the station name,
        ' so the server location is expected to end with a path separator.
        barcodesetfile = FileDir + "FR6" + GLOBAL_HashTable(HTKey.BarcodeStationName).ToString
        'Check if able to access the server System/Folder
        If GLOBAL_HashTable(HTKey.IsServer) = False Then
            Try
                If Not My.Computer.Network.Ping(GLOBAL_HashTable(HTKey.ServerMachineName), 100) Then
                    ErrorTimerTop = 0
                    Exit Sub
                End If
            Catch ex As Exception

                ErrorTimerTop = 0
                Exit Sub
            End Try
        End If
        'Check if able to access the  Server System Folder

        'Check Directory exist or not. If exist then start read all the given file
        If My.Computer.FileSystem.DirectoryExists(barcodesetfile) Then
            objDir = New IO.DirectoryInfo(barcodesetfile)
            Try
                ' A listing error is logged and leaves dirs as Nothing, which ends the run just
                ' below.
                dirs = objDir.GetFiles("*.txt")
            Catch ex As Exception
                ErrorTimerTop = 0
                logger.Log(My.Resources.TalvoZo.BarcodePrintingError, LogType.Message)
            End Try
            If dirs Is Nothing Then
                Exit Sub
            End If
            ' Sorting puts the jobs into a fixed print order; the comparison itself is defined by
            ' clsCompareFileInfo.
            Array.Sort(dirs, New clsCompareFileInfo())
            For i = 0 To dirs.Count - 1
                printstring = dirs(i).ToString
                objFile = My.Computer.FileSystem.GetFileInfo(printstring)
                Try
                    ' The text is read only to make sure the file can be opened. A read failure
                    ' logs the likely cause (access rights or a deleted file), shows the message
                    ' box and ends the run.
                    impdata = My.Computer.FileSystem.ReadAllText(dirs(i).FullName)
                Catch ex As Exception
                    If InStr(ex.Message, "Access to the path") > 0 Then
                        logger.Log(My.Resources.TalvoZo.PrintingError + " : " + My.Resources.TalvoZo.FileAccessrights, LogType.Message)
                    ElseIf InStr(ex.Message, "Could not find file") > 0 Then
                        logger.Log(My.Resources.TalvoZo.PrintingError + " : " + My.Resources.TalvoZo.FileDeleted, LogType.Message)
                    Else
                        logger.Log(My.Resources.TalvoZo.PrintingError + " : " + ex.Message, LogType.Message)
                    End If
                    Try
                        Dim msgPrint As New frmMessageBox
                        msgPrint.OpenType = 1
                        ' The message box receives the device name and the number of files
                        ' waiting, each followed by "~".
                        msgPrint.Tag = PrintDocument & "~" & dirs.Count & "~"
                        msgPrint.ShowDialog()
                    Catch ex1 As Exception
                    End Try
                    Exit Sub
                End Try
                ' A file named "LBL.b.txt" gives device "LBL" and kind "b". Every match of "*.txt"
                ' contains a dot, so both parts are always set for the current file.
                If InStr(objFile.Name, ".") > 0 Then
                    PrintDocument = objFile.Name.Split(".")(0)
                    PrintFile = Left(objFile.Name.Split(".")(1), 1)
                End If
                ' Only jobs whose second name part starts with b or B are printed here. Other
                ' files are left in the folder for other routines.
                If PrintFile.ToLower = "b" Then
                    ' Barcode jobs are printed only on the machine named as the barcode station
                    ' (compared case-insensitively); on any other machine the run stops with a log
                    ' entry.
                    If GLOBAL_HashTable(HTKey.BarcodeStationName).ToString.ToLower <> GLOBAL_HashTable(HTKey.SystemName).ToString.ToLower Then
                        logger.Log(My.Resources.TalvoZo.NoBarcodePrint, LogType.Message)
                        ErrorTimerTop = 0
                        Exit Sub
                    End If
                    ' The timeout grows with the file size: a 1000-byte job gives CInt(1000 / 500
                    ' * 1200) = 2400 ms. An empty file keeps the timeout of the previous job, or 0
                    ' for the first one.
                    counter = CInt(dirs(i).Length)
                    If counter > 0 Then
                        Timeout = CInt(counter / 500 * 1200)
                    End If
                    ' On success the file is already gone, deleted by the port route or by
                    ' DOSBarcodePrinting. On failure the run stops and the remaining jobs wait.
                    If DOSBarcodePrinting(PrintDocument, dirs(i).FullName, dirs(i).Name, Timeout) = True Then
                        ErrorTimerTop = 0
                    Else
                        logger.Log(My.Resources.TalvoZo.PrintingError + " : " + My.Resources.TalvoZo.PrinterPortProblem, LogType.Message)
                        Try
                            Dim msgPrint As New frmMessageBox
                            msgPrint.OpenType = 1
                            msgPrint.Tag = PrintDocument & "~" & dirs.Count & "~"
                            msgPrint.ShowDialog()
                        Catch ex1 As Exception
                        End Try
                        Exit Sub
                    End If
                End If
            Next
        End If
        ' Reached when the folder is missing or every file has been handled.
        ErrorTimerTop = 0
    End Sub
    ''' <summary>
    ''' Prints every non-barcode job in this machine's spool folder. For each file it may wait on a
    ''' companion date file, loads the device settings when the device name changes, and then sends
    ''' the text through the DOS, HTML or OPOS route chosen by the driver type. On the OPOS route it
    ''' can open the cash drawer before or after printing and keeps one printer claimed across
    ''' consecutive jobs for the same device.
    ''' </summary>
    Public Sub KOTPrintFromFile()
        Dim objDir As DirectoryInfo
        Dim FilePath As String = ""
        Dim PrintData As String = ""
        Dim objFile As FileInfo
        Dim dirs() As FileInfo = Nothing
        Dim i, counter As Integer
        Dim PrinterJob As String = ""
        Dim FileDir As String = ""
        Dim PrintDocument As String = ""
        Dim PrinterName As String = ""
        Dim PrinterPastName As String = ""
        Dim Timeout As Integer = 0
        ' Registry key of POS for .NET; its Configuration value is read below to check that the
        ' library is installed before any OPOS job.
        Dim OPOSRegKey As String = PosExplorer.PosRegistryKey
        ' Updated only when SetDeviceVariable runs for a new device name, so jobs that follow for
        ' the same device reuse it.
        Dim PrintDriverType As Integer = 211
        Dim PrintFormat As String = ""
        ' Loads the drawer name once per scan; every job in the scan uses the same drawer.
        SetDeviceVariableForCashDrawer(GLOBAL_HashTable(HTKey.SystemName).ToString)
        Dim objCashDrawer As CashDrawer = Nothing
        ' This local hides the module-level Printer, so the claimed device lives only for this
        ' scan and is released at its end.
        Dim Printer As PosPrinter = Nothing
        counter = 0
        FileDir = GLOBAL_HashTable(HTKey.ServerLocation)
        ' The folder is named after this machine (SystemName), unlike the barcode folder, which is
        ' named after the barcode station.
        FilePath = FileDir + "FR6" + GLOBAL_HashTable(HTKey.SystemName).ToString

        'Check if able to access the server System/Folder
        If GLOBAL_HashTable(HTKey.IsServer) = False Then
            Try
                If Not My.Computer.Network.Ping(GLOBAL_HashTable(HTKey.ServerMachineName), 100) Then
                    ErrorTimerTop = 0
                    Exit Sub
                End If
            Catch ex As Exception

                ErrorTimerTop = 0
                Exit Sub
            End Try
        End If
        'Check if able to access the  Server System Folder

        'Check Directory exist or not. If exist then start read all the given file
        If My.Computer.FileSystem.DirectoryExists(FilePath) Then
            objDir = New IO.DirectoryInfo(FilePath)
            Try
                dirs = objDir.GetFiles("*.txt")
            Catch ex As Exception
                ErrorTimerTop = 0
                logger.Log(My.Resources.TalvoZo.PrintingError + " : " + My.Resources.TalvoZo.checkFileSharing, LogType.Message)
            End Try
            If dirs Is Nothing Then
                ErrorTimerTop = 0
                Exit Sub
            End If
            Array.Sort(dirs, New clsCompareFileInfo())

            If dirs.Count > 0 Then

                ' Only PosControlException is caught here. Any other exception reaches the caller
                ' once the Finally block has released the printer.
                Try
                    For i = 0 To dirs.Count - 1
                        PrinterJob = dirs(i).FullName
                        ' The companion file has the same path with the last three characters
                        ' replaced: "K.R.txt" pairs with "K.R.dxt". If it holds a time later than
                        ' now (as parsed by CultureDate), the job is skipped for this scan;
                        ' otherwise the companion is deleted and the job prints.
                        Dim finfojob = New FileInfo(PrinterJob.Substring(0, PrinterJob.Length - 3) + "dxt")
                        If My.Computer.FileSystem.FileExists(finfojob.FullName) Then
                            Dim strDateTime As String = ""
                            strDateTime = My.Computer.FileSystem.ReadAllText(finfojob.FullName)
                            If CultureDate(strDateTime) > Now Then
                                Continue For
                            End If
                            My.Computer.FileSystem.DeleteFile(finfojob.FullName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                        End If
                        objFile = My.Computer.FileSystem.GetFileInfo(PrinterJob)
                        If InStr(objFile.Name, ".") > 0 Then
                            PrintDocument = objFile.Name.Split(".")(0)
                            ' For "K.Pre.txt" the first three characters give "Pre" and are kept.
                            ' For "K.R.txt" they give "R", which is not "pre", so the first
                            ' character is taken instead: "R".
                            PrintFormat = Left(objFile.Name.Split(".")(1), 3)
                            If PrintFormat.ToLower <> "pre" Then
                                PrintFormat = Left(objFile.Name.Split(".")(1), 1)
                            End If
                            ' Barcode jobs are left in the folder for BarcodePrintFromFile.
                            If PrintFormat.ToLower = "b" Then
                                Continue For
                            End If
                            ' Settings are loaded only when the device name changes. If the lookup
                            ' fails, PrintDriverType takes the driver type of the previous device,
                            ' or the default of 211.
                            If PrintDocument <> PrinterName Then
                                SetDeviceVariable(PrintDocument)
                                PrintDriverType = iDriverType
                                PrinterName = PrintDocument
                            End If
                        End If
                        Try
                            ' Read as UTF-8, because the text goes straight to the device on the
                            ' OPOS route.
                            PrintData = My.Computer.FileSystem.ReadAllText(dirs(i).FullName, System.Text.Encoding.UTF8)
                        Catch ex As Exception
                            ' Each read failure ends the scan. Sharing and missing-file errors are
                            ' only logged and reset the error timers; any other error also shows
                            ' the message box.
                            If ex.Message.ToLower.Contains("process cannot access") Then
                                logger.Log(My.Resources.TalvoZo.PrintingError + " : " + My.Resources.TalvoZo.FileAccessrights, LogType.Message)
                                ErrorTimerTop = 0
                                ErrorTimerCount = 0
                            ElseIf ex.Message.ToLower.Contains("could not find file") Then
                                logger.Log(My.Resources.TalvoZo.PrintingError + " : " + My.Resources.TalvoZo.FileDeleted, LogType.Message)
                                ErrorTimerTop = 0
                                ErrorTimerCount = 0
                            Else
                                logger.Log(My.Resources.TalvoZo.PrintingError + " : " + ex.Message, LogType.Message)
                                Try
                                    Dim msgPrint As New frmMessageBox
                                    msgPrint.OpenType = 1 ' When if clicked on refresh
                                    msgPrint.Tag = PrintDocument & "~" & dirs.Count & "~"
                                    msgPrint.ShowDialog()
                                Catch ex1 As Exception
                                End Try
                            End If
                            Exit Sub
                        End Try

                        ' Driver type 212 goes to DOSPrinting, 737 to HTMLPrinting, and every
                        ' other value, including the default 211, to the OPOS route below.
                        If PrintDriverType = 212 Then ' DOS Mode to be enabled
                            counter = CInt(dirs(i).Length)
                            If counter > 0 Then
                                ' Half as steep as the barcode timeout: a 2500-byte job gives
                                ' CInt(2500 / 1000 * 1200) = 3000 ms.
                                Timeout = CInt(counter / 1000 * 1200)
                            End If
                            ' DOSPrinting deletes or renames the file itself, so on success
                            ' nothing more is done here. A failure ends the scan with the message
                            ' box.
                            If DOSPrinting(PrintDocument, dirs(i).FullName, dirs(i).Name, Timeout) = True Then
                                ErrorTimerTop = 0
                            Else
                                logger.Log(My.Resources.TalvoZo.PrintingError + " : " + My.Resources.TalvoZo.PrinterPortProblem, LogType.Message)
                                Try
                                    Dim msgPrint As New frmMessageBox
                                    msgPrint.OpenType = 1 ' When if clicked on refresh
                                    msgPrint.Tag = PrintDocument & "~" & dirs.Count & "~"
                                    msgPrint.ShowDialog()
                                    Exit Sub
                                Catch ex1 As Exception
                                    Exit Sub
                                End Try

                            End If
                        ElseIf PrintDriverType = 737 Then
                            counter = CInt(dirs(i).Length)
                            If counter > 0 Then
                                Timeout = CInt(counter / 1000 * 1200)
                            End If
                            ' HTMLPrinting also handles the file itself, deleting it on success or
                            ' renaming it back to its .txt name on failure.
                            If HTMLPrinting(PrintDocument, dirs(i).FullName, dirs(i).Name, Timeout) = True Then
                                ErrorTimerTop = 0
                            Else
                                logger.Log(My.Resources.TalvoZo.PrintingError + " : " + My.Resources.TalvoZo.PrinterPortProblem, LogType.Message)
                                Try
                                    Dim msgPrint As New frmMessageBox
                                    msgPrint.OpenType = 1 ' When if clicked on refresh
                                    msgPrint.Tag = PrintDocument & "~" & dirs.Count & "~"
                                    msgPrint.ShowDialog()
                                    Exit Sub
                                Catch ex1 As Exception
                                    Exit Sub
                                End Try

                            End If
                        Else
                            ' An empty Configuration value means POS for .NET is not set up. The
                            ' scan ends before any device is created.
                            Dim readkey As String = GetRegValue(Microsoft.Win32.RegistryHive.LocalMachine, OPOSRegKey, "Configuration", "")
                            If readkey = "" Then
                                logger.Log(My.Resources.TalvoZo.PrintingError + " : " + My.Resources.TalvoZo.POSForNetMissing, LogType.Message)
                                Try
                                    Dim msgPrint As New frmMessageBox
                                    msgPrint.OpenType = 1 ' When if clicked on refresh
                                    msgPrint.Tag = PrintDocument & "~" & dirs.Count & "~"
                                    msgPrint.ShowDialog()
                                    Exit Sub
                                Catch ex As Exception
                                    Exit Sub
                                End Try
                            End If
                            objCashDrawer = Nothing
                            device = Nothing
                            ' A new PosExplorer is made for every OPOS job, and the printer and
                            ' drawer devices are looked up by name in it.
                            POSEx = New PosExplorer
                            device = POSEx.GetDevice(DeviceType.PosPrinter, PrintDocument)
                            CashDevice = Nothing
                            CashDevice = POSEx.GetDevice(DeviceType.CashDrawer, strTempCashDrawerName)
                            If CashDevice IsNot Nothing Then
                                ' The drawer instance is created only when the drawer device
                                ' exists. The CashDevice checks further down protect each use of
                                ' it.
                                objCashDrawer = CType(POSEx.CreateInstance(CashDevice), CashDrawer)
                            End If
                            If device IsNot Nothing Then
                                ' Drawer timing: 653 opens the drawer before the print and 654
                                ' after it, only for jobs of kind "R" or "Pre". The comparison is
                                ' case-sensitive, so "r" or "pre" never opens the drawer. Each
                                ' opening claims, enables, opens, disables and closes the drawer.
                                If iOpenDrawer = 653 And (PrintFormat = "R" Or PrintFormat = "Pre") Then 'When KOT Print First   (OPEN SUR)
                                    If CashDevice IsNot Nothing Then
                                        objCashDrawer.Open()
                                        objCashDrawer.Claim(100)
                                        objCashDrawer.DeviceEnabled = True
                                        objCashDrawer.OpenDrawer()
                                        objCashDrawer.DeviceEnabled = False
                                        objCashDrawer.Close()
                                    Else
                                        logger.Log(My.Resources.TalvoZo.PrintingError + " : " + My.Resources.TalvoZo.ErrorCashDrawer, LogType.Message)
                                    End If
                                End If
                                ' A new device name releases and closes the printer held so far,
                                ' then opens and claims the new one with a 100 ms timeout. On the
                                ' first job Printer is still Nothing; the exception this raises is
                                ' swallowed by the empty Catch. The same device name reuses the
                                ' claimed printer.
                                If PrintDocument <> PrinterPastName Then
                                    Try
                                        If Printer.Claimed Then
                                            Printer.Release()
                                            Printer.Close()
                                        End If
                                    Catch ex As Exception
                                    End Try

                                    Printer = CType(POSEx.CreateInstance(device), PosPrinter)
                                    Printer.Open()
                                    Printer.Claim(100)
                                    PrinterPastName = PrintDocument
                                End If
                                Printer.DeviceEnabled = True
                                ' The whole file text goes to the receipt station in one call, so
                                ' any formatting has to be inside the file.
                                Printer.PrintNormal(PrinterStation.Receipt, PrintData)

                                If bCutPaper = True Then
                                    ' ESC followed by "|fP" is the UnifiedPOS escape sequence for
                                    ' feed and paper cut.
                                    Printer.PrintNormal(PrinterStation.Receipt, ESC + "|fP")
                                End If
                                ' The printer stays claimed but disabled between jobs, so the next
                                ' job for the same device only needs to enable it again.
                                Printer.DeviceEnabled = False
                                If PrintDocument <> PrinterPastName Then
                                    Printer.Release()
                                    Printer.Close()
                                End If

                                If iOpenDrawer = 654 And (PrintFormat = "R" Or PrintFormat = "Pre") Then
                                    If CashDevice IsNot Nothing Then
                                        objCashDrawer.Open()
                                        objCashDrawer.Claim(100)
                                        objCashDrawer.DeviceEnabled = True
                                        objCashDrawer.OpenDrawer()
                                        objCashDrawer.DeviceEnabled = False
                                        objCashDrawer.Close()
                                    Else
                                        logger.Log(My.Resources.TalvoZo.PrintingError + " : " + My.Resources.TalvoZo.ErrorCashDrawer, LogType.Message)
                                    End If

                                End If
                                ' The job file is removed only after the print calls return. A
                                ' PosControlException thrown on the way leaves the file for the
                                ' next scan.
                                File.Delete(dirs(i).FullName)
                            Else
                                ' No OPOS printer matches the device name. The scan ends after the
                                ' message box, releasing any claimed printer and refreshing the
                                ' explorer.
                                logger.Log(My.Resources.TalvoZo.PrintingError + " : " + My.Resources.TalvoZo.CheckLDN, LogType.Message)
                                Try
                                    Dim msgPrint As New frmMessageBox
                                    msgPrint.OpenType = 1 ' When if clicked on refresh
                                    msgPrint.Tag = PrintDocument & "~" & dirs.Count & "~"
                                    msgPrint.ShowDialog()
                                    If Printer IsNot Nothing Then
                                        If Printer.Claimed Then
                                            Printer.Release()
                                            Printer.Close()
                                        End If
                                    End If
                                    If POSEx IsNot Nothing Then
                                        POSEx.Refresh()
                                    End If
                                    Exit Sub
                                Catch ex As Exception
                                    Exit Sub
                                End Try
                            End If
                        End If
                    Next
                    ' Normal end of the loop: the last claimed printer is released, and the
                    ' explorer is refreshed so the next scan sees current devices.
                    If Printer IsNot Nothing Then
                        If Printer.Claimed Then
                            Printer.Release()
                            Printer.Close()
                        End If
                    End If
                    If POSEx IsNot Nothing Then
                        POSEx.Refresh()
                    End If
                    ErrorTimerTop = 0
                Catch ex As PosControlException
                    ' Error codes are mapped to log messages only for driver type 211. Every
                    ' driver type still shows the message box below and ends the scan.
                    If PrintDriverType = 211 Then

                        If ex.ErrorCode = ErrorCode.Failure Then
                            logger.Log(My.Resources.TalvoZo.PrintFailure + " : " + My.Resources.TalvoZo.PaperEnd, LogType.Message)
                        End If

                        If ex.ErrorCode = ErrorCode.Busy Then
                            logger.Log(My.Resources.TalvoZo.PrintFailure + " : " + My.Resources.TalvoZo.PrinterBusy, LogType.Message)
                        End If

                        If ex.ErrorCode = ErrorCode.NoExist Then
                            logger.Log(My.Resources.TalvoZo.PrintFailure + " : " + My.Resources.TalvoZo.FileNotFound, LogType.Message)
                        End If

                        If ex.ErrorCode = ErrorCode.Illegal Then
                            logger.Log(My.Resources.TalvoZo.PrintFailure + " : " + My.Resources.TalvoZo.PrinterCheckHealth, LogType.Message)
                        End If

                        If ex.ErrorCode = ErrorCode.NoExist Then
                            logger.Log(My.Resources.TalvoZo.PrintFailure + " : " + My.Resources.TalvoZo.FileNotFound, LogType.Message)
                        End If

                        If ex.ErrorCode = ErrorCode.NoService Then
                            logger.Log(My.Resources.TalvoZo.PrintFailure + " : " + My.Resources.TalvoZo.ConfigError, LogType.Message)
                        End If
                        If ex.ErrorCode = ErrorCode.NoHardware Then
                            logger.Log(My.Resources.TalvoZo.PrintFailure + " : " + My.Resources.TalvoZo.PowerOff, LogType.Message)
                        End If
                        If ex.ErrorCode = ErrorCode.Offline Then
                            logger.Log(My.Resources.TalvoZo.PrintFailure + " : " + My.Resources.TalvoZo.DeviceOffline, LogType.Message)
                        End If

                        If ex.ErrorCode = ErrorCode.NotClaimed Then
                            logger.Log(My.Resources.TalvoZo.PrintFailure + " : " + My.Resources.TalvoZo.DeviceClaim, LogType.Message)
                        End If
                        If ex.ErrorCode = ErrorCode.Disabled Then
                            logger.Log(My.Resources.TalvoZo.PrintFailure + " : " + My.Resources.TalvoZo.PrintenotEnable, LogType.Message)
                        End If
                        If ex.ErrorCode = ErrorCode.Timeout Then
                            logger.Log(My.Resources.TalvoZo.PrintFailure + " : " + My.Resources.TalvoZo.Timeout, LogType.Message)
                        End If
                        If ex.ErrorCode = ErrorCode.Extended Then
                            logger.Log(My.Resources.TalvoZo.PrintFailure + " : " + My.Resources.TalvoZo.FileNotFound, LogType.Message)
                        End If
                    End If

                    ' Printer.Close throws when no printer was created, and the empty Catch
                    ' absorbs this.
                    Try
                        Dim msgPrint As New frmMessageBox
                        msgPrint.OpenType = 1 ' When if clicked on refresh
                        msgPrint.Tag = PrintDocument & "~" & dirs.Count & "~"
                        msgPrint.ShowDialog()
                        Printer.Close()
                    Catch ex1 As Exception
                    End Try
                Finally
                    ' However the scan ends, an exception other than PosControlException included, a
                    ' claim still held is given back.
                    If Printer IsNot Nothing AndAlso Printer.Claimed Then
                        Printer.Release()
                        Printer.Close()
                    End If
                End Try
            Else
                ' The folder exists but holds no .txt jobs.
                ErrorTimerTop = 0
                Exit Sub
            End If
        Else
            ' No spool folder exists for this machine.
            ErrorTimerTop = 0
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Renames the job so it ends in "1" ("L.b.txt" becomes "L.b.tx1"), so it no longer matches
    ''' "*.txt" in later scans while it prints; a failed PNT or Default print names it back. RenameFile
    ''' throws if that name already exists, and nothing in this method catches it.
    ''' </summary>
    Private Function DOSBarcodePrinting(ByVal PrinterName As String, ByVal FileName As String, ByVal Name As String, ByVal Timeout As Integer) As Boolean
        Dim filen As String = ""
        Dim PName As String = ""
        Dim brcdtype = GLOBAL_HashTable(HTKey.BarcodePortName).ToString
        My.Computer.FileSystem.RenameFile(FileName, Name.Substring(0, Name.Length - 1) + "1")
        PName = Name.Substring(0, Name.Length - 1) + "1"
        filen = FileName.Substring(0, FileName.Length - 1) + "1"
        Dim PortNumber As Integer
        If InStr(brcdtype, "COM") > 0 Then
            ' Only the last character of the port type is read, so "COM3" gives port 3, and the
            ' port number has to be a single digit.
            PortNumber = Val(Right(brcdtype, 1))
            ' The serial and parallel routes report success without checking the result.
            ' PORTPrinting's own del command removes the renamed file.
            PORTPrinting(filen, PortNumber, SystemPortType.SystemCOMPort, Timeout)
            Return True
        ElseIf InStr(brcdtype, "LPT") > 0 Then
            PortNumber = Val(Right(brcdtype, 1))
            PORTPrinting(filen, PortNumber, SystemPortType.SystemLPTPort, Timeout)
            Return True
        ElseIf InStr(brcdtype, "PNT") > 0 Then
            PortNumber = Val(Right(brcdtype, 1))
            ' The PNT route sends the file raw to a printer named "PNT" plus the digit. It waits
            ' one second before deleting the file, and on failure renames it back so a later scan
            ' retries it.
            If RawPrinterHelper.SendFileToPrinter("PNT" & PortNumber, filen, PName) = True Then
                System.Threading.Thread.Sleep(1000)
                File.Delete(filen)
                Return True
            Else
                My.Computer.FileSystem.RenameFile(filen, Name)
                logger.Log(My.Resources.TalvoZo.UnableToPrint & " PNT" & PortNumber, LogType.Message)
                Return False
            End If
        ElseIf InStr(brcdtype, "Default") > 0 Then
            Dim PS As New System.Drawing.Printing.PrinterSettings
            If RawPrinterHelper.SendFileToPrinter(PS.PrinterName, filen, PName) = False Then
                My.Computer.FileSystem.RenameFile(filen, Name)
                logger.Log(My.Resources.TalvoZo.UnableToPrint & " " & PS.PrinterName, LogType.Message)
                Return False
            End If
            System.Threading.Thread.Sleep(1000)
            File.Delete(filen)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns what PrintHtmlFile reports. The renamed .tx1 file is deleted on success; otherwise it
    ''' goes back to its .txt name so a later scan retries it.
    ''' </summary>
    Private Function HTMLPrinting(ByVal PrinterName As String, ByVal FileName As String, ByVal Name As String, ByVal Timeout As Integer) As Boolean
        Dim PName As String = ""
        Dim filen As String = ""
        ' For a job "K.R.txt" this builds "K.R.tx1": both the file name and the full path lose
        ' their last character, which is replaced by "1".
        PName = Name.Substring(0, Name.Length - 1) + "1"
        filen = FileName.Substring(0, FileName.Length - 1) + "1"
        Try
            ' A ".tx1" left over from an earlier run is removed first, because RenameFile fails
            ' when the target name already exists. A rename failure is only logged, and printing
            ' goes on with whatever file is at the new path.
            If My.Computer.FileSystem.FileExists(filen) Then
                My.Computer.FileSystem.DeleteFile(filen, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
            End If
            My.Computer.FileSystem.RenameFile(FileName, PName)
        Catch ex As Exception
            logger.Log(My.Resources.TalvoZo.PrintingError + " :" + ex.Message, LogType.Message)
        End Try
        Dim obJHTMLPrint As New HtmlPrintUtils
        Dim bResult As Boolean = False
        ' The renamed file and the device name from the job name go to HtmlPrintUtils. Its result
        ' alone decides whether the file is deleted or named back.
        bResult = obJHTMLPrint.PrintHtmlFile(filen, True, PrinterName)
        If bResult Then
            Try
                System.IO.File.Delete(filen)
            Catch ex As Exception
            End Try
        ElseIf My.Computer.FileSystem.FileExists(filen) Then
            My.Computer.FileSystem.RenameFile(filen, Name)
        End If
        Return bResult
    End Function
    ''' <summary>
    ''' Looks up the device's port by OPOSName, renames the job to its "...1" form, and sends it to
    ''' that port. With no matching row the port type is empty, the job goes back to its .txt name
    ''' and the function returns False.
    ''' </summary>
    Private Function DOSPrinting(ByVal PrinterName As String, ByVal FileName As String, ByVal Name As String, ByVal Timeout As Integer) As Boolean
        Dim ds As New DataSet
        Dim PrinterPortType As String = ""
        Dim PName As String = ""
        Dim filen As String = ""
        Dim PrinterPort As Integer
        ' Only a single quote is doubled here; the name is not passed through
        ' ReplaceFixedCharacters as in the loaders.
        Dim strquery = "Select FM.FormatType,OM.DevicePort from OPOSMaster OM inner join FormatMaster FM on OM.DevicePort=FM.FormatID where OM.OPOSName='" + Replace(PrinterName, "'", "''") + "'"
        ds = clsDataAccess.ExecuteDataSet(GLOBAL_HashTable(HTKey.ConnectionString).ToString, strquery, 600, False, False)
        ' FormatType holds the port kind and DevicePort its id. Without a row PrinterPortType
        ' stays empty, which leads to the last branch below.
        If ds.Tables(0).Rows.Count > 0 Then
            PrinterPortType = ds.Tables(0).Rows(0)("FormatType").ToString
            PrinterPort = CInt(ds.Tables(0).Rows(0)("DevicePort").ToString)
        End If
        PName = Name.Substring(0, Name.Length - 1) + "1"
        filen = FileName.Substring(0, FileName.Length - 1) + "1"
        Try
            ' Same clearing of a leftover "...1" file as in HTMLPrinting, so the rename can take
            ' that name.
            If My.Computer.FileSystem.FileExists(filen) Then
                My.Computer.FileSystem.DeleteFile(filen, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
            End If
            My.Computer.FileSystem.RenameFile(FileName, PName)
        Catch ex As Exception
            logger.Log(My.Resources.TalvoZo.PrintingError + " :" + ex.Message, LogType.Message)
        End Try

        If InStr(PrinterPortType, "COM") > 0 Then
            Dim PortNumber As Integer = Val(Right(PrinterPortType, 1))
            PORTPrinting(filen, PortNumber, SystemPortType.SystemCOMPort, Timeout)
            Return True
        ElseIf InStr(PrinterPortType, "LPT") > 0 Then
            Dim PortNumber As Integer = Val(Right(PrinterPortType, 1))
            PORTPrinting(filen, PortNumber, SystemPortType.SystemLPTPort, Timeout)
            Return True
        ElseIf InStr(PrinterPortType, "PNT") > 0 Then
            Dim PortNumber As Integer = Val(Right(PrinterPortType, 1))
            ' PrintFormat comes from the last SetDeviceVariable call. With format 392 the text is
            ' drawn as a page with a font instead of being sent raw.
            If Val(GLOBAL_HashTable(HTKey.PrintFormat)) = 392 Then ' PRE BAL RD
                ' The text goes into the shared field before Print, because the PrintPage handler
                ' reads it from there and trims it page by page.
                fileContents = My.Computer.FileSystem.ReadAllText(filen)
                Dim objPrintDoc As New System.Drawing.Printing.PrintDocument()
                objPrintDoc.PrinterSettings.PrinterName = "PNT" & PortNumber
                objPrintDoc.DefaultPageSettings.Margins.Top = 0
                objPrintDoc.DefaultPageSettings.Margins.Left = 0
                objPrintDoc.DefaultPageSettings.Margins.Right = 0
                objPrintDoc.DefaultPageSettings.Margins.Bottom = 0
                ' Each call adds a new handler to a new PrintDocument, so the handler runs once
                ' per page of this job only.
                AddHandler objPrintDoc.PrintPage, AddressOf objPrintDoc_PrintPage
                ' Print runs the PrintPage handler once for each page until fileContents is empty,
                ' then the file is deleted after a one-second pause.
                objPrintDoc.Print()
                System.Threading.Thread.Sleep(1000)
                objPrintDoc = Nothing
                Try
                    System.IO.File.Delete(filen)
                Catch ex As Exception
                End Try
                Return True
            ElseIf RawPrinterHelper.SendFileToPrinter("PNT" & PortNumber, filen, PName) Then
                System.Threading.Thread.Sleep(1000)
                Try
                    System.IO.File.Delete(filen)
                Catch ex As Exception
                End Try
                Return True
            Else
                My.Computer.FileSystem.RenameFile(filen, Name)
                logger.Log(My.Resources.TalvoZo.UnableToPrint & " PNT" & PortNumber, LogType.Message)
                Return False
            End If
        ElseIf InStr(PrinterPortType, "Default") > 0 Then
            ' Without a printer name the new PrintDocument prints on the Windows default printer.
            If Val(GLOBAL_HashTable(HTKey.PrintFormat)) = 392 Then ' PRE BAL DR
                fileContents = My.Computer.FileSystem.ReadAllText(filen)
                Dim objPrintDoc As New System.Drawing.Printing.PrintDocument()
                objPrintDoc.DefaultPageSettings.Margins.Top = 0
                objPrintDoc.DefaultPageSettings.Margins.Left = 0
                objPrintDoc.DefaultPageSettings.Margins.Right = 0
                objPrintDoc.DefaultPageSettings.Margins.Bottom = 0
                AddHandler objPrintDoc.PrintPage, AddressOf objPrintDoc_PrintPage
                objPrintDoc.Print()
                objPrintDoc.PrinterSettings.PrinterName = "PNT1"
                System.Threading.Thread.Sleep(1000)
                objPrintDoc = Nothing
                Try
                    System.IO.File.Delete(filen)
                Catch ex As Exception
                End Try
            Else
                ' The raw route takes the default printer's name from a new PrinterSettings. A
                ' failure names the file back and returns False.
                Dim PS As New System.Drawing.Printing.PrinterSettings
                If RawPrinterHelper.SendFileToPrinter(PS.PrinterName, filen, PName) = False Then
                    My.Computer.FileSystem.RenameFile(filen, Name)
                    logger.Log(My.Resources.TalvoZo.UnableToPrint & " " & PS.PrinterName, LogType.Message)
                    Return False
                End If
                System.Threading.Thread.Sleep(1000)
                Try
                    System.IO.File.Delete(filen)
                Catch ex As Exception
                End Try
            End If
            Return True
        ElseIf My.Computer.FileSystem.FileExists(filen) Then
            My.Computer.FileSystem.RenameFile(filen, Name)
        End If
    End Function
#Region "customer print"
    ''' <summary>
    ''' Text still to be printed by objPrintDoc_PrintPage. DOSPrinting fills it before each Print
    ''' call, and it is empty once the last page has been drawn.
    ''' </summary>
    Private fileContents As String = ""

    ''' <summary>
    ''' Draws one page of fileContents in 9-point Microsoft Sans Serif inside the margin bounds. It
    ''' then drops the characters that fit, so the next call continues where this page stopped.
    ''' </summary>
    Private Sub objPrintDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim charsFitted As Integer = 0
        Dim linesFilled As Integer = 0
        Using fntPage As New Font("Microsoft Sans Serif", 9)
            ' MeasureString reports in charsFitted how many characters fit the page. With 5000
            ' characters and 1800 fitting, the next page starts at character 1800, and a third
            ' page follows if more than 1800 still remain after that.
            e.Graphics.MeasureString(fileContents, fntPage, e.MarginBounds.Size, StringFormat.GenericTypographic, charsFitted, linesFilled)
            e.Graphics.DrawString(fileContents, fntPage, Brushes.Black, e.MarginBounds, StringFormat.GenericTypographic)
        End Using
        fileContents = fileContents.Substring(charsFitted)
        ' Another page is requested while any text remains; an empty string ends the print job.
        e.HasMorePages = fileContents.Length > 0
    End Sub
#End Region
    ''' <summary>
    ''' Copies a file to a COM or LPT port with the cmd "type" command and then deletes it with
    ''' "del". Standard input is never closed, so cmd does not exit on its own, and WaitForExit
    ''' gives the two commands up to Timeout milliseconds before the method returns.
    ''' </summary>
    Private Sub PORTPrinting(ByVal FileName As String, ByVal PORTNo As Integer, ByVal portType As SystemPortType, Optional ByVal Timeout As Integer = 100)
        Dim CommandPath As String = ""
        Dim PI As New ProcessStartInfo("cmd.exe")
        With PI
            .RedirectStandardInput = True
            .RedirectStandardOutput = True
            .UseShellExecute = False
            .WindowStyle = ProcessWindowStyle.Hidden
            .CreateNoWindow = True
        End With
        Dim proc As Process = Process.Start(PI)
        If portType = SystemPortType.SystemCOMPort Then
            CommandPath = "COM" & PORTNo
            ' Serial ports are set up with the Mode command before the copy, with the parameters
            ' written in that line. Parallel ports skip this step.
            proc.StandardInput.WriteLine("Mode " & CommandPath & ":96,n,8,1" & Convert.ToChar(13))
        ElseIf portType = SystemPortType.SystemLPTPort Then
            CommandPath = "LPT" & PORTNo
        End If
        ' The path is quoted so a path with spaces still reaches type and del as one argument.
        proc.StandardInput.WriteLine("type """ & FileName & """ > " & CommandPath)
        proc.StandardInput.WriteLine("del """ & FileName & """")
        ' With a Timeout of 0 the wait returns at once, and the commands are left running in the
        ' hidden cmd process.
        proc.WaitForExit(Timeout)
        proc.CloseMainWindow()
    End Sub
    ''' <summary>
    ''' Restarts the Windows print spooler through a hidden cmd process. It stops the service, waits
    ''' five seconds, starts it again and waits another five seconds, so a call blocks for about ten
    ''' seconds.
    ''' </summary>
    Private Sub ReloadSpooler()
        Dim PI As New ProcessStartInfo("cmd.exe")
        With PI
            .RedirectStandardInput = True
            .RedirectStandardOutput = True
            .UseShellExecute = False
            .WindowStyle = ProcessWindowStyle.Hidden
            .CreateNoWindow = True
        End With
        Dim proc As Process = Process.Start(PI)
        proc.CloseMainWindow()
        ' The commands go through redirected standard input, so they run with the rights of this
        ' process; without the right to control services, "net stop" fails and the spooler keeps
        ' running.
        proc.StandardInput.WriteLine("net stop spooler" & Convert.ToChar(13))
        System.Threading.Thread.Sleep(5000)
        proc.StandardInput.WriteLine("net start spooler" & Convert.ToChar(13))
        System.Threading.Thread.Sleep(5000)
        proc.CloseMainWindow()
    End Sub
End Module
