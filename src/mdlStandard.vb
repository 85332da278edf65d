Imports System.Configuration

''' <summary>
''' Module members are shared by the whole program and callable without the module name; the
''' settings that GetHashData loads live in GLOBAL_HashTable and in the mode flags below, so
''' GetHashData has to run before anything reads them.
''' </summary>
Public Module mdlStandard
    Public Const PrintExeVersion As Double = 8.0012
    Public Const ProductVersion As String = "8.0.2.0013"
    Public Const AssemblyVersion As String = "8.0.2.0013"
    Public Const FileVersion As String = "8.0.2.0013"

#Region "DataDictionaries"
    ''' <summary>
    ''' One DES provider for the whole program; its Key and IV are set by the shared constructor of
    ''' clsEncryptDecrypt, which runs before that class's Encrypt or Decrypt is first used.
    ''' </summary>
    Public Key As New System.Security.Cryptography.DESCryptoServiceProvider
    ''' <summary>
    ''' Keyed by HTKey values and filled through HashTableAddOrUpdate; a Hashtable returns Nothing
    ''' for a key it does not hold, so calling ToString on a missing entry throws a
    ''' NullReferenceException.
    ''' </summary>
    Public GLOBAL_HashTable As New System.Collections.Hashtable


#End Region

#Region "Display Messages"
    Public GLOBAL_flgDemo As Boolean
    Public GLOBAL_strDemoString As String
    Public GLOBAL_lngFusProductWeight As Long
    Public GLOBAL_lngFusModuleLogicNumber As Long
    ''' <summary>
    ''' Each flag is a distinct power of two, so flags combine into one number without overlap:
    ''' GLOBAL_iFusionRetail is 1 + 2 + 4 + 128 + 256 = 391, the same as Or-ing those five flags,
    ''' and 391 And 64 gives 0 because the restaurant flag is not among them.
    ''' </summary>
    Public Const GLOBAL_iFusionAccounts As Integer = 1
    Public Const GLOBAL_iFusionInventory As Integer = 2
    Public Const GLOBAL_iFusionMIS As Integer = 4
    Public Const GLOBAL_iFusionService As Integer = 8
    Public Const GLOBAL_iFusionReplacement As Integer = 16
    Public Const GLOBAL_iFusionMarketing As Integer = 32
    Public Const GLOBAL_iFusionRestaurant As Integer = 64
    Public Const GLOBAL_iFusionAdvanceInventory As Integer = 128
    Public Const GLOBAL_iFusionCRM As Integer = 256
    Public Const GLOBAL_iFusionLiquor As Integer = 512
    Public Const GLOBAL_iFusionMultiLocation As Integer = 1024
    Public Const GLOBAL_iFusionRetail As Integer = GLOBAL_iFusionAccounts + GLOBAL_iFusionInventory + GLOBAL_iFusionMIS + GLOBAL_iFusionAdvanceInventory + GLOBAL_iFusionCRM
    Public Const Const_FusionService As String = "1111111111-11111-11111-11111111111111111111"
    Public Const Const_FusionRestaurant As String = "2222222222-22222-22222-22222222222222222222"
    Public Const Const_FusionLiquor As String = "3333333333-33333-33333-33333333333333333333"
    Public Const Const_FusionMultiLocation As String = "4444444444-44444-44444-44444444444444444444"
    Public Const Const_FDLW As String = "FFFFFFFFFF-DDDDD-LLLLL-WWWWWWWWWWWWWWWWWWWW"
    Public Const Const_TIPAccount = 10
    Public Const GLOBAL_iRow1 As Integer = 0
    Public Const GLOBAL_iRow2 As Integer = 1
    Public Const GLOBAL_iRow3 As Integer = 2
    Public Const GLOBAL_iRow4 As Integer = 3
    Public Const GLOBAL_iCol1 As Integer = 0
    Public Const GLOBAL_iCol2 As Integer = 1
    Public Const GLOBAL_iCol3 As Integer = 2
    Public GLOBAL_iMsgBoxResult As Integer
    ''' <summary>
    ''' The ampersand marks the next letter as the button's access key in Windows Forms, so
    ''' E&amp;xit shows Exit with x as its key. These captions come in the same order as the members
    ''' of fusMessageBoxResult, OK through Locate.
    ''' </summary>
    Public Const msg_strOK = "&OK"
    Public Const msg_strYes = "&Yes"
    Public Const msg_strNo = "&No"
    Public Const msg_strAbort = "&Abort"
    Public Const msg_strRetry = "&Retry"
    Public Const msg_strIgnore = "&Ignore"
    Public Const msg_strShutdown = "&Shutdown"
    Public Const msg_strExit = "E&xit"
    Public Const msg_strCancel = "&Cancel"
    Public Const msg_strConfigure = "C&onfigure"
    Public Const msg_strLocate = "&Locate"
    Public GLOBAL_strWeekFromDate As String
    Public GLOBAL_strWeekToDate As String
    Public GLOBAL_arrList(,) As String
    Public GLOBAL_frmForm As System.Windows.Forms.Form
    Public GLOBAL_ctlControl As System.Windows.Forms.Control
    Public GLOBAL_arrColWidth() As Integer
    ''' <summary>
    ''' Cell-type codes run from 1 to 18 with no gaps; none of them is 0.
    ''' </summary>
    Public Const iCellType_String As Integer = 1
    Public Const iCellType_Date As Integer = 2
    Public Const iCellType_DateAndTime As Integer = 3
    Public Const iCellType_Number As Integer = 4
    Public Const iCellType_NumberWithOneDecimal As Integer = 5
    Public Const iCellType_NumberWithTwoDecimal As Integer = 6
    Public Const iCellType_NumberWithThreeDecimal As Integer = 7
    Public Const iCellType_FileSelection As Integer = 8
    Public Const iCellType_FolderSelection As Integer = 9
    Public Const iCellType_NumberWithFourDecimal As Integer = 10
    Public Const iCellType_PictureSelection As Integer = 11
    Public Const iCellType_Time As Integer = 12
    Public Const iCellType_Password As Integer = 13
    Public Const iCellType_Boolean As Integer = 14
    Public Const iCellType_Qty As Integer = 15
    Public Const iCellType_Rate As Integer = 16
    Public Const iCellType_Amount As Integer = 17
    Public Const iCellType_String36Only As Integer = 18

#End Region
#Region "Enumerations"
    ''' <summary>
    ''' fusOK is 0, the default value of this enum, which is what DisplayMessage returns when
    ''' showing the dialog throws.
    ''' </summary>
    Enum fusMessageBoxResult
        fusOK
        fusYes
        fusNo
        fusAbort
        fusRetry
        fusIgnore
        fusShutdown
        fusExit
        fusCancel
        fusConfigure
        fusLocate
    End Enum
    Public Enum FadeFormType
        TypeNormal
        TypeFullScreen
    End Enum
    Enum MessageBoxType
        fusOKOnly
        fusYesNo
        fusAbortRetryIgnore
        fusShutdownExitCancel
        fusConfigureLocate
        fusOKCancel
        fusExitOnly
        fusOkExit
    End Enum
    Enum iDataType
        TypeOnlyAlphabet
        TypeAlphabetWithNumber
        TypeAlphabetWithNumberAndSpecialCharacter
        TypeNumberWithoutDecimal
        TypeNumberWithOneDecimal
        TypeNumberWithTwoDecimal
        TypeNumberWithThreeDecimal
        TypeDate
        TypeString
        TypeNumber
    End Enum

#End Region

#Region "Declare Variables"
    ''' <summary>
    ''' A VB array bound is the last index, so this holds 54 strings, 0 to 53, and GLOBAL_arrPCID
    ''' below holds two rows of one column.
    ''' </summary>
    Public GLOBAL_arWeek(53) As String
    Public GLOBAL_arrPCID(1, 0) As String
    Public GLOBAL_iListWidth As Integer = 135
    Public GLOBAL_flgHandled As Boolean = True
#End Region

#Region "PosPrinter Variables"
    ''' <summary>
    ''' Each sequence is ESC, a bar, then characters ending in a capital letter, the shape Opos2Html
    ''' matches with ESC\|[^A-Z]*[A-Z]: in ESC|2C the 2 falls under [^A-Z]* and the C ends the
    ''' match, and in ESC|lA the lowercase l does the same, so each constant is matched whole before
    ''' it is compared with these values.
    ''' </summary>
    Public Const OPOS_RefreshCommand As String = ChrW(27) & "|N"
    Public Const OPOS_LeftAlign As String = ChrW(27) & "|lA"
    Public Const OPOS_RightAlign As String = ChrW(27) & "|rA"
    Public Const OPOS_CenterAlign As String = ChrW(27) & "|cA"
    Public Const OPOS_FontBold As String = ChrW(27) & "|bC"
    Public Const OPOS_FontDblWidth As String = ChrW(27) & "|2C"
    ''' <summary>
    ''' Empty means clsDataAccess runs its queries through SqlClient; any other text is the service
    ''' address that clsDataAccess then sends its queries to.
    ''' </summary>
    Public DirectServicePath As String = ""
    ''' <summary>
    ''' After GetHashData in direct mode this ends with a backslash, so a file name can be appended
    ''' to it directly.
    ''' </summary>
    Public DirectSharedFolder As String = ""
    ''' <summary>
    ''' The tick handler sets it back in a Finally, so a scan that throws does not leave the timer
    ''' gated off.
    ''' </summary>
    Public TimerOnOff As Boolean = True
    Public SplashOnOff As Boolean = False
    Public KOTOnOff As Boolean = False
    Public AutoImportOnOff As Boolean = True
    ''' <summary>
    ''' The tick handler only ever raises ErrorTimerCount until it reaches ErrorTimerTop and never
    ''' lowers it, so with the count already at 200, a new top of 600 holds scans back for 400 more
    ''' ticks unless the count is reset.
    ''' </summary>
    Public ErrorTimerTop As Integer = 0
    Public ErrorTimerCount As Integer = 0
    Public SaveTransferData As Integer = 0
