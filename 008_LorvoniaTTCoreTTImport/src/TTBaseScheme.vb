' Base of TTImportScheme and TTExportScheme: what both read from a scheme file (*.tpex).
Imports System.Xml

''' <summary>
''' Holds what import and export schemes share. m_Type has no initializer, so SchemeType reads
''' Import, the enum's first value, until something assigns it.
''' </summary>
Public MustInherit Class TTBaseScheme
    Public Enum eSchemeType
        Import
        Export
    End Enum

    Protected m_Type As eSchemeType
    Protected m_Id As String = Nothing
    Protected m_Delimiter As String = Nothing
    Protected m_Qualifier As String = Nothing
    Protected m_Extension As String = Nothing
    Protected m_Hardcoded As Boolean = False
    Protected m_useManualDeviceLookup As Boolean = False
    ''' <summary>
    ''' Columns hands out this same list, so callers that add to or remove from it change the scheme
    ''' itself. AddColumn appends to it in call order.
    ''' </summary>
    Protected m_Columns As New List(Of TTSchemeColumn)

    Protected Const kVersion As String = "version"
    ' Index of the include attribute: the first attribute of the import or export element.
    Protected Const kIsIncluded As Integer = 0
    Protected Const kGuid As String = "guid"
    Protected Const kDelimiter As String = "delimiter"
    Protected Const kQualifier As String = "qualifier"
    Protected Const kSpace As String = "[space]"
    Protected Const kTab As String = "[tab]"
    Protected Const kFilePrefix As String = "fileprefix"
    Protected Const kFilePostfix As String = "filepostfix"
    Protected Const kFilename As String = "filename"
    Protected Const kExtension As String = "extension"
    Protected Const kColumns As String = "columns"
    Protected Const kColumn As String = "column"
    Protected Const kHardcoded As String = "hardcoded"
    Protected Const kUseManualDeviceLookup As String = "usemanualdevicelookup"

    Public Property Name As String
    Public Property Version As Double

    Public ReadOnly Property SchemeType As eSchemeType
        Get
            Return m_Type
        End Get
    End Property

    Public ReadOnly Property Id As String
        Get
            Return m_Id
        End Get
    End Property

    Public Property Delimiter As String
        Get
            Return m_Delimiter
        End Get
        Set(value As String)
            m_Delimiter = value
        End Set
    End Property

    Public Property Qualifier As String
        Get
            Return m_Qualifier
        End Get
        Set(value As String)
            m_Qualifier = value
        End Set
    End Property

    Public ReadOnly Property Extension As String
        Get
            Return m_Extension
        End Get
    End Property

    Public ReadOnly Property Hardcoded As Boolean
        Get
            Return m_Hardcoded
        End Get
    End Property

    Public ReadOnly Property UseManualDeviceLookup As Boolean
        Get
            Return m_useManualDeviceLookup
        End Get
    End Property

    Public ReadOnly Property Columns As List(Of TTSchemeColumn)
        Get
            Return m_Columns
        End Get
    End Property

    ''' <summary>
    ''' The new column goes at the end of the list and is returned, so the caller can set its other
    ''' fields, such as TrimString or Format, afterwards.
    ''' </summary>
    Public Function AddColumn(type As TTSchemeColumn.eColumnType, value As String) As TTSchemeColumn
        Dim column As New TTSchemeColumn()
        column.Type = type
        column.Value = value
        m_Columns.Add(column)
        Return column
    End Function

    ''' <summary>Reads the version from the root element, then the scheme's own section.</summary>
    Public Function LoadFromXml(xmlDoc As XmlDocument) As Boolean
        ' Returns before Version is touched, so a failed call leaves the earlier Version as it
        ' was.
        If xmlDoc Is Nothing OrElse xmlDoc.DocumentElement Is Nothing Then Return False
        ' Val reads only the leading number. For example, "3.5" gives 3.5 and "2.0b" gives 2. Text
        ' that does not start with a number gives 0.
        Version = Val(xmlDoc.DocumentElement.GetAttribute(kVersion))
        ' DocumentElement is an XmlElement and not an XmlDocument, so this call resolves to the
        ' protected node overload that each subclass supplies.
        Return LoadFromXml(xmlDoc.DocumentElement)
    End Function

    Protected MustOverride Function LoadFromXml(schemeNode As XmlNode) As Boolean

    ''' <summary>Each column element: type (name or number), value, trimstring, trimlocation, format; attendance columns hold attendancerule elements.</summary>
    Protected Function ParseColumns(columnsNode As XmlNode) As List(Of TTSchemeColumn)
        ' Builds a separate list and leaves m_Columns untouched. The caller decides whether to
        ' store the result.
        Dim result As New List(Of TTSchemeColumn)
        For Each node As XmlNode In columnsNode.ChildNodes
            ' Compared in lower case, so "Column" and "COLUMN" both count. Any other child,
            ' including comment nodes, is skipped.
            If node.Name.ToLower() <> kColumn Then Continue For
            Dim column As New TTSchemeColumn()
            ' The type attribute is required. If it is absent, the attribute lookup yields Nothing
            ' and reading Value throws. Enum.Parse ignores case and also accepts the numeric
            ' value, so "attendancestatus" and a number both work. An unknown name throws.
            column.Type = CType([Enum].Parse(GetType(TTSchemeColumn.eColumnType), node.Attributes("type").Value, True), TTSchemeColumn.eColumnType)
            column.Value = GetAttrValue(node.Attributes("value"))
            column.TrimString = GetAttrValue(node.Attributes("trimstring"))
            ' Optional. When absent, TrimLocation keeps the column's default.
            If node.Attributes("trimlocation") IsNot Nothing Then
                column.TrimLocation = CType([Enum].Parse(GetType(TTSchemeColumn.eTrimType), node.Attributes("trimlocation").Value, True), TTSchemeColumn.eTrimType)
            End If
            column.Format = GetAttrValue(node.Attributes("format"))
            ' Only attendance-status columns read their nested rules. Child elements of other
            ' column types are ignored.
            If column.Type = TTSchemeColumn.eColumnType.AttendanceStatus Then column.LoadAttendanceRules(node)
            result.Add(column)
        Next
        Return result
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
