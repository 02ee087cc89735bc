Imports System.Xml

''' <summary>
''' Represents a Scheme layout for importing.
''' </summary>
''' <seealso cref="TTBaseScheme"/>
''' <remarks>Should be used by a Scheme parser that loads/opens Schemes.</remarks>
Public Class TTImportScheme
    Inherits TTBaseScheme

#Region " Members "
    ''' <summary>
    ''' Stays 0 when the scheme has no numheaderlines element.
    ''' </summary>
    Private m_NumHeaderLines As Integer = 0
#End Region

#Region " Constants "
    Private Const kImport As String = "import"
#End Region

#Region " Constants (import scheme only) "
    Public Const kNumHeaderLines As String = "numheaderlines"
#End Region

    Sub New()
        m_Type = eSchemeType.Import
    End Sub

#Region " Properties "
    ''' <summary>
    ''' Gets or sets the number of header lines attributed to the Scheme.
    ''' </summary>
    ''' <value>The number of lines to expect when parsing the report input.</value>
    Public Property NumHeaderLines() As Integer
        Get
            Return m_NumHeaderLines
        End Get
        Set(ByVal value As Integer)
            m_NumHeaderLines = value
        End Set
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' Uses the same rule as export schemes: an import child must exist and its include
    ''' attribute must read "true" in any case. Otherwise the scheme is rejected.
    ''' </summary>
    Protected Overrides Function LoadFromXml(schemeNode As XmlNode) As Boolean
        If IsNothing(schemeNode) Then Return False

        'Find the scheme node
        Dim schemeInnerNode As XmlNode = schemeNode.SelectSingleNode(kImport)

        'Check for the import node, invalid structure if not present
        If IsNothing(schemeInnerNode) Then Return False

        'Now check if it is to be included.
        Dim includeNode As XmlAttribute = schemeInnerNode.Attributes.Item(kIsIncluded)

        'Check for the include attribute, not included if not present
        If IsNothing(includeNode) OrElse Not includeNode.Value.ToUpper = "TRUE" Then Return False

        'Loop through the scheme data and save values.
        Try
            For Each childNode As XmlNode In schemeInnerNode.ChildNodes
                Select Case childNode.Name.ToLower()
                    Case kGuid
                        m_Id = childNode.InnerText
                    Case kNumHeaderLines
                        ' Text that is not numeric throws here, the exception is caught, and
                        ' the scheme is rejected. Decimal text is rounded, so "2.5" gives 2.
                        m_NumHeaderLines = CType(childNode.InnerText, Integer)
                    Case kDelimiter
                        m_Delimiter = childNode.InnerText.Replace(kSpace, " ").Replace(kTab, ControlChars.Tab)
                    Case kQualifier
                        ' Import qualifiers take no isoptional attribute and no escape. Only
                        ' export schemes read those.
                        m_Qualifier = childNode.InnerText.Replace(kSpace, " ").Replace(kTab, ControlChars.Tab)
                    Case kExtension
                        m_Extension = childNode.InnerText
                    Case kColumns
                        'Parse the report Columns.
                        m_Columns.AddRange(ParseColumns(childNode).ToArray)
                    Case kHardcoded
                        m_Hardcoded = ((Not IsNothing(childNode.InnerText)) AndAlso (childNode.InnerText.ToUpper = "TRUE"))
                    Case kUseManualDeviceLookup
                        ' Manual device lookup is read only for import schemes. Any text other
                        ' than "true" in any case leaves it False.
                        m_useManualDeviceLookup = ((Not IsNothing(childNode.InnerText)) AndAlso (childNode.InnerText.ToUpper = "TRUE"))
                End Select
            Next childNode
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function
#End Region

End Class
