''' <summary>
''' Orders the spool files oldest first, so the jobs print in the order the tills wrote them.
''' </summary>
Public Class clsCompareFileInfo
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Return DateTime.Compare(CType(x, IO.FileInfo).CreationTime, CType(y, IO.FileInfo).CreationTime)
    End Function
End Class
