' Stand-in for the SgmlReader library (namespace Sgml): reads HTML as well-formed XML. The parsing is handed to the
' HtmlAgilityPack package, whose output is then read as XML.
Imports System.IO
Imports System.Xml

Namespace Global.Sgml

    Public Enum CaseFolding
        None
        ToUpper
        ToLower
    End Enum

    Public Class SgmlReader
        Inherits XmlReader

        Public Property DocType As String
        Public Property CaseFolding As CaseFolding = CaseFolding.None
        Public Property WhitespaceHandling As WhitespaceHandling = WhitespaceHandling.All
        Public Property InputStream As TextReader
        Private _inner As XmlReader

        ''' <summary>The XML reader over the HTML, made on first use.</summary>
        Private ReadOnly Property Inner As XmlReader
            Get
                If _inner Is Nothing Then
                    Dim oDoc As New HtmlAgilityPack.HtmlDocument With {.OptionOutputAsXml = True, .OptionFixNestedTags = True}
                    oDoc.Load(InputStream)
                    Dim oXml As New StringWriter
                    oDoc.Save(oXml)
                    Dim sXml As String = oXml.ToString
                    If CaseFolding = CaseFolding.ToLower Then sXml = Text.RegularExpressions.Regex.Replace(sXml, "</?[A-Za-z][\w:-]*", Function(m) m.Value.ToLowerInvariant)
                    If CaseFolding = CaseFolding.ToUpper Then sXml = Text.RegularExpressions.Regex.Replace(sXml, "</?[A-Za-z][\w:-]*", Function(m) m.Value.ToUpperInvariant)
                    _inner = XmlReader.Create(New StringReader(sXml), New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore, .IgnoreWhitespace = (WhitespaceHandling = WhitespaceHandling.None)})
                End If
                Return _inner
            End Get
        End Property

        Public Overrides ReadOnly Property AttributeCount As Integer
            Get
                Return Inner.AttributeCount
            End Get
        End Property
        Public Overrides ReadOnly Property BaseURI As String
            Get
                Return Inner.BaseURI
            End Get
        End Property
        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return Inner.Depth
            End Get
        End Property
        Public Overrides ReadOnly Property EOF As Boolean
            Get
                Return Inner.EOF
            End Get
        End Property
        Public Overrides ReadOnly Property IsEmptyElement As Boolean
            Get
                Return Inner.IsEmptyElement
            End Get
        End Property
        Public Overrides ReadOnly Property LocalName As String
            Get
                Return Inner.LocalName
            End Get
        End Property
        Public Overrides ReadOnly Property NamespaceURI As String
            Get
                Return Inner.NamespaceURI
            End Get
        End Property
        Public Overrides ReadOnly Property NameTable As XmlNameTable
            Get
                Return Inner.NameTable
            End Get
        End Property
        Public Overrides ReadOnly Property NodeType As XmlNodeType
            Get
                Return Inner.NodeType
            End Get
        End Property
        Public Overrides ReadOnly Property Prefix As String
            Get
                Return Inner.Prefix
            End Get
        End Property
        Public Overrides ReadOnly Property ReadState As ReadState
            Get
                Return Inner.ReadState
            End Get
        End Property
        Public Overrides ReadOnly Property Value As String
            Get
                Return Inner.Value
            End Get
        End Property
        Public Overrides Function GetAttribute(i As Integer) As String
            Return Inner.GetAttribute(i)
        End Function
        Public Overrides Function GetAttribute(name As String) As String
            Return Inner.GetAttribute(name)
        End Function
        Public Overrides Function GetAttribute(name As String, namespaceURI As String) As String
            Return Inner.GetAttribute(name, namespaceURI)
        End Function
        Public Overrides Function LookupNamespace(prefix As String) As String
            Return Inner.LookupNamespace(prefix)
        End Function
        Public Overrides Function MoveToAttribute(name As String) As Boolean
            Return Inner.MoveToAttribute(name)
        End Function
        Public Overrides Function MoveToAttribute(name As String, ns As String) As Boolean
            Return Inner.MoveToAttribute(name, ns)
        End Function
        Public Overrides Function MoveToElement() As Boolean
            Return Inner.MoveToElement()
        End Function
        Public Overrides Function MoveToFirstAttribute() As Boolean
            Return Inner.MoveToFirstAttribute()
        End Function
        Public Overrides Function MoveToNextAttribute() As Boolean
            Return Inner.MoveToNextAttribute()
        End Function
        Public Overrides Function Read() As Boolean
            Return Inner.Read()
        End Function
        Public Overrides Function ReadAttributeValue() As Boolean
            Return Inner.ReadAttributeValue()
        End Function
        Public Overrides Sub ResolveEntity()
            Inner.ResolveEntity()
        End Sub
    End Class

End Namespace
