Namespace My
    ''' <summary>
    ''' The compiler's My template (MyType WindowsForms) gives the program its Sub Main, which runs
    ''' this application; frmMain is its main form.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            ' Mono's WCF client ends a call to the Ixrinix service (direct mode) through the thread's
            ' SynchronizationContext, which the UI thread, waiting for that call, never serves: it hung.
            ' Without the WinForms context on the UI thread the call ends on a pool thread.
            System.Windows.Forms.WindowsFormsSynchronizationContext.AutoInstall = False
            Me.MainForm = Global.TalvoZo.frmMain
        End Sub
    End Class
End Namespace
