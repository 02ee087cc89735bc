' Represents a question whose type is not recognised: it scores zero, produces no results and
' stores no responses. It still reads its children through the base loader and writes them back,
' with files, standards and metadata, under the element name held in _nodeName.
Imports System.Xml

Public Class UnknownQuestion
    Inherits TTQuestion

    Private Const UNKNOWN = "unknown"
    Friend _nodeName As String = UNKNOWN

    Public ReadOnly Property NodeName
        Get
            Return Me._nodeName
        End Get
    End Property

    Public Sub New(ByVal oParent As TTSession)
        MyBase.New(oParent)
    End Sub

    Public Overrides ReadOnly Property TPQuestionType() As TTQuestionType
        Get
            Return TTQuestionType.Unknown
        End Get
    End Property

    Public Overrides ReadOnly Property BaseQuestionType() As TTQuestionType
        Get
            Return TTQuestionType.Unknown
        End Get
    End Property

    Public Overrides Function GetResults(oList As ICollection(Of TTParticipant)) As TTResults
        Return Nothing
    End Function

    Public Overrides Function GetResults() As TTResults
        Return Nothing
    End Function

    Friend Overrides Function InternalScore(response As TTResponse) As Double
        Return 0
    End Function

    Public Overrides Sub Load(srData As Xml.XmlReader)
        If srData.IsEmptyElement Then
            srData.Read()
            Return
        End If
        srData.Read()
        ' The loop also stops at a start element with this question's own name, not only at an end
        ' element.
        While srData.NodeType <> XmlNodeType.EndElement AndAlso srData.Name <> Me._nodeName
            MyBase.LoadChild(srData)
            XMLMethods.EatWhiteSpace(srData)
        End While

        ' Consumes the closing tag so the reader is left on the next sibling.
        srData.Read()
    End Sub

    Public Overrides Sub Save(ByRef xWriter As XmlWriter, Optional bQuestionList As Boolean = False)
        xWriter.WriteStartElement(Me._nodeName)

        Me.SaveChildren(xWriter, bQuestionList)

        If Me._files.Count > 0 Then
            SaveFiles(xWriter, Me._files)
        End If

        If Me.Standards.Count > 0 Then
            SaveStandards(xWriter)
        End If

        ' Question lists omit responses, response history and wager.
        If Not bQuestionList Then
            SaveResponses(xWriter)
            SaveResponseHistory(xWriter)
            SaveWager(xWriter)
        End If

        SaveMetadata(xWriter)

        xWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Marks the question as asked, but the response is discarded and Nothing is returned.
    ''' </summary>
    Public Overrides Function AddResponse(deviceID As String, response As String, timeStamp As Date) As TTResponse
        Me.Asked = True

        Return Nothing
    End Function

End Class
