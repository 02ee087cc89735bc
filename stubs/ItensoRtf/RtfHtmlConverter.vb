' Stands in for the RTF-to-HTML converter of the Itenso.Rtf library (third-party, not served): hands the conversion on to RtfPipe.
Imports System.Net

Namespace Itenso.Rtf.Converter.Html
    ''' <summary>Parts of the HTML page to write.</summary>
    <Flags()> Public Enum RtfHtmlConvertScope
        None = 0
        Document = 1
        Html = 2
        Head = 4
        Body = 8
        Content = 16
        All = 31
    End Enum

    Public Class RtfHtmlConvertSettings
        Public ReadOnly ImageAdapter As IRtfVisualImageAdapter
        Public Property CharacterSet As String = "UTF-8"
        Public Property Title As String
        ''' <summary>Put before each image file name in the img src.</summary>
        Public Property ImagesPath As String
        Public Property IsShowHiddenText As Boolean
        Public Property UseNonBreakingSpaces As Boolean
        Public Property ConvertScope As RtfHtmlConvertScope = RtfHtmlConvertScope.All
        Public ReadOnly Property StyleSheetLinks As New List(Of String)
        Public Property ConvertVisualHyperlinks As Boolean
        Public Property VisualHyperlinkPattern As String = "[a-zA-Z][a-zA-Z0-9+.-]*://[^\s<>""&]+"
        ''' <summary>Replacements for special characters, e.g. "EnDash=-,EmDash=--".</summary>
        Public Property SpecialCharsRepresentation As String
        Public Sub New(ByVal adapter As IRtfVisualImageAdapter)
            ImageAdapter = adapter
        End Sub
    End Class

    Public Class RtfHtmlConverter
        Private Shared ReadOnly SpecialChars As New Dictionary(Of String, String) From {{"EnDash", ChrW(&H2013)}, {"EmDash", ChrW(&H2014)}}
        Private ReadOnly m_Document As IRtfDocument
        Private ReadOnly m_Settings As RtfHtmlConvertSettings

        Public Sub New(ByVal document As IRtfDocument, ByVal settings As RtfHtmlConvertSettings)
            m_Document = document
            m_Settings = settings
        End Sub

        Public Function Convert() As String
            ' Itenso.Rtf's converter renders HTML from the interpreted document; this stub instead
            ' converts the root group's raw RTF text with RtfPipe, so the document passed in only
            ' supplies that text.
            Dim sRtf As String = m_Document.Root.Text
            ' RtfPipe leaves hidden (\v) text out, so it is shown by dropping those control words first.
            If m_Settings.IsShowHiddenText Then sRtf = Regex.Replace(sRtf, "\\v0?(?![a-zA-Z0-9-]) ?", "")
            Dim iIndex As Integer = 0
            Dim oPipe As New RtfPipe.RtfHtmlSettings()
            oPipe.ImageUriGetter = Function(picture As RtfPipe.Picture) As String
                                       iIndex += 1
                                       Return m_Settings.ImagesPath & m_Settings.ImageAdapter.ResolveFileName(iIndex)
                                   End Function
            Dim sContent As String = RtfPipe.Rtf.ToHtml(sRtf, oPipe)
            ' RtfPipe wraps everything in one div with the default font: the body takes its style, so paragraphs and tables are the body's children.
            Dim sBodyStyle As String = ""
            Dim oWrap As Match = Regex.Match(sContent, "^<div( style=""[^""]*"")?>(.*)</div>$", RegexOptions.Singleline)
            If oWrap.Success Then
                sBodyStyle = oWrap.Groups(1).Value
                sContent = oWrap.Groups(2).Value
            End If
            sContent = Regex.Replace(sContent, ">([^<]+)<", Function(m As Match) ">" & ConvertText(m.Groups(1).Value) & "<")

            Dim eScope As RtfHtmlConvertScope = m_Settings.ConvertScope
            Dim sb As New StringBuilder()
            If eScope.HasFlag(RtfHtmlConvertScope.Document) Then sb.AppendLine("<!DOCTYPE html>")
            If eScope.HasFlag(RtfHtmlConvertScope.Html) Then sb.AppendLine("<html>")
            If eScope.HasFlag(RtfHtmlConvertScope.Head) Then
                sb.AppendLine("<head>")
                sb.AppendLine("<meta http-equiv=""Content-Type"" content=""text/html; charset=" & m_Settings.CharacterSet & """>")
                If m_Settings.Title IsNot Nothing Then sb.AppendLine("<title>" & WebUtility.HtmlEncode(m_Settings.Title) & "</title>")
                For Each sLink As String In m_Settings.StyleSheetLinks
                    sb.AppendLine("<link rel=""stylesheet"" type=""text/css"" href=""" & WebUtility.HtmlEncode(sLink) & """>")
                Next
                sb.AppendLine("</head>")
            End If
            If eScope.HasFlag(RtfHtmlConvertScope.Body) Then sb.AppendLine("<body" & sBodyStyle & ">")
            If eScope.HasFlag(RtfHtmlConvertScope.Content) Then sb.AppendLine(sContent)
            If eScope.HasFlag(RtfHtmlConvertScope.Body) Then sb.AppendLine("</body>")
            If eScope.HasFlag(RtfHtmlConvertScope.Html) Then sb.AppendLine("</html>")
            Return sb.ToString()
        End Function

        ''' <summary>Applies the text settings to one run of text between tags.</summary>
        Private Function ConvertText(ByVal sText As String) As String
            For Each sPair As String In (m_Settings.SpecialCharsRepresentation & "").Split(","c)
                Dim saPair() As String = sPair.Split("="c)
                If saPair.Length = 2 AndAlso SpecialChars.ContainsKey(saPair(0).Trim()) Then sText = sText.Replace(SpecialChars(saPair(0).Trim()), saPair(1))
            Next
            If m_Settings.UseNonBreakingSpaces Then sText = sText.Replace(" ", "&nbsp;")
            If m_Settings.ConvertVisualHyperlinks Then sText = Regex.Replace(sText, m_Settings.VisualHyperlinkPattern, "<a href=""$0"">$0</a>")
            Return sText
        End Function
    End Class
End Namespace