#End Region
#Region "Special Setup Variables"
    Public bAutoHide As Boolean = True
    Public bOpenSource As Boolean = False
#End Region

#Region "KeyBoard Input Filter"
    Public Enum KeyboardType
        Table
        Tag
        Command
        Pass
    End Enum
#End Region

    ''' <summary>
    ''' A COM Scripting.FileSystemObject created when the module is first used; GetHashData uses it
    ''' to test that the config file exists.
    ''' </summary>
    Public ReadOnly fsoFile As New Scripting.FileSystemObject
#Region "Common Function/Subroutine"
    ''' <summary>
    ''' The caption, picture path, message, box type and notes travel to frmMessageBox in its Tag,
    ''' joined with ~ and with a ~ after the last field too, so every field has a closing delimiter.
    ''' The choice comes back through GLOBAL_iMsgBoxResult, which this function does not set; it
    ''' returns whatever that holds once the dialog closes.
    ''' </summary>
    Public Function DisplayMessage(ByVal strCaption As String, ByVal strPicturePath As String, ByVal strMessage As String, ByVal etMessageBoxType As MessageBoxType, Optional ByVal strNotes As String = "", Optional ByVal isDisplay As Boolean = True, Optional ByVal DisplayType As FadeFormType = FadeFormType.TypeNormal) As fusMessageBoxResult
        Dim frmFadeForm As frmMessageBox
        ' On any exception control falls out of the Catch without a Return, so the function gives
        ' back fusOK, the enum's default value.
        Try
            frmFadeForm = New frmMessageBox()
            frmFadeForm.Tag = strCaption & "~" & strPicturePath & "~" & strMessage & "~" & etMessageBoxType & "~" & strNotes & "~"
            ' Both branches show the dialog modally; isDisplay only decides whether Visible is set
            ' to False first.
            If isDisplay Then
                frmFadeForm.Visible = False
                frmFadeForm.ShowDialog()
            Else
                frmFadeForm.ShowDialog()
            End If
            frmFadeForm.Dispose()
            Return GLOBAL_iMsgBoxResult
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' This overload puts strCriteria into the WHERE clause unquoted; both overloads return the
    ''' first column of the first row as text, and an empty string when the query returns no rows.
    ''' </summary>
    Function ReturnIDDesc(ByVal strTableName As String, ByVal strOutputField As String, ByVal strInputField As String, ByVal strCriteria As Integer) As String


        Dim DsReturn As New DataSet
        Dim strQuery As String = ""
        Dim strResult As String = ""
        strQuery = "SELECT " & strOutputField & " AS Result FROM " & strTableName & " WHERE " & strInputField & " = " & strCriteria & ""
        DsReturn = clsDataAccess.ExecuteDataSet(GLOBAL_HashTable(HTKey.ConnectionString).ToString, strQuery, 600, False, False)
        If DsReturn.Tables(0).Rows.Count > 0 Then
            strResult = DsReturn.Tables(0).Rows(0).Item(0).ToString
        End If
        Return strResult
    End Function
    Function ReturnIDDesc(ByVal strTableName As String, ByVal strOutputField As String, ByVal strInputField As String, ByVal strCriteria As String, Optional ByVal bCheckTableField As Boolean = True) As String


        Dim DsReturn As New DataSet
        Dim strQuery As String = ""
        Dim strResult As String = ""
        ' Single quotes in the criteria are doubled before quoting, so it's becomes 'it''s' in the
        ' query.
        strQuery = "SELECT " & strOutputField & " AS Result FROM " & strTableName & " WHERE " & strInputField & " = '" & Replace(strCriteria, "'", "''") & "'"
        DsReturn = clsDataAccess.ExecuteDataSet(GLOBAL_HashTable(HTKey.ConnectionString).ToString, strQuery, 600, False, False)
        If DsReturn.Tables(0).Rows.Count > 0 Then
            strResult = DsReturn.Tables(0).Rows(0).Item(0).ToString
        End If
        Return strResult
    End Function
    Public Const VK_NUMLOCK As Short = &H90S
    Public Const VK_SCROLL As Short = &H91S
    Public Const VK_CAPITAL As Short = &H14S
    Public Const KEYEVENTF_EXTENDEDKEY As Short = &H1S
    Public Const KEYEVENTF_KEYUP As Short = &H2S
    Public Const VER_PLATFORM_WIN32_NT As Short = 2
    Public Const VER_PLATFORM_WIN32_WINDOWS As Short = 1


    ''' <summary>
    ''' The Key parameter is the sub-key path and hides the module's DES provider of the same name
    ''' inside this function.
    ''' </summary>
    Public Function GetRegValue(ByVal Hive As Microsoft.Win32.RegistryHive, ByVal Key As String, ByVal ValueName As String, Optional ByRef ErrInfo As String = "") As String

        Dim oRegistryBaseKey As Microsoft.Win32.RegistryKey = Nothing
        Dim oRegistryKey As Microsoft.Win32.RegistryKey = Nothing
        Dim sValue As String = ""

        ' A hive outside these seven cases leaves the base key Nothing, so OpenSubKey throws
        ' inside the Try, the message lands in ErrInfo and the result is an empty string.
        Select Case Hive
            Case Microsoft.Win32.RegistryHive.ClassesRoot : oRegistryBaseKey = Microsoft.Win32.Registry.ClassesRoot
            Case Microsoft.Win32.RegistryHive.CurrentConfig : oRegistryBaseKey = Microsoft.Win32.Registry.CurrentConfig
            Case Microsoft.Win32.RegistryHive.CurrentUser : oRegistryBaseKey = Microsoft.Win32.Registry.CurrentUser
            Case Microsoft.Win32.RegistryHive.DynData : oRegistryBaseKey = Microsoft.Win32.Registry.DynData
            Case Microsoft.Win32.RegistryHive.LocalMachine : oRegistryBaseKey = Microsoft.Win32.Registry.LocalMachine
            Case Microsoft.Win32.RegistryHive.PerformanceData : oRegistryBaseKey = Microsoft.Win32.Registry.PerformanceData
            Case Microsoft.Win32.RegistryHive.Users : oRegistryBaseKey = Microsoft.Win32.Registry.Users
        End Select
        Try
            oRegistryKey = oRegistryBaseKey.OpenSubKey(Key)
            ' A missing sub-key gives an empty string; a missing value name under an existing key
            ' gives what GetValue returns for it, Nothing.
            If Not oRegistryKey Is Nothing Then
                sValue = oRegistryKey.GetValue(ValueName)
                oRegistryKey.Close()
            End If
        Catch e As Exception
            ErrInfo = e.Message
        Finally
        End Try
        Return sValue
    End Function

    ''' <summary>
    ''' Returns the field of FindInStr that ends at the intPos-th occurrence of the first character
    ''' of trimmed strCode. InStr is 1-based and Substring 0-based, so the 1-based position of the
    ''' previous delimiter is the 0-based index just after it. For A~B~C with ~ and intPos 2 the
    ''' loop leaves intEnd 2 and intStart 4, and Substring(2, 1) gives B.
    ''' </summary>
    Public Function FindCodeAtPosition(ByVal FindInStr As String, ByVal strCode As String, Optional ByVal intPos As Integer = 1) As String
        Dim intEnd As Integer
        On Error GoTo ErrFunc
        Dim intStart As Integer = 0

        If CheckStrings(FindInStr, strCode) Then
            ' Only the first character of strCode after trimming is the delimiter, so ~| searches
            ' for ~.
            strCode = Left(Trim(strCode), 1)

            For lCtr As Integer = 1 To intPos
                intEnd = intStart
                intStart = CodePosition(FindInStr, strCode, intStart + 1)
            Next

            ' A field needs a delimiter after it: intPos 3 on A~B~C finds no third ~, InStr gives
            ' 0, the length comes out as -5 and Substring throws, and On Error sends control to
            ' ErrFunc, which returns Nothing.
            Return FindInStr.Substring(intEnd, intStart - 1 - intEnd)
        End If

        Return ""
