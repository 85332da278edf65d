Imports System.Text.RegularExpressions

''' <summary>
''' Turns OPOS spool text into an HTML page. Each line becomes a block whose classes come from the
''' escapes in it: ESC|lA ESC|cA ESC|rA for the alignment, ESC|bC ESC|2C for the font and ESC|N
''' back to normal. Like on a receipt printer, each line starts left-aligned in the normal font.
''' Other ESC| sequences, such as the paper cut ESC|fP, are dropped.
''' </summary>
Public Class Opos2Html
    Public Enum Alignment
        Left
        Center
        Right
    End Enum

    Public Enum Font
        Normal
        Bold
        DoubleWidth
    End Enum

    Private Const strStyle As String = "body{font-family:monospace}div{white-space:pre;min-height:1em}" &
        ".text-left{text-align:left}.text-center{text-align:center}.text-right{text-align:right}" &
        ".text-normal{font-weight:normal}.text-bold{font-weight:bold}" &
        ".text-double-width{width:50%;transform:scaleX(2);transform-origin:left}"

    Public Shared Function Convert(ByVal strOposText As String) As String
        Dim sbHtml As New System.Text.StringBuilder("<!DOCTYPE html>" & vbLf & "<html><head><meta charset=""utf-8""><style>" & strStyle & "</style></head><body>" & vbLf)
        For Each strLine As String In strOposText.Replace(vbCr, "").Split(CChar(vbLf))
            Dim etAlignment As Alignment = Alignment.Left
            Dim etFont As Font = Font.Normal
            Dim strText As String = Regex.Replace(strLine, ChrW(27) & "\|[^A-Z]*[A-Z]",
                Function(m As Match)
                    Select Case m.Value
                        Case OPOS_LeftAlign : etAlignment = Alignment.Left
                        Case OPOS_CenterAlign : etAlignment = Alignment.Center
                        Case OPOS_RightAlign : etAlignment = Alignment.Right
                        Case OPOS_FontBold : etFont = Font.Bold
                        Case OPOS_FontDblWidth : etFont = Font.DoubleWidth
                        Case OPOS_RefreshCommand
                            etAlignment = Alignment.Left
                            etFont = Font.Normal
                    End Select
                    Return ""
                End Function)
            sbHtml.Append("<div class=""" & etAlignment.GetCssClass() & " " & etFont.GetCssClass() & """>" & strText.GetHtmlEncoded() & "</div>" & vbLf)
        Next
        Return sbHtml.Append("</body></html>" & vbLf).ToString
    End Function
End Class
