''' <summary>
''' Base wager that adds nothing to scoring and keeps any wager XML it reads so that the XML can be
''' written back. LoadWager reads one wagering element and builds an OriginalWager for an
''' originalwager child and this base class for any other child. It then discards the remaining
''' nodes up to the wagering end tag. The base Wager property keeps nothing and reads 0. LoadWager
''' creates wagers with no question, so SetQuestion must attach one before scoring.
''' </summary>
Public Class TTWager
    Const UNKNOWN_WAGER_NAME As String = "Unknown Wager"
    Protected _question As TTQuestion = Nothing
    Private _wagerXML As String = String.Empty

    Public Property Text As String = String.Empty

    Public Shared Function LoadWager(srData As System.Xml.XmlReader) As TTWager
        Dim oWager As TTWager = Nothing

        ' An empty wagering element holds no wager, so the result is Nothing.
        If srData.IsEmptyElement Then
            srData.Read()
            Return Nothing
        End If

        srData.Read()
        XMLMethods.EatWhiteSpace(srData)
        ' If the first content is not an element, oWager stays Nothing, and the loop below only
        ' skips to the end tag.
        If srData.NodeType = Xml.XmlNodeType.Element Then
            Select Case srData.Name
                Case "originalwager"
                    oWager = New OriginalWager(Nothing)
                    oWager.Load(srData)
                Case Else
                    oWager = New TTWager
                    oWager.Load(srData)
            End Select
        End If

        ' Any nodes the wager's Load left unread are discarded, and the final Read consumes the
        ' wagering end tag.
        While Not ((srData.NodeType = Xml.XmlNodeType.EndElement) AndAlso (srData.Name = "wagering"))
            XMLMethods.DestroyUnknownNode(srData)
        End While

        srData.Read()
        Return oWager
    End Function

    Public Overridable ReadOnly Property Name() As String
        Get
            Return UNKNOWN_WAGER_NAME
        End Get
    End Property
    Default Public Overridable Property Wager(ByVal sDeviceID As String) As Double
        Get
            Return 0
        End Get
        Set(value As Double)
            'do nothing, don't store this value
        End Set
    End Property

    Public Sub New()

    End Sub

    Public Sub SetQuestion(ByVal question As TTQuestion)
        _question = question
    End Sub

    Public Overridable Function Score(ByVal oResponse As TTResponse) As Double
        Return oResponse.Points
    End Function
    Public Overridable Sub Load(srData As System.Xml.XmlReader)
        ' read everything inside the wagering tags, then store for later deserialization
        _wagerXML = srData.ReadOuterXml()
    End Sub
    Public Overridable Sub Save(sbData As System.Xml.XmlWriter)
        ' just echo settings read back in on load, for now
        sbData.WriteRaw(_wagerXML)
    End Sub
    Public Overridable Sub DeleteWager(deviceId As String)

    End Sub
End Class