ErrFunc:
        Exit Function

    End Function
    ''' <summary>
    ''' Exit Function returns the Boolean default False; in VB an empty string and Nothing compare
    ''' equal, so a Nothing argument fails the check too.
    ''' </summary>
    Private Function CheckStrings(ByVal strFirst As String, ByVal strSecond As String) As Boolean

        If strFirst = "" Or strSecond = "" Then
            Exit Function
        End If

        If Len(strFirst) = 0 Or Len(strSecond) = 0 Then
            Exit Function
        End If

        Return True
    End Function
    ''' <summary>
    ''' Returns the 1-based position of the first character of trimmed strCode at or after intPos,
    ''' compared case-sensitively, and 0 when it is not found or either string is empty.
    ''' </summary>
    Public Function CodePosition(ByVal FindInStr As String, ByVal strCode As String, Optional ByVal intPos As Integer = 1) As Integer

        If CheckStrings(FindInStr, strCode) Then
            strCode = Left(Trim(strCode), 1)
            Return InStr(intPos, FindInStr, strCode, CompareMethod.Binary)
        End If

        Return 0

    End Function
    ''' <summary>
    ''' Hashtable.Add throws on a key that is already there, so the indexer is used for updates.
    ''' Keys are compared as boxed objects, so HTKey.ConnectionString and the plain integer 52 are
    ''' two different keys.
    ''' </summary>
    Public Sub HashTableAddOrUpdate(ByVal Key As Object, ByVal Value As Object)
        If GLOBAL_HashTable.ContainsKey(Key) = True Then
            GLOBAL_HashTable(Key) = Value
        Else
            GLOBAL_HashTable.Add(Key, Value)
        End If

    End Sub
    ''' <summary>
    ''' Strips ! ' ~ ; and double quotes and turns each CR LF pair into a space, while a lone CR or
    ''' LF stays. With iConvertProperCase 0, the default, the result is proper-cased, so joe's ~cafe
    ''' becomes Joes Cafe; any other value keeps the case as typed.
    ''' </summary>
    Public Function ReplaceFixedCharacters(ByVal strUserInput As String, Optional ByVal flgTally As Boolean = False, Optional ByVal iConvertProperCase As Integer = 0) As String
        Dim strReturn As String = ""
        strReturn = Replace(strUserInput, "!", "")
        strReturn = Replace(strReturn, "'", "")
        strReturn = Replace(strReturn, "~", "")
        strReturn = Replace(strReturn, ";", "")
        strReturn = Replace(strReturn, Chr(34), "")
        strReturn = Replace(strReturn, vbCrLf, " ")
        If iConvertProperCase = 0 Then
            strReturn = StrConv(strReturn, vbProperCase)
        Else
            strReturn = StrConv(strReturn, VbStrConv.None)
        End If

        Return strReturn
    End Function
    Function EncryptVal(ByVal PlainText As String) As String
        Return clsEncryptDecrypt.Encrypt(PlainText)
    End Function

    Function DecryptVal(ByVal CypherText As String) As String
        Return (clsEncryptDecrypt.Decrypt(CypherText))
    End Function

    ''' <summary>
    ''' log4net is configured first so the logging below works. Without the config file beside the
    ''' exe only the three defaults are set. With it, an empty or missing DirectServicePath selects
    ''' database mode, which builds a connection string and asks SQL Server for its machine name;
    ''' otherwise direct mode asks the service for the server and database names and takes its share
    ''' folder from the config.
    ''' </summary>
    Public Sub GetHashData()
        Dim strConfigFile As String = ""
        log4net.Config.XmlConfigurator.Configure()
        HashTableAddOrUpdate(HTKey.PrintFormat, 284)
        HashTableAddOrUpdate(HTKey.AppName, "SyveRio® Printing")
        HashTableAddOrUpdate(HTKey.DateDefaultCentury, "20")

        ' The exe's folder plus AssemblyName.exe.config, the file that
        ' ConfigurationManager.AppSettings reads for this program.
        strConfigFile = My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".exe." & "config"

        If fsoFile.FileExists(strConfigFile) Then
            Dim DbAuthMode As String
            Dim DBUserName As String
            Dim DBPassWord As String
            Dim ServerName As String
            Dim DatabaseName As String
            Dim SystemName As String
            Try
                ' AppSettings gives Nothing for a missing key and Any on Nothing throws, so a
                ' missing key lands in the Catch, while an empty value fails Any; both leave
                ' direct mode off.
                If ConfigurationManager.AppSettings("DirectServicePath").Any() Then
                    DirectServicePath = ConfigurationManager.AppSettings("DirectServicePath")
                End If
            Catch ex As Exception
                DirectServicePath = ""
            End Try
            If DirectServicePath = "" Then
                DbAuthMode = ConfigurationManager.AppSettings("AuthMode")


                DBUserName = ConfigurationManager.AppSettings("UserName")
                ' DecryptVal turns the Base64 text from the config back into the password with the
                ' shared DES key.
                DBPassWord = DecryptVal(ConfigurationManager.AppSettings("PassWord"))
                If DBPassWord = "-1" Then DBPassWord = ""
                ServerName = ConfigurationManager.AppSettings("Servername")
                DatabaseName = ConfigurationManager.AppSettings("databasename")
                SystemName = ConfigurationManager.AppSettings("SystemName")


                HashTableAddOrUpdate(HTKey.DatabaseName, DatabaseName)
                HashTableAddOrUpdate(HTKey.ServerName, ServerName)
                HashTableAddOrUpdate(HTKey.DBAuthMode, DbAuthMode)
                HashTableAddOrUpdate(HTKey.DBUserName, DBUserName)
                HashTableAddOrUpdate(HTKey.DBPassWord, DBPassWord)
                HashTableAddOrUpdate(HTKey.SystemName, SystemName)

                ' Only the values Windows and SQL Server build a connection string: Windows uses
                ' integrated security, SQL Server the user name and decrypted password, both with
                ' a 600-second connect timeout.
                Select Case DbAuthMode
                    Case "Windows"
                        HashTableAddOrUpdate(HTKey.ConnectionString, "data source=" & GLOBAL_HashTable(HTKey.ServerName).ToString & ";initial catalog=" & GLOBAL_HashTable(HTKey.DatabaseName).ToString & ";integrated security=SSPI;Connection Timeout=600;")
                    Case "SQL Server"
                        HashTableAddOrUpdate(HTKey.ConnectionString, "data source=" & GLOBAL_HashTable(HTKey.ServerName).ToString & ";initial catalog=" & GLOBAL_HashTable(HTKey.DatabaseName).ToString & ";persist security info=False;user id=" & GLOBAL_HashTable(HTKey.DBUserName).ToString & ";password=" & GLOBAL_HashTable(HTKey.DBPassWord).ToString & ";Connection Timeout=600;")
                End Select
                Dim strMachineName As String
                ' Runs on a new connection with the string just built; the machine name it returns
                ' decides below whether this computer is the server.
                strMachineName = clsDataAccess.ExecuteScalar(GLOBAL_HashTable(HTKey.ConnectionString).ToString, "Select ServerProperty('machinename')")
                HashTableAddOrUpdate(HTKey.ServerMachineName, strMachineName)

                HashTableAddOrUpdate(HTKey.ComputerName, My.Computer.Name)
                ' When this computer's name matches the SQL Server machine's name it is treated as
                ' the server and uses the FR6Share folder beside its own exe; otherwise it uses
                ' that folder's network share on the server machine, \\name\FR6Share\.
                If GLOBAL_HashTable(HTKey.ComputerName) = strMachineName Then
                    HashTableAddOrUpdate(HTKey.IsServer, True)
                    HashTableAddOrUpdate(HTKey.ServerLocation, Application.StartupPath & "\FR6Share" & "\")

                Else

                    HashTableAddOrUpdate(HTKey.ServerLocation, "\\" & strMachineName & "\FR6Share\")
                    HashTableAddOrUpdate(HTKey.IsServer, False)
                End If
            Else
                DirectSharedFolder = ""
                Try
                    ' A missing DirectSharedFolder key makes Any throw, so it falls back to the
                    ' FR6Share folder beside the exe; a key that is present but empty stays empty,
                    ' is logged, and End stops the program there.
                    If ConfigurationManager.AppSettings("DirectSharedFolder").Any() Then
                        DirectSharedFolder = ConfigurationManager.AppSettings("DirectSharedFolder")
                    End If
                Catch ex As Exception
                    DirectSharedFolder = Application.StartupPath & "\FR6Share" & "\"
                End Try
                If DirectSharedFolder = "" Then
                    log4net1.logger.Log("Can't find any share folder while accessing remote service", LogType.Message)
                    End
                End If

                If DirectSharedFolder.EndsWith("\") = False Then
                    DirectSharedFolder = DirectSharedFolder & "\"
                End If

                ' A missing SystemName is stored as an empty string rather than Nothing.
                SystemName = ConfigurationManager.AppSettings("SystemName")
                If SystemName Is Nothing Then
                    SystemName = ""
                End If
                HashTableAddOrUpdate(HTKey.SystemName, SystemName)
                Dim ServName As String
                Dim DBName As String
                Dim ServAuthMode As String
                ServName = ""
                DBName = ""
                ServAuthMode = ""
                ' If the service call fails the error is swallowed, and the server, database and
                ' mode are stored as empty strings.
                Try
                    Dim client As New TalvoZo.IxrinixService.Service1Client()
                    SetEndPointAddress(client, DirectServicePath)
                    client.GetServerAndDB(ServName, DBName, ServAuthMode)
                    client.Close()
                Catch ex As Exception

                End Try
                HashTableAddOrUpdate(HTKey.ServerName, ServName)
                HashTableAddOrUpdate(HTKey.DatabaseName, DBName)
                HashTableAddOrUpdate(HTKey.DBAuthMode, ServAuthMode)
                ' The connection string is empty in direct mode, since clsDataAccess does not use
                ' it when DirectServicePath is set.
                HashTableAddOrUpdate(HTKey.ConnectionString, "")
                HashTableAddOrUpdate(HTKey.ServerLocation, DirectSharedFolder)
                ' A UNC path marks this computer as a client and takes the server name from it:
                ' \\host\share\ splits on the backslash into an empty string, an empty string,
                ' host, share and an empty string, so index 2 is host. A local path marks this
                ' computer as the server.
                If DirectSharedFolder.StartsWith("\\") Then
                    HashTableAddOrUpdate(HTKey.IsServer, False)
                    Dim MachineNames() As String = DirectSharedFolder.Split("\"c)
                    HashTableAddOrUpdate(HTKey.ServerMachineName, MachineNames(2))
                Else
                    HashTableAddOrUpdate(HTKey.IsServer, True)
                    HashTableAddOrUpdate(HTKey.ServerMachineName, My.Computer.Name)
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Parses with a copy of the current culture whose short date pattern is M/d/yyyy, and installs
    ''' that copy as both the culture and the UI culture of the calling thread, where it stays after
    ''' the call. A time written as 10:30:PM is turned into 10:30 PM before parsing; a Nothing
    ''' argument returns the default Date value.
    ''' </summary>
    Public Function CultureDate(ByVal DateValue As String) As Date
        If DateValue Is Nothing Then
            Exit Function
        End If
        Dim cultureInfo As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
        With cultureInfo
            .DateTimeFormat.ShortDatePattern = "M/d/yyyy"
        End With
        System.Threading.Thread.CurrentThread.CurrentUICulture = cultureInfo
        System.Threading.Thread.CurrentThread.CurrentCulture = cultureInfo
        DateValue = DateValue.Replace(":PM", " PM")
        DateValue = DateValue.Replace(":AM", " AM")
        Return Convert.ToDateTime(DateValue, System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat)
    End Function
    ''' <summary>
    ''' The address must be an absolute URI; a relative or malformed one makes the Uri constructor
    ''' throw before the endpoint is changed.
    ''' </summary>
    Public Sub SetEndPointAddress(ByVal Client As TalvoZo.IxrinixService.Service1Client, ByVal ServiceAddrss As String)
        Client.ChannelFactory.Endpoint.Address = New System.ServiceModel.EndpointAddress(New System.Uri(ServiceAddrss, UriKind.Absolute))
    End Sub
    ''' <summary>
    ''' Unzips the GZip bytes into a second memory stream, then deserializes a DataSet from it with
    ''' BinaryFormatter; anything other than a DataSet in the stream makes DirectCast throw.
    ''' </summary>
    Public Function DeCompressDataSet(byteArray As Byte()) As DataSet
        Using memoryStream = New System.IO.MemoryStream(byteArray)
            Using stream As New System.IO.Compression.GZipStream(memoryStream, System.IO.Compression.CompressionMode.Decompress)
                Dim output As New System.IO.MemoryStream
                stream.CopyTo(output)

                Dim binaryFormatter As System.Runtime.Serialization.IFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                ' CopyTo leaves the output stream at its end, so it is rewound, or Deserialize
                ' would find nothing to read.
                output.Position = 0
                Dim obj = DirectCast(binaryFormatter.Deserialize(output), DataSet)

                Return obj
            End Using
        End Using
    End Function
#End Region
#Region "Almost Constants/Structure"

#Region "Enumerations"
''' <summary>
''' VoucherType and TransactionEntry share member names but not numbers, for example Sale is 13 here
''' and 3 there, so a value of one cannot be cast to the other.
''' </summary>
Public Enum VoucherType
    Contra = 1
    CreditNote = 2
    DebitNote = 3
    Journal = 4
    Receipt = 5
    Payment = 6
    PhysicalStock = 7
    ProductionConsumption = 8
    PurchaseOrder = 9
    Purchase = 10
    PurchaseReturn = 11
    SaleOrder = 12
    Sale = 13
    SaleReturn = 14
    StockTransfer = 15
    InventoryOpeningStock = 16
    AccountOpening = 17
End Enum
Public Enum TransactionEntry
    Purchase = 1
    PurchaseReturn = 2
    Sale = 3
    SaleReturn = 4
    OpeningStock = 5
    PurchaseOrder = 6
    SaleOrder = 7
    StockTransfer = 8
    PhysicalStock = 9
    ProductionConsumption = 10
End Enum

''' <summary>
''' No explicit values, so members are numbered in order from Contra 0 to SaleRestaurant 20;
''' inserting a member renumbers every one after it.
''' </summary>
Public Enum MLExportImportDataType
    Contra
    CreditNote
    DebitNote
    Journal
    Payment
    Receipt
    PhysicalStock
    ProductionConsumption
    Purchase
    PurchaseReturn
    Sale
    SaleReturn
    StockTransfer
    OpeningStock
    SaleOrder
    PurchaseOrder
    InventoryMaster
    AccountMaster
    CustomerMaster
    AccountOpening
    SaleRestaurant
End Enum
Public Enum SystemPortType
    SystemCOMPort = 1
    SystemLPTPort = 2
    SystemDefaultPrinter = 3
    SystemDefinedPrinter = 4
End Enum
''' <summary>
''' Date formats take 9 to 11 and time formats 12 and 13, so no number is shared between the two
''' enums.
''' </summary>
Public Enum MainDateFormat
    DateFormat_ddMMyy = 9
    DateFormat_MMddyy = 10
    DateFormat_yyddMM = 11

End Enum
Public Enum MainDateSeparator
    DateFormat_Hyphen = 1
    DateFormat_Slash = 2
    DateFormat_Point = 3

End Enum
Public Enum MainTimeFormat
    TimeFormat_12hrs = 12
    TimeFormat_24hrs = 13
End Enum

Public Enum ListEditor
    SlNo = 0
    Field = 1
    Width = 2
End Enum
#End Region

#Region "Structure for Entry Modules"
Public Enum DateTimeType
    dtCurrentDate
    dtReportDate
    dtFYRange
    dtReportRange
    dtRestaurantRange
    dtTransferRange
    dtExportRange
End Enum
''' <summary>
''' Sale_Return, Purchase and None carry the same numbers as SalesReturn, Purchase and None in
''' OptionResult: 76, 72 and 77.
''' </summary>
Public Enum DefaultScreen
    Sale = 51
    Sale_Return = 76
    Purchase = 72
    Purchase_Return = 123
    Sale_Restaurant = 124
    None = 77
End Enum
Public Enum MonthNameNumber
    dtMonthName
    dtMonthNumber
End Enum
''' <summary>
''' Numbering starts at 2 here, as in CustomerFeedback and Password, not at 0.
''' </summary>
Public Enum RedeemPoint
    CardID = 2
    Customer = 3
    CurrentPoint = 4
    Method = 5
    Point = 6
    CreateLocation = 7
    ModifyLocation = 8
    VoucherDate = 9
