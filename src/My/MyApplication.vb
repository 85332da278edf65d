Namespace My
    ''' <summary>
    ''' The compiler's My template (MyType WindowsForms) gives the program its Sub Main, which runs
    ''' this application; frmMain is its main form.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.TalvoZo.frmMain
        End Sub
    End Class
End Namespace
