''' <summary>
''' Shows a message form in one of two layouts, chosen by OpenType and Me.Tag, which must both be
''' set before the form is shown. Mode 0 splits a tilde-separated Tag into caption, image, message,
''' button set and description, then reports the clicked button's Tag through GLOBAL_iMsgBoxResult.
''' Mode 1 is a print-failure prompt with delay buttons and a countdown timer that closes the form
''' by itself. The button handlers also handle OpenType 2 to 4 with fixed results or an application
''' exit. Closing stops the timer and resets the shared AutoCounter to 5.
''' </summary>
Public Class frmMessageBox
    ''' <summary>
    ''' Set from the fourth Tag field in SetControlsProperties; it decides which buttons appear and
    ''' which results they carry.
    ''' </summary>
    Dim etMessageBoxType As MessageBoxType
    ''' <summary>
    ''' Shown only builds a layout for 0 and 1; values 2, 3 and 4 change only what the buttons do.
    ''' </summary>
    Public OpenType As Integer = 0
    ''' <summary>
    ''' Used only by lblCaption_Paint to draw the caption text.
    ''' </summary>
    Dim topFont As New Font("Arial", 10, FontStyle.Regular)
    Dim detailFont As New Font("Arial", 8, FontStyle.Regular)

    Private Sub frmMessageBox_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '> Stop/Disable the timer... 
        TimerNow.Stop()
        ' Stopping here keeps Tick from firing against a closed form, and resetting the counter
        ' makes the next print-error prompt start again from 5.
        TimerNow.Enabled = False
        '> Reset AutoCounter...
        MdlPrint1.AutoCounter = 5

    End Sub

    Private Sub frmMessageBox_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' Any other OpenType keeps the designer layout and only gets the title below.
        If OpenType = 1 Then
            Me.TopMost = True
            CreateErrorMessage()
            Me.Focus()
        ElseIf OpenType = 0 Then
            SetControlsProperties()
        End If

        ' Set after the layout for every mode.
        Me.Text = GLOBAL_HashTable(HTKey.AppName)
    End Sub

    Private Sub frmMessageBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' Clipboard failures on Ctrl+C are swallowed, so the key press never raises an error.
        Try
            '> Escape closes the message box...
            If e.KeyValue = Keys.Escape Then
                ' Escape only closes a mode 0 box, reporting 1000 instead of a button Tag; in
                ' other modes it does nothing.
                If OpenType = 0 Then
                    GLOBAL_iMsgBoxResult = 1000
                    Me.Close()
                End If
            ElseIf e.KeyCode = Keys.C And e.Control = True Then
                '> CTRL+C on Error Message...
                Clipboard.SetText("Source: SyveRio® FusionERP 8" & vbCrLf & _
                                  "-------------------------" & vbCrLf & _
                                  "Message: " & lblMessage.Text & vbCrLf & _
                                  "Description: " & lblMessage.Tag, TextDataFormat.Text)
            End If
        Catch ex As Exception
            ' Suppress Error
        End Try
    End Sub

    Private Sub frmMessageBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TransparencyKey = Color.Empty
        lblCaption.BackColor = Color.FromArgb(255, 204, 143)
        ' A zero-length link area means no text acts as a link until CreateErrorMessage sets one.
        lblMessage.LinkArea = New System.Windows.Forms.LinkArea(1, 0)
    End Sub

    Private Sub CreateErrorMessage()
        Dim NewStart As Integer = 0
        lblCaption.Top = 0
        lblCaption.Width = Me.Width
        picDisplay.Top = lblCaption.Top + lblCaption.Height + 10
        lblMessage.Left = (2 * 60) + 15
        cmdButton1.Visible = False
        cmdButton2.Visible = False
        cmdButton3.Visible = False
        cmdButton4.Visible = False
        Dim sCode As String  '> Input format is "PRINTER ~ TOTAL JOBS PENDING"...
        sCode = Me.Tag
        '> Assign Elements...
        lblCaption.Text = ""


        If sCode <> "" Then

            ' Tag fields 1 and 2 are the printer and the pending count. For example, "P1~3" gives
            ' "Unable to Print with P1" and "Total job pending :3"; an empty first field drops
            ' "with".
            lblMessage.Text = IIf(FindCodeAtPosition(sCode, "~", 1) = "", _
                                  "Unable to Print", _
                                  "Unable to Print with " & FindCodeAtPosition(sCode, "~", 1)) & vbNewLine & _
                                  "Total job pending :" & FindCodeAtPosition(sCode, "~", 2) & vbNewLine & vbNewLine & "Please check Error Log for Details"
        
        End If
        
        ' InStr is 1-based but LinkArea is 0-based, hence NewStart - 1, and 9 is the length of
        ' "Error Log". If the phrase starts at character 50, the link covers indexes 49 to 57.
        If InStr(lblMessage.Text, "Error Log") > 0 Then
            NewStart = InStr(lblMessage.Text, "Error Log")
            lblMessage.LinkArea = New System.Windows.Forms.LinkArea(NewStart - 1, 9)
        End If

        picDisplay.Width = 45
        picDisplay.Height = 45
        ' A sixth of the form width, so a 420-pixel form puts the first button at 70; the other
        ' two follow with 30-pixel gaps.
        cmdButton1.Left = ((Me.Width / 2) / 3)
        cmdButton2.Left = cmdButton1.Left + cmdButton1.Width + 30
        cmdButton3.Left = cmdButton2.Left + cmdButton2.Width + 30
       
        ' Now, 1 Min and 5 Min map to ErrorTimerTop values of 0, 600 and 3000 in the click
        ' handlers.
        cmdButton1.Text = "Now"
        cmdButton2.Text = "1 Min"
        cmdButton3.Text = "5 Min"
        cmdButton1.Visible = True
        cmdButton2.Visible = True
        cmdButton3.Visible = True
        cmdButton1.Focus()
        '> Auto Print...
        lblAuto.Left = cmdButton1.Left
        If OpenType = 1 Then
            '> In seconds...
            TimerNow.Enabled = True
            TimerNow.Start()
        End If


    End Sub

    ''' <summary>
    ''' Tag format is given below; the fourth field picks the button set, and the fifth is kept in
    ''' lblMessage.Tag for Ctrl+C.
    ''' </summary>
    Private Sub SetControlsProperties()

        lblCaption.Top = 0
        lblCaption.Width = Me.Width
        Me.BackColor = Color.FromArgb(225, 225, 225)
        picDisplay.Top = lblCaption.Top + lblCaption.Height + 10
        lblMessage.Left = (2 * 60) + 15
        cmdButton1.Visible = False
        cmdButton2.Visible = False
        cmdButton3.Visible = False
        cmdButton4.Visible = False

        Dim sCode As String ' Input format is "CAPTION ~ BITMAP PATH ~ MESSAGE ~ TYPE OF ERROR ~ DESCRIPTION"
        sCode = Me.Tag
        '> Assign Elements
        Dim iType As Integer
        Dim sBmp As String

        lblCaption.Text = FindCodeAtPosition(sCode, "~", 1)
        sBmp = FindCodeAtPosition(sCode, "~", 2)
        lblMessage.Text = FindCodeAtPosition(sCode, "~", 3)
        ' Val gives 0 for an empty or non-numeric field, and that 0 goes through the Select below
        ' like any other value.
        iType = Val(FindCodeAtPosition(sCode, "~", 4))
        lblMessage.Tag = FindCodeAtPosition(sCode, "~", 5)
        etMessageBoxType = iType

        If Trim(sBmp) <> "" Then
            ' An image gets a larger 116x104 picture box; with no path the box stays at 45x45.
            picDisplay.Load(sBmp)
            picDisplay.Width = 116
            picDisplay.Height = 104
        Else
            picDisplay.Width = 45
            picDisplay.Height = 45
        End If

        '> Buttons of the MessageBoxType, each with its text and its result as Tag...
        Dim arrResults() As fusMessageBoxResult
        ' No set has more than three results, so cmdButton4 is never made visible here.
        Select Case etMessageBoxType
            Case MessageBoxType.fusYesNo : arrResults = {fusMessageBoxResult.fusYes, fusMessageBoxResult.fusNo}
            Case MessageBoxType.fusAbortRetryIgnore : arrResults = {fusMessageBoxResult.fusAbort, fusMessageBoxResult.fusRetry, fusMessageBoxResult.fusIgnore}
            Case MessageBoxType.fusShutdownExitCancel : arrResults = {fusMessageBoxResult.fusShutdown, fusMessageBoxResult.fusExit, fusMessageBoxResult.fusCancel}
            Case MessageBoxType.fusConfigureLocate : arrResults = {fusMessageBoxResult.fusConfigure, fusMessageBoxResult.fusLocate}
            Case MessageBoxType.fusOKCancel : arrResults = {fusMessageBoxResult.fusOK, fusMessageBoxResult.fusCancel}
            Case MessageBoxType.fusExitOnly : arrResults = {fusMessageBoxResult.fusExit}
            Case MessageBoxType.fusOkExit : arrResults = {fusMessageBoxResult.fusOK, fusMessageBoxResult.fusExit}
            Case Else : arrResults = {fusMessageBoxResult.fusOK}
        End Select
        Dim arrButtons() As Button = {cmdButton1, cmdButton2, cmdButton3, cmdButton4}
        ' In the order of fusMessageBoxResult.
        Dim arrTexts() As String = {msg_strOK, msg_strYes, msg_strNo, msg_strAbort, msg_strRetry, msg_strIgnore, msg_strShutdown, msg_strExit, msg_strCancel, msg_strConfigure, msg_strLocate}
        For i As Integer = 0 To arrResults.Length - 1
            arrButtons(i).Text = arrTexts(arrResults(i))
            ' The Tag holds the result that the click handler copies into GLOBAL_iMsgBoxResult in
            ' mode 0.
            arrButtons(i).Tag = arrResults(i)
            arrButtons(i).Visible = True
        Next
        cmdButton1.Focus()

    End Sub

    Private Sub cmdButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdButton1.Click
        '> Set Result of messagebox...
        If OpenType = 0 Then
            GLOBAL_iMsgBoxResult = cmdButton1.Tag
            Close()
        ElseIf OpenType = 1 Then    'Error
            ' "Now" sets ErrorTimerTop to 0 and leaves KOTOnOff unchanged, unlike the delayed
            ' choices.
            ErrorTimerTop = 0
            ErrorTimerCount = 0
            Close()
        ElseIf OpenType = 2 Then    'Confirm
            GLOBAL_iMsgBoxResult = 1    'YES
            Close()
        ElseIf OpenType = 3 Then    'Search
            GLOBAL_iMsgBoxResult = 1
            Close()
        ElseIf OpenType = 4 Then    'End App
            ' A client checks that the server answers a ping within 1000 ms and then runs a query
            ' on it. Any failure is ignored, and the form closes either way.
            If GLOBAL_HashTable(HTKey.IsServer) = False Then
                Dim cmdNew As SqlClient.SqlCommand
                Try
                    If My.Computer.Network.Ping(GLOBAL_HashTable(HTKey.ServerMachineName), 1000) Then
                        cmdNew = New SqlClient.SqlCommand("Select * from server", New SqlClient.SqlConnection(GLOBAL_HashTable(HTKey.ConnectionString)))
                        cmdNew.Connection.Open()
                        cmdNew.ExecuteNonQuery()
                        cmdNew.Connection.Close()
                    End If

                Catch ex As Exception
                    'Supress this...
                Finally
                    ' cmdNew stays Nothing when the ping fails or throws, so disposal only runs
                    ' when a command was created.
                    If cmdNew IsNot Nothing Then
                        cmdNew.Connection.Dispose()
                        cmdNew.Dispose()
                    End If
                End Try
            End If
            'Terminate Application...
            Close()


        End If
    End Sub

    ''' <summary>
    ''' In mode 4 this button ends the whole process at once instead of closing the form.
    ''' </summary>
    Private Sub cmdButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdButton2.Click
        '> Set Result of messagebox...
        If OpenType = 0 Then
            GLOBAL_iMsgBoxResult = cmdButton2.Tag
            Close()
        ElseIf OpenType = 1 Then    'Error
            ErrorTimerTop = 600
            ErrorTimerCount = 0
            KOTOnOff = True
            Close()
        ElseIf OpenType = 2 Then    'Confirm
            GLOBAL_iMsgBoxResult = 0    'NO
            Close()

        ElseIf OpenType = 3 Then    'Search
            GLOBAL_iMsgBoxResult = 0
            Close()
        ElseIf OpenType = 4 Then    'End App
            End
        End If


    End Sub

    Private Sub cmdButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdButton3.Click
        '> Set Result of messagebox...
        If OpenType = 0 Then
            GLOBAL_iMsgBoxResult = cmdButton3.Tag
            Close()
        ElseIf OpenType = 1 Then    'Error
            ErrorTimerTop = 3000
            ErrorTimerCount = 0
            KOTOnOff = True
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Only mode 0 uses a fourth button; in every other mode a click does nothing.
    ''' </summary>
    Private Sub cmdButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdButton4.Click
        '> Set Result of messagebox...
        If OpenType = 0 Then
            GLOBAL_iMsgBoxResult = cmdButton4.Tag
            Close()
        End If
    End Sub

    Private Sub lblMessage_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblMessage.LinkClicked
        '> Clicking the "Error Log" opens the log file...
        '> Check for log file...
        If fsoFile.FileExists(My.Application.Info.DirectoryPath & "\Error.Log") Then
            ' Opens the log with the program the system has set for that file type.
            Process.Start(My.Application.Info.DirectoryPath & "\Error.Log")
        End If
    End Sub

    Private Sub lblCaption_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles lblCaption.Paint

        Dim g As Graphics = e.Graphics
        ' Both gradient colours are transparent, so the fill leaves the label's own background
        ' showing.
        Dim linGrBrush As New Drawing2D.LinearGradientBrush(New Point(0, 10), New Point(10, 20), Color.Transparent, Color.Transparent)
        Dim brCaption As New SolidBrush(lblCaption.ForeColor)

        g.FillRectangle(linGrBrush, lblCaption.ClientRectangle)
        ' The x offsets 1, 59 and 72 are fixed pixel positions chosen for these fonts, placing the
        ' mark right after the first word.
        g.DrawString("SyveRio", Me.topFont, brCaption, 1, 6)
        g.DrawString("®", Me.detailFont, brCaption, 59, 5)
        g.DrawString("FusionERP 8", Me.topFont, brCaption, 72, 6)
        linGrBrush.Dispose()
        brCaption.Dispose()

    End Sub

    Private Sub TimerNow_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerNow.Tick
        If OpenType = 1 Then
            ' The label shows the count before it is decremented, so from 5 it shows 5 down to 0
            ' over six ticks. The form closes when the count reaches -1.
            lblAuto.Text = "Print Failed. Reprinting in " & AutoCounter & " sec"

            AutoCounter = AutoCounter - 1
            If (AutoCounter = -1) Then
                TimerNow.Stop()
                TimerNow.Enabled = False
                AutoCounter = 5
                ErrorTimerTop = 0
                ErrorTimerCount = 0
                ' An automatic close sets the same ErrorTimerTop of 0 as pressing "Now".
                Me.Close()
            End If
        Else
            lblAuto.Text = ""
        End If
    End Sub
End Class
