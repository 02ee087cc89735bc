' Stands in for the interpreter of the Itenso.Rtf library (third-party, not served): runs RtfPipe over the document and reports its pictures.
Namespace Itenso.Rtf
    Public Interface IRtfDocument
        ReadOnly Property Root As IRtfGroup
    End Interface

    Public Interface IRtfInterpreterListener
        ''' <summary>Called for each picture of the document, numbered from 1 in document order.</summary>
        Sub VisualFound(ByVal index As Integer, ByVal picture As RtfPipe.Picture)
    End Interface

    Friend Class RtfDocument
        Implements IRtfDocument
        Private ReadOnly m_Root As IRtfGroup
        Public Sub New(ByVal root As IRtfGroup)
            m_Root = root
        End Sub
        Public ReadOnly Property Root As IRtfGroup Implements IRtfDocument.Root
            Get
                Return m_Root
            End Get
        End Property
    End Class
End Namespace

Namespace Itenso.Rtf.Interpreter
    Public NotInheritable Class RtfInterpreterTool
        ''' <summary>Interprets the root group with RtfPipe (which throws on RTF it cannot read); listeners that are Nothing are skipped.</summary>
        Public Shared Function BuildDoc(ByVal root As IRtfGroup, ByVal listeners() As IRtfInterpreterListener) As IRtfDocument
            Dim iIndex As Integer = 0
            Dim oSettings As New RtfPipe.RtfHtmlSettings()
            oSettings.ImageUriGetter = Function(picture As RtfPipe.Picture) As String
                                           iIndex += 1
                                           For Each oListener As IRtfInterpreterListener In listeners
                                               If oListener IsNot Nothing Then oListener.VisualFound(iIndex, picture)
                                           Next
                                           Return ""
                                       End Function
            RtfPipe.Rtf.ToHtml(root.Text, oSettings)
            Return New RtfDocument(root)
        End Function
    End Class

    Public Class RtfInterpreterListenerFileLogger
        Implements IRtfInterpreterListener, IDisposable
        Private ReadOnly m_Writer As StreamWriter
        Public Sub New(ByVal fileName As String)
            m_Writer = New StreamWriter(fileName, False)
        End Sub
        Public Sub VisualFound(ByVal index As Integer, ByVal picture As RtfPipe.Picture) Implements IRtfInterpreterListener.VisualFound
            m_Writer.WriteLine("picture " & index & ": " & picture.MimeType() & ", " & picture.Bytes.Length & " bytes")
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            m_Writer.Dispose()
        End Sub
    End Class
End Namespace
