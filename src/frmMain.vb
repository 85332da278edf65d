Public Class frmMain
    ''' <summary>
    ''' Reads the config and the shop database (GetHashData) and this station's barcode printer,
    ''' then starts the poll timer.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetHashData()
        SetBarcodeDetails(GLOBAL_HashTable(HTKey.SystemName).ToString)
        Me.Text = GLOBAL_HashTable(HTKey.AppName)
        lblAppName.Text = GLOBAL_HashTable(HTKey.AppName)
        TimerPrint.Start()
    End Sub

    ''' <summary>
    ''' A tick is 100 ms, so the print error dialog's 1 Min (600) and 5 Min (3000) hold the scans back
    ''' for that long. TimerOnOff is off while a scan runs, so the ticks that a modal dialog lets
    ''' through do not start another one.
    ''' </summary>
    Private Sub TimerPrint_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerPrint.Tick
        If TimerOnOff = False Then Exit Sub
        If ErrorTimerCount < ErrorTimerTop Then
            ErrorTimerCount = ErrorTimerCount + 1
            Exit Sub
        End If
        TimerOnOff = False
        Try
            KOTPrintFromFile()
            ' BarcodePrintFromFile always ends with ErrorTimerTop = 0, so it runs only when the KOT
            ' scan asked for no delay.
            If ErrorTimerTop = 0 Then
                BarcodePrintFromFile()
            End If
        Finally
            TimerOnOff = True
        End Try
    End Sub
End Class
