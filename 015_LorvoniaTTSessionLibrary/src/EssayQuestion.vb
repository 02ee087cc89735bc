''' <summary>
''' Essay question type that takes free-text answers per device and stores them without scoring.
''' AddResponse normalizes the device ID and logs each non-empty answer to the response history. It
''' also links the response both to this question and to the responder. Save and Load move the
''' question between XML and memory through the shared base helpers. GetResults returns Nothing and
''' InternalScore gives 0, so essay answers add nothing to results or scores.
''' </summary>
Public Class EssayQuestion
    Inherits TTQuestion

    Private _correctValue As Double = 0

    Public Overrides ReadOnly Property TPQuestionType As TTQuestionType
        Get
            Return TTQuestionType.Essay
        End Get
    End Property

    Public Overrides ReadOnly Property BaseQuestionType As TTQuestionType
        Get
            Return TTQuestionType.Essay
        End Get
    End Property
    Public Sub New(ByVal oParent As TTSession)
        MyBase.New(oParent)
    End Sub

    Public Property CorrectValue As Double
        Get
            Return _correctValue
        End Get
        Set(value As Double)
            _correctValue = value
        End Set
    End Property


    Public Overrides Function AddResponse(deviceID As String, response As String, timeStamp As Date) As TTResponse
        Asked = True
        ' The device ID goes through PublicMethods.LTrimZeros before any lookup, so the keys
        ' stored here match the keys used by the other question types and by the responder
        ' lookups.
        deviceID = PublicMethods.LTrimZeros(deviceID)
        If _responses.ContainsKey(deviceID) Then
            ' When only the first answer counts, a repeat answer is refused with Nothing and the
            ' stored answer is left untouched.
            If FirstResponseOnly Then Return Nothing
            ' A repeat answer with text overwrites the stored answer and time and is also logged.
            ' An empty repeat returns the existing response unchanged.
            If response IsNot Nothing AndAlso response.Length > 0 Then
                AddResponseEntry(deviceID, response, timeStamp)
                With _responses.Item(deviceID)
                    .Response = response
                    .Time = timeStamp
                End With
                Return _responses.Item(deviceID)
            End If
            Return _responses.Item(deviceID)
        End If
        ' A first answer that is Nothing or empty creates no responder entry and returns Nothing.
        If response IsNot Nothing AndAlso response.Length > 0 Then
            AddResponseEntry(deviceID, response, timeStamp)
            If Not Parent._responders.ContainsKey(deviceID) Then AddResponder(deviceID)
            Dim oResponse As TTResponse

            oResponse = GetNewResponseObject()
            oResponse.Responder = AddResponder(deviceID)
            oResponse.Question = Me
            oResponse.Response = response
            ' The response is filed under this question's Key in the responder and under the
            ' device ID here, so each side can find it.
            oResponse.Responder._responses.Add(Key, oResponse)
            oResponse.Time = timeStamp
            _responses.Add(deviceID, oResponse)
            Return oResponse
        End If
        Return Nothing
    End Function

    Public Overrides Sub Save(ByRef xWriter As System.Xml.XmlWriter, Optional bQuestionList As Boolean = False)
        xWriter.WriteStartElement("essay")
        SaveChildren(xWriter, bQuestionList)
        If _files.Count > 0 Then SaveFiles(xWriter, _files)
        If Standards.Count > 0 Then SaveStandards(xWriter)
        ' Question-list saves keep only the question definition and leave out responses, history
        ' and wager.
        If Not bQuestionList Then
            SaveResponses(xWriter)
            SaveResponseHistory(xWriter)
            SaveWager(xWriter)
        End If
        SaveMetadata(xWriter)

        xWriter.WriteEndElement()
    End Sub

    Public Overrides Function GetResults() As TTResults
        Return Nothing
    End Function

    Public Overrides Sub Load(srData As System.Xml.XmlReader)
        '   This should read all of the data for the object, up to and including 
        '   the object end element.  When it's done srData.Name should be the same as 
        '   it was when this was called... and srData.NodeType should be EndElement.
        srData.Read()
        Do Until srData.NodeType = Xml.XmlNodeType.EndElement OrElse srData.Name = "shortanswer"
            LoadChild(srData)
            EatWhiteSpace(srData)
        Loop
        srData.Read()
    End Sub

    Public Overrides Function GetResults(oList As ICollection(Of TTParticipant)) As TTResults
        Return Nothing
    End Function

    Friend Overrides Function InternalScore(response As TTResponse) As Double
        Return 0
    End Function
End Class
