' Extension helpers that turn alignment and font enum values into CSS class names, prepare text
' for HTML output, and search or edit strings. The members share no state, and each one works only
' on its arguments.
Imports System.Runtime.CompilerServices
Module Extentions
    ''' <summary>
    ''' Maps each of the three alignments to a CSS class name. Any other value falls to Case Else
    ''' and yields an empty string, so callers get no class rather than an error.
    ''' </summary>
    <Extension()>
    Public Function GetCssClass(alignment As Opos2Html.Alignment) As String
        Select Case alignment
            Case Opos2Html.Alignment.Center
                Return "text-center"
            Case Opos2Html.Alignment.Right
                Return "text-right"
            Case Opos2Html.Alignment.Left
                Return "text-left"
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Font version of the alignment mapping, with the same empty-string result for values outside
    ''' the three listed cases.
    ''' </summary>
    <Extension()>
    Public Function GetCssClass(font As Opos2Html.Font) As String
        Select Case font
            Case Opos2Html.Font.Bold
                Return "text-bold"
            Case Opos2Html.Font.DoubleWidth
                Return "text-double-width"
            Case Opos2Html.Font.Normal
                Return "text-normal"

            Case Else
                Return ""
        End Select
    End Function

    <Extension()>
    Public Function GetHtmlEncoded(text As String) As String
        ' Encoding runs first so the ampersand of &nbsp; is not encoded again. Spaces become
        ' &nbsp; so runs of spaces survive HTML whitespace collapsing: "a  b" gives
        ' "a&nbsp;&nbsp;b".
        Return Web.HttpUtility.HtmlEncode(text).Replace(" ", "&nbsp;")
    End Function
    ''' <summary>
    ''' Collects the start positions of non-overlapping matches. After each hit the search resumes
    ''' past the whole match, so "aaaa" searched for "aa" gives 0 and 2, not 0, 1 and 2. An empty
    ''' list means there was no match.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function AllIndexesOf(ByVal sourceString As String, ByVal searchstring As String) As List(Of Integer)
        Dim indexes As New List(Of Integer)
        Dim searchIndex As Integer = sourceString.IndexOf(searchstring)
        Do Until searchIndex = -1
            indexes.Add(searchIndex)
            searchIndex = sourceString.IndexOf(searchstring, searchIndex + searchstring.Length)
        Loop
        Return (indexes)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function ReplaceLastOccurrence(ByVal Source As String, ByVal Find As String, ByVal Replace As String) As String
        Dim place As Integer = Source.LastIndexOf(Find)
        ' When Find does not occur Source comes back unchanged.
        If place = -1 Then Return Source
        ' Only the last match is replaced: "a-b-c" with "-" and "+" gives "a-b+c".
        Dim output As String = Source.Remove(place, Find.Length).Insert(place, Replace)
        Return output
    End Function
End Module
