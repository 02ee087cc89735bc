Imports System.Text
Imports System.Xml

Module XMLMethods
    ''' <summary>
    ''' Escaped separators stay literal in every culture. Month, day and hour are unpadded, and tt
    ''' is written with the invariant culture's AM/PM designator.
    ''' </summary>
    Private Const TT_DATE_FORMAT As String = "M\/d\/yyyy h\:mm\:ss tt"

    Public Function XMLEscape(sXML As String) As String 'keeping these methods around, but not using the functionality, for compatibility. Week of May 21,2012
        Return sXML
    End Function

    Public Function XMLUnEscape(sInputString As String) As String 'keeping these methods around, but not using the functionality, for compatibility. Week of May 21,2012
        Return sInputString
    End Function

    ''' <summary>
    ''' Skips only Whitespace nodes; stops on anything else, including the end of input.
    ''' </summary>
    Public Sub EatWhiteSpace(ByVal srData As XmlReader)
        Do While (srData.NodeType = XmlNodeType.Whitespace)
            srData.Read()
        Loop
    End Sub

    ''' <summary>
    ''' Moves the reader past the current node: an element is consumed whole with its children, any
    ''' other node by one Read.
    ''' </summary>
    Public Sub DestroyUnknownNode(ByVal srdata As XmlReader)
        If srdata.NodeType = XmlNodeType.Element Then
            srdata.ReadOuterXml()
        ElseIf srdata.NodeType = XmlNodeType.Whitespace Then
            srdata.Read()
        ElseIf srdata.NodeType = XmlNodeType.Attribute Then
            srdata.Read()
        ElseIf srdata.NodeType = XmlNodeType.EndElement Then
            srdata.Read()
        ElseIf srdata.NodeType = XmlNodeType.None Then
            ' None means the reader has not started or has ended, and Read would not move it, so
            ' this throws instead of returning without progress.
            Throw New Exception(My.Resources.Localization.XMLParsingError)
        Else
            srdata.Read()
        End If
    End Sub

    Public Sub WriteAttribute(xWriter As XmlWriter, sName As String, sValue As String)
        xWriter.WriteAttributeString(sName, sValue)
    End Sub

    ''' <summary>
    ''' An empty element or a stray end tag yields "" and consumes that one node; otherwise the
    ''' reader ends up after the element's end tag.
    ''' </summary>
    Public Function ReadXMLString(ByVal srData As XmlReader) As String
        If srData.IsEmptyElement OrElse srData.NodeType = XmlNodeType.EndElement Then
            srData.Read()
            Return ""
        Else
            Try
                Return srData.ReadElementContentAsString
            Catch ex As Exception
                DestroyUnknownNode(srData)
                Return CStr(0)
            End Try
        End If
    End Function

    ''' <summary>
    ''' A stored 0, an empty element and unparsable content all return 0; bad content is skipped so
    ''' the reader still advances.
    ''' </summary>
    Public Function ReadXMLInteger(ByVal srData As XmlReader) As Integer
        If srData.IsEmptyElement Then
            srData.Read()
            Return 0
        Else
            Try
                Return srData.ReadElementContentAsInt
            Catch ex As Exception
                DestroyUnknownNode(srData)
                Return 0
            End Try
        End If
    End Function

    ''' <summary>
    ''' Same rule as ReadXMLInteger: empty or unparsable content gives 0.
    ''' </summary>
    Public Function ReadXMLLong(ByVal srData As XmlReader) As Long
        If srData.IsEmptyElement Then
            srData.Read()
            Return 0
        Else
            Try
                Return srData.ReadElementContentAsLong()
            Catch ex As Exception
                DestroyUnknownNode(srData)
                Return 0
            End Try
        End If
    End Function

    ''' <summary>
    ''' Same rule for doubles: empty or unparsable content gives 0.0.
    ''' </summary>
    Public Function ReadXMLDouble(ByVal srData As XmlReader) As Double
        If srData.IsEmptyElement Then
            srData.Read()
            Return 0.0
        Else
            Try
                Return srData.ReadElementContentAsDouble
            Catch ex As Exception
                DestroyUnknownNode(srData)
                Return 0.0
            End Try
        End If
    End Function

    ''' <summary>
    ''' CBool takes True/False in any case and numeric text ("0" is False, other numbers True);
    ''' empty or unparsable content gives False.
    ''' </summary>
    Public Function ReadXMLBoolean(ByVal srData As XmlReader) As Boolean
        If srData.IsEmptyElement Then
            srData.Read()
            Return False
        Else
            Try
                Return CBool(srData.ReadElementContentAsString())
            Catch ex As Exception
                DestroyUnknownNode(srData)
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Empty or unparsable dates become the current local time.
    ''' </summary>
    Public Function ReadXMLDate(ByVal srData As XmlReader) As Date
        If srData.IsEmptyElement Then
            srData.Read()
            Return Now()
        Else
            Try
                ' ReadXMLString has already moved past the element, so the catch skips no further
                ' node.
                Return ReadXMLDate(XMLUnEscape(ReadXMLString(srData)))
            Catch ex As Exception
                Return Now()
            End Try
        End If
    End Function

    ''' <summary>
    ''' Replacement is one for one, so length is kept: "a" &amp; ChrW(1) &amp; "b" becomes "a$b".
    ''' Null or empty input gives "".
    ''' </summary>
    Private Function RemoveIllegalXMLCharacters(ByVal content As String) As String
        Dim output As New StringBuilder
        Dim currentChar As Integer
        ' page 3, https://www.w3.org/TR/xml/#charsets has these values for legal xml characters
        '#x9 | #xA | #xD | [#x20-#xD7FF] | [#xE000-#xFFFD] | [#x10000-#x10FFFF]

        If (content Is Nothing OrElse content = String.Empty) Then Return String.Empty
        Try
            For ctrCount = 0 To content.Length - 1
                currentChar = AscW(content(ctrCount))
                ' strip out anything that will not parse as valid xml, replace it with a '$' character.
                ' [#x10000-#x10FFFF] arrives as a high and low surrogate pair; both halves are kept.
                If currentChar = &H9 OrElse
                    currentChar = &HA OrElse
                    currentChar = &HD OrElse
                    (currentChar >= &H20 AndAlso currentChar <= &HD7FF) OrElse
                    (currentChar >= &HE000 AndAlso currentChar <= &HFFFD) OrElse
                    Char.IsSurrogatePair(content, ctrCount) OrElse
                    (ctrCount > 0 AndAlso Char.IsSurrogatePair(content, ctrCount - 1)) Then
                    output.Append(content(ctrCount))
                Else
                    output.Append("$")
                End If
            Next
        Catch
            'do nothing
        End Try
        Return output.ToString
    End Function

    ''' <summary>
    ''' Null or empty writes an empty element rather than none, so the read helpers see
    ''' IsEmptyElement and return their defaults.
    ''' </summary>
    Public Sub SimpleNode(ByRef xWriter As System.Xml.XmlWriter, sName As String, sValue As String)
        If sValue Is Nothing OrElse sValue = String.Empty Then
            xWriter.WriteStartElement(sName)
            xWriter.WriteEndElement()
        Else
            xWriter.WriteElementString(sName, RemoveIllegalXMLCharacters(sValue))
        End If
    End Sub

    ''' <summary>
    ''' Unlike SimpleNode, null or empty writes no element at all.
    ''' </summary>
    Public Sub ConditionalNode(ByRef xWriter As System.Xml.XmlWriter, ByVal sName As String, ByVal sValue As String)
        If Not (sValue Is Nothing OrElse sValue = String.Empty) Then
            SimpleNode(xWriter, sName, sValue)
        End If
    End Sub

    ''' <summary>
    ''' Writes "True" only when set; False leaves no element, so a reader must treat its absence as
    ''' False.
    ''' </summary>
    Public Sub ConditionalNode(ByRef xWriter As System.Xml.XmlWriter, ByVal sName As String, ByVal bValue As Boolean)
        If bValue Then
            SimpleNode(xWriter, sName, CStr(True))
        End If
    End Sub

    ''' <summary>
    ''' Both ReadXMLDate overloads parse this exact format; changing TT_DATE_FORMAT stops stored
    ''' dates from parsing.
    ''' </summary>
    Public Function WriteXMLDate(ByVal oDate As Date) As String
        Return oDate.ToString(TT_DATE_FORMAT, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Unlike the reader overload, this throws FormatException on text that does not match instead
    ''' of returning Now. Text written with the current culture's AM/PM designator, as older files
    ''' hold, is read too.
    ''' </summary>
    Public Function ReadXMLDate(ByVal sData As String) As Date
        Dim oDate As Date
        If Date.TryParseExact(sData, TT_DATE_FORMAT, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, oDate) Then Return oDate
        Return Date.ParseExact(sData, TT_DATE_FORMAT, Nothing)
    End Function
End Module