End Enum
Public Enum Preview
    PurchasePreview = 1
    PurchaseBarcode = 2
    OpenigStockPreview = 3
    OpenigStockBarcode = 4
    ProductionPreview = 5
    ProductionBarcode = 6
    PurchaseOrderPreview = 7
    PurchaseOrderBarcode = 8
    PurchaseReturnPreview = 9
    SalePreview = 10
    SaleReturnPreview = 11
    AccReceiptPreview = 12
    AccPaymentPreview = 13
    AccContraPreview = 14
    AccJournalPreview = 15
    SaleOrderPreview = 16
    StockTransferPreview = 17
    PhysicalStockPreview = 18
    ProductInfoPreview = 19
    CustomerInfoPreview = 20
    SelectedBarcode = 21
End Enum

Public Enum CustomerFeedback
    Customer = 2
    Type = 3
    Product = 4
    Feedback = 5
End Enum

''' <summary>
''' Runs from 4 to 29 with no gaps.
''' </summary>
Public Enum EntryModule
    DeviceEntry = 4
    PurchaseReference = 5
    PurchaseItem = 6
    PurchaseOtherCharges = 7
    BillReference = 8
    SaleReference = 9
    SaleOtherCharges = 10
    PurchaseReturnReference = 11
    OpeningBalance = 12
    MenuSetup = 13
    ModifierSetup = 14
    PriceList = 15
    ProductRecipe = 16
    SaleReturnReference = 17
    TaxMaster = 18
    MOPEntry = 19
    PurchaseOrderReference = 20
    SaleOrderReference = 21
    POOtherCharges = 22
    SOOtherCharges = 23
    CustomerFeedback = 24
    CustomerRedeemPoint = 25
    PasswordChange = 26
    ListEditor = 27
    StationChange = 28
    AutoImportExport = 29
End Enum
''' <summary>
''' Runs from 0 to 27 with no gaps, in declaration order.
''' </summary>
Public Enum PurchaseItem
    OrderQty = 0
    AlternateQty = 1
    AlterNateUnit = 2
    ConversionFactor = 3
    StockUnit = 4
    RecdQty = 5
    FreeQty = 6
    QtyUnit = 7
    PurchaseRate = 8
    RateUnit = 9
    RatePerQty = 10
    MinusPercent = 11
    PlusPercent = 12
    PurchaseCost = 13
    PurchaseAmt = 14
    MRP = 15
    MarkUp = 16
    Margin = 17
    Discount = 18
    SalePrice = 19
    List1 = 20
    List2 = 21
    List3 = 22
    Field1 = 23
    Field2 = 24
    Field3 = 25
    ChildID = 26
    LocationCode = 27
