' Common ground of the HTML reports: builds the page, hands it to a browser and keeps the HTML it showed.
Imports System.Net

Public MustInherit Class TTHTMLReport

    Private _html As String = String.Empty

    ''' <summary>The HTML of the last report InitiateReport built.</summary>
    Public ReadOnly Property HTML As String
        Get
            Return _html
        End Get
    End Property

    ''' <summary>Builds the report and loads it into the browser; the caller goes on from DocumentCompleted. With bPrint the browser prints it once loaded.</summary>
    Public Sub InitiateReport(ByVal browser As WebBrowser, ByVal bPrint As Boolean)
        Dim sb As New StringBuilder
        sb.AppendLine("<!DOCTYPE html>")
        sb.AppendLine("<html><head><meta http-equiv=""content-type"" content=""text/html;charset=utf-8"" />")
        sb.AppendLine("<title>" & Encode(Title) & "</title>")
        sb.AppendLine("<style>body{font-family:Tahoma,Arial;font-size:12px;} table{border-collapse:collapse;margin-bottom:12px;} th,td{border:1px solid #bbb;padding:3px 6px;text-align:left;vertical-align:top;} .correct{color:green;font-weight:bold;} .page{page-break-after:always;}</style>")
        sb.AppendLine("</head><body>")
        BuildBody(sb)
        sb.AppendLine("</body></html>")
        _html = sb.ToString
        If bPrint Then AddHandler browser.DocumentCompleted, AddressOf PrintWhenLoaded
        browser.DocumentText = _html
    End Sub

    Private Sub PrintWhenLoaded(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs)
        Dim browser As WebBrowser = DirectCast(sender, WebBrowser)
        RemoveHandler browser.DocumentCompleted, AddressOf PrintWhenLoaded
        browser.Print()
    End Sub

    Public MustOverride ReadOnly Property Title As String

    Protected MustOverride Sub BuildBody(ByVal sb As StringBuilder)

    Public Overrides Function ToString() As String
        Return Title
    End Function

    Protected Shared Function Encode(ByVal text As String) As String
        Return WebUtility.HtmlEncode(If(text, String.Empty))
    End Function

    Protected Shared Function Percent(ByVal fraction As Double) As String
        Return FormatNumber(fraction * 100, 2) & "%"
    End Function

    ''' <summary>A table row of cells already made HTML; header cells when bHeader.</summary>
    Protected Shared Sub AppendRow(ByVal sb As StringBuilder, ByVal bHeader As Boolean, ParamArray cells() As String)
        Dim tag As String = If(bHeader, "th", "td")
        sb.Append("<tr>")
        For Each cell In cells
            sb.Append("<" & tag & ">" & cell & "</" & tag & ">")
        Next
        sb.AppendLine("</tr>")
    End Sub

End Class
