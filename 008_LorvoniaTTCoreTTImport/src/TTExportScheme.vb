Imports System.Xml
Imports Lorvonia.TTSessionLibrary

''' <summary>
''' Represents a Scheme layout for exporting.
''' </summary>
''' <seealso cref="TTBaseScheme"/>
''' <remarks>Should be used by a Scheme parser that loads/opens Schemes.</remarks>
Public Class TTExportScheme
    Inherits TTBaseScheme

#Region " Members "
    Private m_AllExportFieldsRequired As Boolean = False
    Private m_ActiveParticipantsOnly As Boolean = False
    Private m_HeaderColumns As New List(Of TTSchemeColumn)
    Private m_IsQualifierOptional As Boolean = False
    Private m_QualifierEscape As String = Nothing
#End Region

#Region " Constants "
    Private Const kExport As String = "export"
    Private Const kAllExportFieldsRequired As String = "allexportfieldsrequired"
    Private Const kActiveParticipantsOnly As String = "activeparticipantsonly"
    Private Const kHeaderColumns As String = "headercolumns"
    Private Const kIsQualifierOptional As String = "isoptional"
    Private Const kQualifierEscape As String = "qualifierescape"
#End Region

    ''' <summary>
    ''' This is the Exact Id of the Bravolia Report export scheme.
    ''' </summary>
    Public Const kBravoliaExportSchemeId As String = "C9677E09AD72445497B62C96451B33FC"
    Public Const kDraleZaXMLSchemeId As String = "8706488D383342CA8F2D9F3ECCB514CD"
    Public Const kDalrirexSchemeId As String = "9D4A782562A24FB5B53DE4A1BF9277E6"
    Public Const kNORLATOSchemeId As String = "5A20CCE0D12A4F3BA66453A238DEB85D"

    ''' <summary>
    ''' The file naming values stay Nothing unless the scheme XML supplies the matching
    ''' elements.
    ''' </summary>
    Sub New()
        FilePrefix = Nothing
        FilePostfix = Nothing
        Filename = Nothing

        m_Type = eSchemeType.Export
    End Sub