End Enum
Public Enum PurchaseReference
    Supplier = 1
    SupplierReference = 2
    SupplierDate = 3
    DueDate = 4
    OrderNumber = 5
End Enum

Public Enum SaleReference
    OrderNumber = 1
    CustomerName = 2
    Company = 3
    Address1 = 4
    Address2 = 5
    Address3 = 6
    City = 7
    State = 8
    Country = 9
    Zipcode = 10
    BillReference = 11
    NoOfPerson = 12
End Enum
''' <summary>
''' SaleOtherCharges and OtherCharges share names with different numbers and order: OtherDiscount is
''' 5 here and 2 there, OtherCharges 4 and 3, and OtherCharges skips 6 before Ledger 7.
''' </summary>
Public Enum SaleOtherCharges
    SubTotal = 3
    OtherCharges = 4
    OtherDiscount = 5
    RoundOff = 6
    Total = 7
End Enum
Public Enum ProductRecipe
    SlNo = 0
    Product = 1
    Qty = 2
    Unit = 3
    Cost = 4
    Amount = 5
End Enum
Public Enum PriceList
    SlNo = 0
    Product = 1
    SubGroup = 2
    Brand = 3
    Rate = 4
    DiscPercent = 5
    DiscAmount = 6
    MarkUP = 7
    Margin = 8
    Tax = 9
