''' <summary>
''' Each device stakes a share of the points it earned on earlier questions on this question,
''' winning that amount when correct and losing it when incorrect. Wager fractions are set per
''' device through the default Wager property, keyed by device ID without leading zeros. Score
''' computes the amount at stake once per device and keeps it in _points; setting a wager clears
''' that entry so the amount is computed again. Load and Save carry both lists through XML inside a
''' wagering element. Score needs _question set, through the constructor or SetQuestion, and that
''' question must have a Parent.
''' </summary>
Public Class OriginalWager
    Inherits TTWager
    Const ORIGINAL_WAGER_NAME As String = "originalwager"

    Private _wagers As New SortedList(Of String, Double)
    Private _points As New SortedList(Of String, Double)

    Public Sub New(question As TTQuestion)
        _question = question
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            Return ORIGINAL_WAGER_NAME
        End Get
    End Property


    Public Overrides Function Score(oResponse As TTResponse) As Double
        ' InternalScore is called before anything reads oResponse.Points; the wager amount is
        ' added at the end to the Points value present after it.
        _question.InternalScore(oResponse)
        Dim iCount As Integer = 0
        Dim dPoints As Double = 0

        ' The amount at stake is computed once per device and cached, so rescoring reuses it even
        ' if earlier scores have since changed; its sign follows the response's state each time.
        ' Files saved earlier hold the amount already signed.
        Dim sDeviceID As String = PublicMethods.LTrimZeros(oResponse.Responder.DeviceID)
        ' An amount cached earlier or loaded from a file is used instead of recomputing it. A
        ' device with no wager caches 0 below, so it keeps scoring 0 extra until the Wager setter
        ' clears its entry.
        If _points.ContainsKey(sDeviceID) Then
            dPoints = Math.Abs(_points(sDeviceID))
        Else
            If _wagers.ContainsKey(sDeviceID) Then
                'Sum up all the points up to this question
                Dim oEarlierQuestion As TTQuestion = _question.Parent.Question(iCount)
                ' Walks the parent's questions from index 0 and stops on reaching this one by
                ' reference, so this question must be in its parent's list. Only questions before
                ' it count, and a missing response adds nothing.
                While oEarlierQuestion IsNot _question
                    iCount += 1
                    Dim oEarlierResponse As TTResponse = oResponse.Responder.Responses(oEarlierQuestion.Key)
                    If oEarlierResponse IsNot Nothing Then
                        dPoints += oEarlierResponse.Points
                    End If
                    oEarlierQuestion = _question.Parent.Question(iCount)
                End While
                ' Only a positive running total is at stake. Zero or negative totals give 0. With
                ' 40 earlier points and a wager of 0.25, 10 is at stake.
                If dPoints > 0 Then
                    ' Wager trims the ID itself, so the untrimmed DeviceID reaches the same entry.
                    dPoints = dPoints * Me.Wager(oResponse.Responder.DeviceID)
                Else
                    dPoints = 0
                End If
            End If

            _points.Add(sDeviceID, dPoints)
        End If
        ' The result is +10 when correct and -10 when incorrect; other states give 0.
        If oResponse.State = TTValueType.Incorrect Then
            dPoints = dPoints * -1
        ElseIf oResponse.State <> TTValueType.Correct Then
            dPoints = 0
        End If

        ' Speed scoring scales only the question's own points by the share of the answer window
        ' left. In a 10 s window, an answer 2 s after the start keeps 8/10. The wager amount is
        ' added afterwards, so it is not scaled.
        If _question.ScoringInfo.SpeedScoring Then
            oResponse._points *= (_question.EndTime - oResponse.Time).TotalMilliseconds / (_question.EndTime - _question.StartTime).TotalMilliseconds
        End If
        oResponse._points = dPoints + oResponse.Points
        Return oResponse.Points
    End Function

    Public Overrides Sub Load(srData As System.Xml.XmlReader)
        srData.Read()
        ' The reader must start on the originalwager start tag. The first Read steps past it, the
        ' loop runs until the matching end tag, and the last Read consumes that tag.
        While Not ((srData.NodeType = Xml.XmlNodeType.EndElement) AndAlso (srData.Name = ORIGINAL_WAGER_NAME))
            Select Case srData.Name
                Case "text"
                    Me.Text = XMLMethods.ReadXMLString(srData)
                Case "wagers"
                    Me.LoadWagers(srData)
                Case Else
                    XMLMethods.DestroyUnknownNode(srData)
            End Select

            XMLMethods.EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub

    Private Sub LoadWagers(srData As System.Xml.XmlReader)
        ' An empty wagers element holds no entries, so the lists stay as they are.
        If srData.IsEmptyElement Then
            srData.Read()
        Else
            Dim deviceid As String = String.Empty
            Dim wager As Double = 0
            Dim points As Double = 0
            srData.Read()

            ' The fields of one wager element are gathered into locals and stored only when its
            ' end tag arrives. A missing deviceid is stored under an empty key, and a repeated
            ' device ID makes SortedList.Add throw.
            While Not ((srData.NodeType = Xml.XmlNodeType.EndElement) AndAlso (srData.Name = "wagers"))
                Select Case srData.Name
                    Case "wager"
                        If (srData.NodeType = Xml.XmlNodeType.EndElement) Then
                            _wagers.Add(deviceid, wager)
                            _points.Add(deviceid, points)
                        End If
                        ' Both the start and the end tag of wager reset the locals, so values
                        ' never carry from one entry into the next.
                        srData.Read()
                        deviceid = String.Empty
                        wager = 0
                        points = 0
                    Case "deviceid"
                        deviceid = XMLMethods.XMLUnEscape(XMLMethods.ReadXMLString(srData))
                    Case "percentage"
                        wager = XMLMethods.ReadXMLDouble(srData)
                    Case "points"
                        points = XMLMethods.ReadXMLDouble(srData)
                    Case Else
                        XMLMethods.DestroyUnknownNode(srData)
                End Select

                XMLMethods.EatWhiteSpace(srData)
            End While
            srData.Read()
        End If
    End Sub

    Public Overrides Sub Save(xWriter As Xml.XmlWriter)
        xWriter.WriteStartElement("wagering")
        xWriter.WriteStartElement(ORIGINAL_WAGER_NAME)
        XMLMethods.SimpleNode(xWriter, "text", Me.Text)
        xWriter.WriteStartElement("wagers")
        ' A device with no cached amount is written with points 0. On reload, LoadWagers caches
        ' that 0, so the device keeps 0 at stake until its wager is set again.
        For Each key As String In _wagers.Keys
            xWriter.WriteStartElement("wager")
            XMLMethods.SimpleNode(xWriter, "deviceid", key)
            XMLMethods.SimpleNode(xWriter, "percentage", CStr(_wagers(key)))
            If _points.ContainsKey(key) Then
                XMLMethods.SimpleNode(xWriter, "points", CStr(_points(key)))
            Else
                XMLMethods.SimpleNode(xWriter, "points", CStr(0))
            End If
            xWriter.WriteEndElement()
        Next
        ' The three end calls close wagers, originalwager and the outer wagering element that
        ' TTWager.LoadWager reads around a wager.
        xWriter.WriteEndElement()
        xWriter.WriteEndElement()
        xWriter.WriteEndElement()
    End Sub

    Default Public Overrides Property Wager(ByVal sDeviceID As String) As Double
        Get
            sDeviceID = PublicMethods.LTrimZeros(sDeviceID)
            ' A device with no wager reads as 0.
            If _wagers.ContainsKey(sDeviceID) Then
                Return _wagers(sDeviceID)
            Else
                Return 0
            End If
        End Get
        Set(value As Double)
            sDeviceID = PublicMethods.LTrimZeros(sDeviceID)
            ' A new wager drops the amount cached from the old one, so the next scoring uses it.
            _points.Remove(sDeviceID)
            If Me._wagers.ContainsKey(sDeviceID) Then
                Me._wagers(sDeviceID) = value
            Else
                Me._wagers.Add(sDeviceID, value)
            End If
        End Set
    End Property

    Public Overrides Sub DeleteWager(deviceId As String)
        ' Both lists are cleared, so the device scores nothing extra until it wagers again.
        If _wagers.ContainsKey(deviceId) Then
            _wagers.Remove(deviceId)
        End If

        If _points.ContainsKey(deviceId) Then
            _points.Remove(deviceId)
        End If
    End Sub


End Class
