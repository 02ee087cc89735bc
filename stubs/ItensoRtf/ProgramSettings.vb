' Stands in for the settings object that came with the Itenso.Rtf RTF-to-HTML conversion (third-party, not served).
Imports Itenso.Rtf.Converter.Html

Namespace Itenso.Rtf.Support
    Public Class ProgramSettings
        Public Property SourceFile As String
        ''' <summary>Image files go to an "images" folder: {0} picture number, {1} extension.</summary>
        Public Property ImageFileNamePattern As String = "images\img{0}{1}"
        Public Property SaveImage As Boolean = True
        Public Property ImageBackgroundColor As Color?
        Public Property ExtendedImageScale As Boolean
        Public Property SpecialCharsRepresentation As String
        Public Property CharacterSet As String
        Public Property ImagesPath As String
        Public Property ShowHiddenText As Boolean
        Public Property UseNonBreakingSpaces As Boolean
        Public Property ConvertScope As RtfHtmlConvertScope = RtfHtmlConvertScope.None
        Public Property StyleSheets As String
        Public Property ConvertVisualHyperlinks As Boolean
        Public Property VisualHyperlinkPattern As String
        Public Property SaveHtml As Boolean
        Public Property Encoding As Encoding = Encoding.UTF8

        Public ReadOnly Property SourceFileNameWithoutExtension As String
            Get
                Return Path.GetFileNameWithoutExtension(SourceFile)
            End Get
        End Property

        ''' <summary>A file in the folder named after the source file, with the extension (dot optional).</summary>
        Public Function BuildDestinationFileName(ByVal folder As String, ByVal extension As String) As String
            Return Path.Combine(folder, SourceFileNameWithoutExtension & "." & extension.TrimStart("."c))
        End Function
    End Class
End Namespace