End Enum
Public Enum ModifierItem
    SlNo = 0
    Product = 1
    SubGroup = 2
    Brand = 3
    Rate = 4
    KOTPrinter = 5
End Enum
Public Enum MenuItem
    SlNo = 0
    Product = 1
    SubGroup = 2
    Brand = 3
    Rate = 4
    KOTPrinter = 5
    Question1 = 6
    Question2 = 7
    Modifier = 8
    AskPrice = 9
    AskQty = 10
    Tax = 11
    MaxQty = 12
End Enum

''' <summary>
''' The member Tax is reached as Tax.Tax.
''' </summary>
Public Enum Tax
    SlNo = 0
    Account = 1
    Tax = 2

End Enum
Public Enum OtherCharges
    SubTotal = 1
    OtherDiscount = 2
    OtherCharges = 3
    RoundOff = 4
    Total = 5
    Ledger = 7
    Narration = 8
End Enum

Public Enum MOP
    SLNO = 0
    Name = 1
    Picture = 2
    Value = 3
End Enum
''' <summary>
''' New is a VB keyword, so its declaration needs the brackets.
''' </summary>
Public Enum Password
    Old = 2
    [New] = 3
    Confirm = 4
End Enum
Public Enum BillRef
    Type = 0
    Name = 1
    Amount = 2
    DrCr = 3
End Enum

Public Enum Station
    StationName = 2

End Enum
Public Enum SoftwareVersion
    Demo12 = 0
    Demo = 1
    Express = 2
    Standard = 3
    Enterprise = 4
End Enum

#End Region

#Region "Structure for Table Option"
''' <summary>
''' Values are explicit and not in numeric order, such as Header1 656 listed before Header 648; the
''' order in the source changes no value, but two members given the same number could not be told
''' apart.
''' </summary>
Public Enum OptionID
    DefaultAccountID = 2
    DefaultWarehouseID = 105
    RoundingLimit = 144
    Menu3ID = 173
    MOP = 228
    EffectiveTime3 = 331
    TIPMOP = 394
    TIPAccountID = 395
    AskBeforeSavingTransaction = 441
    PrintingType = 443
    AutoPrintTransaction = 445
    AutoPreviewTransaction = 447
    SalesOperationType = 452
    CreditSaleLimit = 454
    NoOfPerson = 456
    GeneratePointIfDiscountGiven = 458
    SelectCustomerAtPOS = 462
    AllowNegativeStock = 464
    PrintCoupon = 466
    Menu1ID = 468
    Menu2ID = 470
    PrintKOT = 472
    EffectiveTime1 = 474
    EffectiveTime2 = 475
    AuotFillLastPrice = 476
    AutoFillLastMatrix = 478
    SalePriceRO = 480
    TableSectionID = 482
    PrintSeparator = 484
    SupplierSpecificPR = 486
    ComparePhysicalStockWith = 488
    PhysicalStockInputCategory = 490
    CardDeposit = 492
    CardValidity = 493
    DefaultPriceList = 508
    MiniStatementFormat = 559
    PrintOnRefund = 561
    NumericProductID = 574
    MethodOfCommunication = 576
    AllowModificationAtOtherLocation = 578
    ConsolidateSaleVchToAccount = 580
    DigitAfterDecimalQty = 586
    SkipTender = 601
    DisplayStockCol = 603
    DisplayStockTypeCol = 605
    DisplayWarehousecol = 607
    DisplaySalesPersonCol = 609
    DisplayMRPCol = 611
    DisplayAutoDiscCol = 613
    DisplayManualdiscCol = 615
    DisplayFinalDiscCol = 617
    DisplayTaxNameCol = 619
    DisplayTaxPercCol = 621
    DisplayTaxAmtCol = 623
    ActivatePrepaid = 625
    AutoRoundOff = 627
    AutoPrintBarcode = 629
    Header1 = 656
    Header2 = 657
    Header = 648
    DocumentTitle = 649
    Footer = 650
    FormatFiles = 651
    PrintMultipleFormatAsk = 652
    NoOfCopy = 654
    PrintLogoFileName = 655
    Footer1 = 658
    Footer2 = 659
    PrintMemoTime = 660
    PrintDescription1Line = 662
    PrintItemCode = 664
    PrintItemCodeType = 666
    PrintItemizedDiscount = 668
    PrintItemizedTax = 670
    PrintItemRemarks = 672
    PrintMatrixDetail = 674
    PrintSalesPerson = 676
    PrintSubtotal = 678
    PrintExchangeTotal = 680
    PrintTenderAndReturnAmount = 682
    PrintMOPDetail = 684
    PrintNetSavingOnBill = 686
    PrintTaxAnalysis = 688
    PrintAmountInWord = 690
    PrintGatePass = 692
    PrintEarnedPoint = 694
    PrintTotalPoint = 696
    PrintCustomerName = 698
    PrintCardID = 700
    PrintCustomerAddress = 702
    PrintDeliverydetails = 704
    PrintOrderOfItem = 706
    PrintDecimalPlaceQty = 708
    PrintMemoIDBarcode = 710
    PrintTableNumber = 712
    PrintKOTNumberOnBill = 714
    PrintKOTHeading = 716
    PrintSeparatorOnKOT = 717
    PrintGroupingOn = 719
    PrintSeparatorOnGrouping = 721
    PrintDateTimeOnKOT = 723
    PrintMemoIDOnKOT = 725
    PrintCounterDetailOnCoupon = 727
    NoOfCols = 729
    NoOfLinesAfterPrint = 730
    CutPaperAfterPrint = 731
    OpenDrawer = 733
    PrintLogo = 735
    DisplayMode = 737
    BlinkRate = 739
    NoOfLines = 740
    TotalCharacter = 741
    DecimalInRate = 742
    PrintNumberOfCustomer = 744
    PrintMultipleFormat = 752
    BarcodeHeader = 763
    BarcodeLogoFile = 764
    BarcodeFormatFile = 765
    BarcodeNoOfCopy = 766
    PrintHeaderOption = 783
    AutoFillOrderDetail = 798
    OtherDiscountAccount = 800
    OtherChargesAccount = 802
    RoundOffAccount = 804
    SeparateEntryforOtherDiscAndChgs = 806
    DisplayPurchaseRateColumn = 810
    DisplaySaleRateColumn = 812
    DisplayMRPValueColum = 814
    DisplayPurchaseValueColumn = 816
    DisplaySaleValueColumn = 818
    StockValuationMethod = 852
    StockValuationRate = 854
    StockReportType = 856
    EntryWiseBalance = 859
    IncludeOpeningBalance = 861
    MethodOfBalancing = 863
    PrintVoucherNo = 865
    FilterVoucher = 867
    BillWiseDetails = 869
    ShowCostCenter = 871
    ShowNarration = 873
    ScanField = 888
    Zero = 895
    One = 896
    Two = 897
    Three = 898
    Four = 899
    Five = 900
    Six = 901
    Seven = 902
    Eight = 903
    Nine = 904
    [Decimal] = 905
    AllowExpiredCard = 908

    PrintKOTLocal = 910
    CheckMaxQty = 912
    PrintDecimalQtyKOT = 914
    PrintUnitKOT = 918
    PrintDecimalQtyCoupon = 916
    PrintUnitCoupon = 920

    UseMultiUnit = 922
    PrintVoidItem = 930
    PrintGrouping = 940
    ScanField4Pur = 943

    PrintDateTimeOnCoupon = 944
    PrintTableNumberOnCoupon = 946
End Enum
''' <summary>
''' [False] is 0 and [True] is 1, while CInt(True) in VB is -1, so a Boolean converted to Integer
''' does not give OptionResult.True.
''' </summary>
Public Enum OptionResult
    [False] = 0
    [True] = 1
    Yearly = 17
    Monthly = 18
    Daily = 19
    [Yes] = 57
    [No] = 58
    Ask = 59
    POS = 60
    Windows = 61
    Product = 62
    Customer = 63
    Max = 64
    Min = 65
    Both = 66
    Standard = 67
    Higher = 68
    Lower = 69
    Purchase = 72
    Production = 73
    StockTransfer = 74
    ComputerStock = 75
    SalesReturn = 76
    None = 77
    Department = 78
    Group = 79
    SubGroup = 80
    Brand = 81
    Warn = 96
    [Stop] = 97
    ScanPOS = 98
    TableMode = 99
    QuickMode = 100
    HomeDelivery = 101
    Summary = 102
    Detail = 103
    Sale = 104
    Column = 105
    FRCode = 106
    UPCEAN = 107
    UserDefinedCode = 108
    Horizontal = 109
    Vertical = 110
    Alphabetically = 111
    BinLocation = 112
    Zero = 113
    One = 114
    Two = 115
    Three = 116
    Normal = 117
    Blink = 118
    Reverse = 119
    Blink_Reverse = 120
    Location = 121
    [Option] = 122
    [Single] = 135
    [Double] = 136
    ActualRate = 137
    AverageRate = 138
    LastRate = 139
    CostPrice = 140
    SalePrice = 141
    MRP = 142
    StockStatement = 143
    StockAnalysis = 144
    AllVoucher = 145
    DebitEntryOnly = 146
    CreditEntryOnly = 147
    [Default] = 151
    MatrixList1 = 152
    MatrixList2 = 153
    MatrixList3 = 154
    MatrixField1 = 155
    MatrixField2 = 156
    MatrixField3 = 157
    InventoryFinished = 164
    InventoryRaw = 165
    Supplier = 209
    Principalcompany = 210
End Enum
''' <summary>
''' Numbers jump from 4 to 76 and again from 106 to 124.
''' </summary>
Public Enum OptionType
    VoucherOption = 1
    LocationOption = 2
    UserOption = 3
    PrintOption = 4
    UserOptionReport = 76
    SalesOption = 77
    PrepaidOption = 78
    PurchaseOption = 79
    PurchaseReturnOption = 80
    PhysicalStockOption = 81
    CRMOption = 82
    GlobalOption = 83
    PrintOptionPOS = 84
    PrintOptionWindows = 85
    StockReportOption = 86
    ReceiptVoucherOption = 87
    PaymentVoucherOption = 88
    ReportOption = 89
    ContraVoucherOption = 90
    AccLedgerOption = 91
    AccCashBookOption = 92
    AccBankBookOption = 93
    AccTrialBalanceOption = 94
    AccProfitLossOption = 95
    AccBalanceSheetOption = 96
    AccCashTrialOption = 97
    AccConfirmationOption = 98
    AccDayBookOption = 99
    AccGroupLedgerOption = 100
    AccJournalOption = 101
    AccCostCenterOption = 102
    AccPaymentDueListOption = 103
    AccMoneyReceiptOption = 104
    AccPaymentLetterOption = 105
    JournalVoucherOption = 106
    PrintOptionPurchase = 124
    PrintOptionProduction = 125
    PrintOptionOpeningStock = 126
    PrintOptionPurchaseOrder = 127
    SalesReturnOption = 128
    PrintOptionWindowsSR = 129
    PrintOptionPOSSR = 130
    AccOpeningBalance = 131
    PrintOptionPurchaseReturn = 132
    PrintOptionReceiptVoucher = 133
    PrintOptionPaymentVoucher = 134
    PrintOptionContraVoucher = 135
    PrintOptionJournalVoucher = 136
    OpeningStockEntry = 137
    PurchaseOrderOption = 138
    SaleOrderOption = 139
    StockTransferOption = 140
    PrintOptionSaleOrder = 141
    PrintOptionStockTransfer = 142
    PrintOptionPhysicalStock = 143
    ProductionConsumptionOption = 144
    NumberCode = 145
    PrintOptionPOSSO = 146
    PrintOptionOpeningVoucher = 147