#Region " Properties "
    ''' <summary>
    ''' Determines if a mapping is required for all columns for this Scheme
    ''' </summary>
    Public Property AllExportFieldsRequired() As Boolean
        Get
            Return m_AllExportFieldsRequired
        End Get
        Set(ByVal value As Boolean)
            m_AllExportFieldsRequired = value
        End Set
    End Property

    Public Property ActiveParticipantsOnly() As Boolean
        Get
            Return m_ActiveParticipantsOnly
        End Get
        Set(ByVal value As Boolean)
            m_ActiveParticipantsOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the Header Columns defined for this Scheme
    ''' </summary>
    ''' <value>IEnumerable(Of TTSchemeColumn)</value>
    Public ReadOnly Property HeaderColumns() As IEnumerable(Of TTSchemeColumn)
        Get
            Return m_HeaderColumns
        End Get
    End Property

    ''' <summary>
    ''' Returns a Header Column from this Scheme using Indexing
    ''' </summary>
    ''' <param name="index">The index of the column to return.</param>
    ''' <returns><see cref="TTSchemeColumn">TTSchemeColumn</see></returns>
    ''' <remarks>Throws an ArgumentOutOfRangeException if an invalid index is provided.</remarks>
    Public ReadOnly Property HeaderColumns(ByVal index As Integer) As TTSchemeColumn
        Get
            Return m_HeaderColumns(index)
        End Get
    End Property

    ''' <summary>
    ''' Indicates whether or not text qualifiers should be applied to the columns in this Scheme.
    ''' </summary>
    ''' <returns>True if a field may not always need a qualifier. Text qualifiers will still be applied if the text contains the current delimiter.</returns>
    Public Property IsQualifierOptional() As Boolean
        Get
            Return m_IsQualifierOptional
        End Get
        Set(ByVal value As Boolean)
            m_IsQualifierOptional = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the escape character(s) used for escaping other instances of text qualifier inside already qualified text
    ''' </summary>
    ''' <returns>A string containing character(s) used to escape text qualifiers</returns>
    Public Property QualifierEscape As String
        Get
            Return m_QualifierEscape
        End Get
        Set(value As String)
            m_QualifierEscape = value
        End Set
    End Property

    Public Property FilePrefix As String

    Public Property FilePostfix As String

    Public Property Filename As String
#End Region

#Region " Methods "
    ''' <summary>
    ''' Adds a TTSchemeColumn to the header of this Scheme
    ''' </summary>
    ''' <param name="type"><see cref="TTSchemeColumn.eColumnType">eColumnType</see></param>
    ''' <param name="value">The column's value (meaning depends on type)</param>
    ''' <returns><see cref="TTSchemeColumn">TTSchemeColumn</see></returns>
    Public Function AddHeaderColumn(ByVal type As TTSchemeColumn.eColumnType, ByVal value As String) As TTSchemeColumn
        ' Returns the same instance that was added, so the caller can still set trim options
        ' or a format on the header column.
        Dim column As New TTSchemeColumn()
        column.Type = type
        column.Value = value
        m_HeaderColumns.Add(column)

        Return column
    End Function

    ''' <summary>
    ''' Succeeds only when an export child exists and its include attribute reads "true" in any
    ''' letter case. Any other value, or a missing attribute, rejects the scheme.
    ''' </summary>
    Protected Overrides Function LoadFromXml(schemeNode As XmlNode) As Boolean
        If IsNothing(schemeNode) Then Return False

        'Find the scheme node
        Dim schemeInnerNode As XmlNode = schemeNode.SelectSingleNode(kExport)

        'Check for the export node, invalid structure if not present
        If IsNothing(schemeInnerNode) Then Return False

        'Now check if it is to be included.
        Dim includeNode As XmlAttribute = schemeInnerNode.Attributes.Item(kIsIncluded)

        'Check for the include attribute, not included if not present
        If IsNothing(includeNode) OrElse Not includeNode.Value.ToUpper = "TRUE" Then Return False

        'Loop through the scheme data and save values.
        Try
            Dim optionalNode As XmlAttribute = Nothing

            ' Element names are lower-cased before matching, so tag case does not matter.
            ' Unknown elements are ignored. A repeated scalar element overwrites the earlier
            ' value, while repeated column elements append.
            For Each childNode As XmlNode In schemeInnerNode.ChildNodes
                Select Case childNode.Name.ToLower()
                    Case kGuid
                        m_Id = childNode.InnerText
                    Case kAllExportFieldsRequired
                        ' Only the text "true" in any case gives True. Empty or any other text
                        ' gives False.
                        m_AllExportFieldsRequired = (childNode.InnerText.ToUpper() = "TRUE")
                    Case kActiveParticipantsOnly
                        m_ActiveParticipantsOnly = (childNode.InnerText.ToUpper() = "TRUE")
                    Case kDelimiter
                        ' The kSpace and kTab tokens become a literal space and a tab
                        ' character. This lets whitespace delimiters be written in the XML.
                        m_Delimiter = childNode.InnerText.Replace(kSpace, " ").Replace(kTab, ControlChars.Tab)
                    Case kQualifier
                        'Load the qualifier.  If it's an empty string, a node will have to be explicitly added.
                        m_Qualifier = childNode.InnerText.Replace(kSpace, " ").Replace(kTab, ControlChars.Tab)

                        ' The optional flag is read only from the qualifier element. Without a
                        ' qualifier element, or without this attribute, it stays False and
                        ' qualifiers are always applied.
                        optionalNode = childNode.Attributes(kIsQualifierOptional)
                        m_IsQualifierOptional = (Not IsNothing(optionalNode) AndAlso optionalNode.Value.ToUpper = "TRUE")
                    Case kQualifierEscape
                        'Load qualifier escape
                        m_QualifierEscape = childNode.InnerText
                    Case kFilePrefix
                        FilePrefix = childNode.InnerText
                    Case kFilePostfix
                        FilePostfix = childNode.InnerText
                    Case kFilename
                        Filename = childNode.InnerText
                    Case kExtension
                        m_Extension = childNode.InnerText
                    Case kHeaderColumns
                        'Parse the header Columns.
                        m_HeaderColumns.AddRange(ParseColumns(childNode).ToArray)
                    Case kColumns
                        'Parse the report Columns.
                        m_Columns.AddRange(ParseColumns(childNode).ToArray)
                    Case kHardcoded
                        m_Hardcoded = ((Not IsNothing(childNode.InnerText)) AndAlso (childNode.InnerText.ToUpper = "TRUE"))
                End Select
            Next childNode
        Catch ex As Exception
            ' Fields read before the failure keep their values on this object, but the result
            ' is False.
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Indicates whether or not this Scheme requires a TTSession in order to Export.
    ''' </summary>
    ''' <value>True if a TTSession is required, False otherwise</value>
    ''' <remarks>A TTSession is required for certain Header and Column values found in the Scheme.</remarks>
    Public ReadOnly Property RequiresSession() As Boolean
        Get
            'Check the header Columns
            For Each column As TTSchemeColumn In m_HeaderColumns
                ' Among header columns, only QuestionResponses needs a session. Data columns
                ' also need one for AttendanceStatus and TimeStamp.
                If column.Type = TTSchemeColumn.eColumnType.QuestionResponses Then
                    Return True
                End If
            Next column

            'Check the data Columns
            For Each column As TTSchemeColumn In m_Columns
                If column.Type = TTSchemeColumn.eColumnType.QuestionResponses Then
                    Return True
                ElseIf column.Type = TTSchemeColumn.eColumnType.AttendanceStatus Then
                    Return True
                ElseIf column.Type = TTSchemeColumn.eColumnType.TimeStamp Then
                    Return True
                End If
            Next column

            Return False
        End Get
    End Property
#End Region
End Class
