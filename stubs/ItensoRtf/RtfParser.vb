' Stands in for the parser of the Itenso.Rtf library (third-party, not served): reads an RTF source and finds its root group.
Imports Itenso.Rtf.Support

Namespace Itenso.Rtf
    ''' <summary>One {...} group of an RTF document, held as its RTF text.</summary>
    Public Interface IRtfGroup
        ReadOnly Property Text As String
    End Interface

    Public Interface IRtfParserListener
        ''' <summary>
        ''' Itenso.Rtf calls parser listeners for each group start and end, tag and text as parsing
        ''' goes; in this stub a listener gets a single call with the whole root group once its
        ''' closing brace is found.
        ''' </summary>
        Sub GroupParsed(ByVal group As IRtfGroup)
    End Interface

    Friend Class RtfGroup
        Implements IRtfGroup
        Private ReadOnly m_Text As String
        Public Sub New(ByVal text As String)
            m_Text = text
        End Sub
        Public ReadOnly Property Text As String Implements IRtfGroup.Text
            Get
                Return m_Text
            End Get
        End Property
    End Class
End Namespace

Namespace Itenso.Rtf.Support
    Public Class RtfSource
        Public ReadOnly Text As String
        ''' <summary>Reads the whole stream and closes it. Latin-1 keeps each byte as one character; code pages and \'hh escapes are decoded later.</summary>
        Public Sub New(ByVal stream As Stream)
            Using reader As New StreamReader(stream, Encoding.GetEncoding(28591))
                Text = reader.ReadToEnd()
            End Using
        End Sub
    End Class
End Namespace

Namespace Itenso.Rtf.Parser
    Public Class RtfParser
        Private ReadOnly m_Listeners As New List(Of IRtfParserListener)
        Public Property IgnoreContentAfterRootGroup As Boolean

        Public Sub New(ByVal listeners() As IRtfParserListener)
            m_Listeners.AddRange(listeners)
        End Sub

        Public Sub AddParserListener(ByVal listener As IRtfParserListener)
            m_Listeners.Add(listener)
        End Sub

        ''' <summary>Finds the root group "{\rtf...}" by matching braces (escaped characters skipped) and hands it to every listener.</summary>
        Public Sub Parse(ByVal source As RtfSource)
            Dim sText As String = source.Text
            Dim iStart As Integer = sText.IndexOf("{"c)
            If iStart < 0 OrElse sText.Substring(0, iStart).Trim() <> "" OrElse String.CompareOrdinal(sText, iStart, "{\rtf", 0, 5) <> 0 Then
                Throw New InvalidDataException("no RTF root group")
            End If
            Dim iDepth As Integer = 0
            Dim i As Integer = iStart
            Do While i < sText.Length
                If sText(i) = "\"c Then
                    i += 1
                ElseIf sText(i) = "{"c Then
                    iDepth += 1
                ElseIf sText(i) = "}"c Then
                    iDepth -= 1
                    If iDepth = 0 Then Exit Do
                End If
                i += 1
            Loop
            If iDepth <> 0 Then Throw New InvalidDataException("unbalanced RTF groups")
            If Not IgnoreContentAfterRootGroup AndAlso sText.Substring(i + 1).Trim() <> "" Then
                Throw New InvalidDataException("content after the RTF root group")
            End If
            Dim oRoot As IRtfGroup = New RtfGroup(sText.Substring(iStart, i - iStart + 1))
            For Each oListener As IRtfParserListener In m_Listeners
                oListener.GroupParsed(oRoot)
            Next
        End Sub
    End Class

    Public Class RtfParserListenerStructureBuilder
        Implements IRtfParserListener
        Public Property StructureRoot As IRtfGroup
        Public Sub GroupParsed(ByVal group As IRtfGroup) Implements IRtfParserListener.GroupParsed
            ' Itenso.Rtf's structure builder assembles a tree of nested groups and elements; this
            ' stub only keeps the root group's text.
            StructureRoot = group
        End Sub
    End Class

    Public Class RtfParserListenerFileLogger
        Implements IRtfParserListener, IDisposable
        Private ReadOnly m_Writer As StreamWriter
        Public Sub New(ByVal fileName As String)
            m_Writer = New StreamWriter(fileName, False)
        End Sub
        Public Sub GroupParsed(ByVal group As IRtfGroup) Implements IRtfParserListener.GroupParsed
            m_Writer.WriteLine("root group: " & group.Text.Length & " characters")
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            m_Writer.Dispose()
        End Sub
    End Class
End Namespace