End Enum
Public Enum OptionTypePrint
    Voucher = 0
    Winodow = 1
    OPOS = 2
End Enum

#End Region
#Region "Table Option DataType"
Public Enum TypeOfSale
    NormalSale = 0
    ComplimentarySale = 1
    ManualSale = 2
    ExchangeSale = 3
    RestMenuItem = 4
    RestModifierItem = 5
End Enum
Public Enum RefType
    Advance = 44
    AgainstRef = 45
    NewRef = 46
    OnAccount = 47
End Enum
Public Enum XMLType
    Purchase = 0
    PurchaseReturn = 1
End Enum
Public Enum MopType
    Cash = 1
    CreditSale = 2
    CreditCard = 3
    Due = 4
    CRMPointRedeem = 5
    SalesOrderAdjust = 6
    CreditNoteIssued = 7
    Prepaid = 8
    CreditNoteAdjusted = 9
End Enum
#End Region


#Region "Dropdown Lists"
Public Enum ListType
    Purchase_Product = 1
    Sale_Product = 2
    Product_Product = 3
    Sale_Customer = 4
    Customer_Customer = 5
    Purchase_Supplier = 6
    Voucher_Account = 7
    Menu_Product = 8
    Modifier_Product = 9
    ForcedQuestion_Product = 10
    Recipe_Product = 11
    PriceList_Product = 12
    ChildList_Sale = 13
End Enum
''' <summary>
''' MenuLocation and PriceListLocation are both 6, so they are one value: a Select Case takes the
''' first matching branch, and ToString gives one of the two names.
''' </summary>
Public Enum MList
    Substitute_Product = 1
    ModeOfPayment = 2
    Account = 3
    Group = 4
    Location = 5
    MenuLocation = 6
    PriceListLocation = 6
    PreviewFile = 7
    BarcodeFile = 8
    ForcedQuestion = 9
    ModeOfPaymentSR = 10
    ModeOfPaymentSO = 11
End Enum

''' <summary>
''' Keys of GLOBAL_HashTable. 102 is not used, and the last four members have no explicit value, so
''' they follow PrintFormat 163 as 164 to 167; a new member placed after PrintFormat would shift
''' them.
''' </summary>
Public Enum HTKey
    DateUserDisplay = 1
    DateResult = 2
    DateUserInput = 3
    DateCurrent = 4
    DateBookBegin = 5
    FinancialYear = 6
    DateFrom = 7
    DateTo = 8
    DateRptFrom = 9
    DateRptTo = 10
    DateRFrom = 11
    DateRTo = 12
    TimeRFrom = 13
    TimeRTo = 14
    DateExpFrom = 15
    DateExpTo = 16
    TimeUserInput = 17
    ListSelect = 18
    ListFrom = 19
    ListWhere = 20
    ListOrderBy = 21
    CompanyName = 22
    UserName = 23
    UserID = 24
    ComputerName = 25
    ComputerID = 26
    SessionID = 27
    LastVoucher = 28
    LastSerial = 29
    LastDate = 30
    MLCurrentLocation = 31
    MLDefaultLocation = 32
    MLLocationCode = 33
    WarehouseID = 34
    DBVersion = 35
    LedCash = 36
    LedDueFromCustomer = 37
    LedSale = 38
    LedPurchase = 39
    LedPrepaidCard = 40
    LedSaleReturn = 41
    LedPurchaseReturn = 42
    LedDiscountRecd = 43
    LedComplimentarySale = 44
    LedCreditCardReceivable = 45
    LedDiscountAllowed = 46
    LedCreditNoteIssue = 47
    LedOpeningStock = 48
    AppName = 49
    DateDefaultCentury = 50
    MLModifyLocation = 51
    ConnectionString = 52
    LastTransactionDate = 53
    DatabaseName = 54
    ServerName = 55
    MLCurrentLocationName = 56
    IMUserId = 57
    IMUserPass = 58
    LinkEmailid = 59
    LinkEmailPass = 60
    LinkIncomingServer = 61
    LinkIncomingPort = 62
    LinkOutgoingServer = 63
    linkOutgoingPort = 64
    LinkAuthentication = 65
    MethodOfLink = 66
    ServerLocation = 67
    FTPUser = 68
    FTPPass = 69
    FTPHost = 70
    FTPPort = 71
    FTPAuthentication = 72
    ExportPath = 73
    ImportPath = 74
    LinkUseSSL = 75
    IsServer = 76
    SystemName = 77
    MLIsLinkActive = 78
    GlobalOption = 79
    DigitAfterDecimalRateAndAmount = 80
    DigitAfterDecimalQty = 81
    DigitAfterDecimalPercent = 82
    AllowNegativeStock = 83
    ReceiptVoucherOption = 84
    ContraVoucherOption = 85
    JournalVoucherOption = 86
    PaymentVoucherOption = 87
    PhysicalStockVoucher = 88
    ProductionConsumptionVoucherOption = 89
    PurchaseVoucherOption = 90
    PurchaseReturnVoucherOption = 91
    SaleVoucherOption = 92
    SaleReturnVoucherOption = 93
    StockTransferVoucherOption = 94
    OpeningStockVoucherOption = 95
    SaleOrderVoucherOption = 96
    PurchaseOrderVoucherOption = 97
    AllowNumericProductID = 98
    AllowModificationAtOtherLocation = 99
    POSPrintOption = 100
    WindowsPrintOption = 101
    SelectCustomerOnStart = 103
    VoucherOption = 104
    UserFullName = 105
    HoldTransactionName = 106
    ServerDate = 107
    DefaultScreen = 108
    LoginMode = 109
    StationID = 110
    MainDateFormatID = 111
    MainDateFormat = 112
    MainDateSeperaterID = 113
    MainDateSeperater = 114
    MainDateInputFormat = 115
    MainDateBillFormat = 116
    MainDateDisplayFormat = 117
    MainDateSqlFormat = 118
    MainDateShortFormat = 119
    MainTimeFormatId = 120
    MaintimeFormat = 121
    MainTimeDisplayFormat = 122
    MainTimeInputFormat = 123
    TimeUserDisplay = 124
    DBAuthMode = 125
    DBUserName = 126
    DBPassWord = 127
    BackUpPath = 128
    BackupQuery = 129
    MLReportLocation = 130
    MLReportWarehouse = 131
    MLReportLocationName = 132
    MLReportWarehouseName = 133
    StockReportOption = 134
    AccLedger = 135
    AccJournal = 136
    AccTrialBalance = 137
    AccDayBook = 138
    PriceListID = 139
    NoOfUser = 140
    ApplicationType = 141
    ApplicationDate = 142
    IsActive = 143
    MenuFilter = 144
    BulkDataUpdate = 145
    ChainStore = 146
    AdvancedDataTools = 147
    GraphicalReport = 148
    BusinessIntelligence = 149
    SchemeAndCompaign = 150
    CustomerRelation = 151
    PriceListActivated = 152
    AnalysisReport = 153
    DaysLeft = 154
    SoftwareEdition = 155
    EditionMessage = 156
    LicenseURL = 157
    NumberCode = 158
    ServerMachineName = 159
    ReportName = 160
    UseMultiUnit = 161
    UseMultiUnitTransaction = 162
    PrintFormat = 163
    BarcodePrinterName
    BarcodePortName
    BarcodePort
    BarcodeStationName

End Enum
Public Enum HTUserRights
    Add = 1
    Modify = 2
    Delete = 3
    [Yes] = 4
    [No] = 5
    View = 6
    Print = 7
    DesignationID = 8
    BackDays = 9
    PostDays = 10
End Enum
#End Region

#Region "Report"
''' <summary>
''' No explicit values, so Ledger is 0 and each member is one more than the one before; reordering
''' renumbers them.
''' </summary>
Public Enum ReportType
    Ledger
    TrialBalance
    DailyTransactionSheet
    CashBook
    BankBook
    Journal
    DayBook
    FundMovement
    GroupOfLedger
    CostCenter
    ProfitAndLoss
    BalanceSheet
    BillReference
    CustomerList
    BDayADayList
    SalesProduct
    SalesKOT
    SalesCancellation
    AuditReport
    ActivityReport
    TaxReport
    DayEndReport
    MLStatus
    PhysicalStockProduct
    ProdConsProduct
    PurchaseOrderProduct
    PurchaseProduct
    PurchaseReturnProduct
    SaleOrderPayment
    SaleOrderProduct
    SalePayment
    SaleProduct
    SaleReturnPayment
    SaleReturnProduct
    StockTransferProduct
    OpeningProduct
    SaleKOT
    SaleCancellationReason
    StockLedger
    LengthOfSeating
    DailyCollection
    Profitability
    MarginMix
    TopPurchaseItem
    TopPurchaseItemClassified
    TopSoldItem
    TopSoldItemClassified
    InventoryMarginMix
End Enum
''' <summary>
''' Detail is 0 and Summary 1 here, while OptionResult gives Summary 102 and Detail 103, so the same
''' names differ in both number and order.
''' </summary>
Public Enum ReportFunction
    Detail
    Summary
    Expand
    Collapse
    Print
    SaveView
    LoadView
    Options
    Location
    Warehouse
    OtherReport
    ItemDetail
    ItemSummary
    SelectAccount
    SelectGroup
    LedgerSelect
    TrialBalanceSelect
    BestFit
    PaymentReport
    TaxSummary
    TaxPurchase
    TaxSale
    CustomerStatement
    CustomerBarcode
    AccountConfirmation
    PaymentReminder
    CustomerBarcodeDesigner
    DefaultView
    Adjusted
    Unadjusted
    Both
    Transfer
    BarcodePrint
    ProductDiagnostic
    ScanProduct
    Analysis
    Collection
    MOPSummary
    SalesReport
    StockReport
    Chart
    SaveChartLayout
    LoadChartLayout
    DefaultChartLayout
    TopBottomNumber
    Quantity
    Amount
    Top
    Bottom
    ReNumber
End Enum
Public Enum AlterType
    AddQty
    LessQty
    RateChange
    SalesPerson
    Complimentary
    Exchange
    DeliveryDetail
    ProductInfo
    HoldTransaction
    RetrieveTransaction
    ManualDiscount
    Production
    Consumption
    PriceList
End Enum


Public Enum FlexGridCellAlignStyle
    StyleLeft
    StyleCenter
    StyleRight
End Enum
''' <summary>
''' TextAlign numbers Left, Right, Center as 0, 1, 2, while FlexGridCellAlignStyle numbers Left,
''' Center, Right that way, so casting between them by number turns Center into Right.
''' </summary>
Public Enum TextAlign
    Left = 0
    Right = 1
    Center = 2
End Enum
#End Region
#End Region
End Module
