' Keeps the ranking setup for a session: items to be placed on up to three criteria axes, and the
' questions whose poll results score them. GetResults resets every item's X, Y and Z, looks each
' question up in the parent session, and adds that question's results onto the item coordinate for
' the axis the question names. Questions hold references to items. In XML the items list is
' therefore written first, and on load each question resolves its item GUIDs against the already
' loaded items through FindItemByGuid.
Imports System.Xml

Public Class TTRankingData

    Public Property ID As Guid = Guid.NewGuid
    ''' <summary>
    ''' Shared by reference with whoever passed it to the constructor or the Items setter. After
    ''' loading, questions point at members of this list.
    ''' </summary>
    Private _items As New List(Of TTRankingItem)
    Private _questions As New List(Of TTRankingQuestionInfo)
    ''' <summary>
    ''' Has three slots: indexes 0, 1 and 2 back XAxis, YAxis and ZAxis and match the Criteria
    ''' values 0, 1 and 2 of each question.
    ''' </summary>
    Private _Criteria() As String = {"", "", ""}

    ''' <summary>
    ''' Used by GetResults to find each question. With the default constructor it is Nothing, so
    ''' GetResults needs a session whenever Questions is not empty.
    ''' </summary>
    Private _Parent As TTSession

#Region "Ranking Data"
    ''' <summary>
    ''' Takes a Guid and returns the corresponding TTRankingItem
    ''' </summary>
    ''' <param name="oGUID"></param>
    ''' <returns></returns>
    Friend Function FindItemByGuid(oGUID As Guid) As TTRankingItem
        For Each rankingItem As TTRankingItem In _items
            If rankingItem.ID = oGUID Then Return rankingItem
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Decided from the first question alone. An empty question list counts as unpaired.
    ''' </summary>
    Public ReadOnly Property IsPaired() As Boolean
        Get
            Return _questions.Count > 0 AndAlso _questions(0).SecondItem IsNot Nothing
        End Get
    End Property
    Public Sub New(Optional oSession As TTSession = Nothing)
        Me.Scale = 10
        Me._Parent = oSession
    End Sub
    ''' <summary>
    ''' Copies at most the first three criteria and fills missing slots with empty strings.
    ''' saCriteria itself must not be Nothing. The two lists are stored, not copied.
    ''' </summary>
    Public Sub New(oSession As TTSession, oItems As List(Of TTRankingItem), oQuestions As List(Of TTRankingQuestionInfo), saCriteria() As String)
        Me.Scale = 10
        Me._Parent = oSession
        _items = oItems
        _questions = oQuestions
        If saCriteria.Length > 0 Then
            _Criteria(0) = saCriteria(0)
        Else
            _Criteria(0) = ""
        End If
        If saCriteria.Length > 1 Then
            _Criteria(1) = saCriteria(1)
        Else
            _Criteria(1) = ""
        End If
        If saCriteria.Length > 2 Then
            _Criteria(2) = saCriteria(2)
        Else
            _Criteria(2) = ""
        End If
    End Sub

    ''' <summary>
    ''' Save writes Scale only for unpaired data, and Load sets the backing field directly.
    ''' </summary>
    Public Property Scale As Integer
        Get
            Return _Scale
        End Get
        Set
            _Scale = Value
        End Set
    End Property
    Private _Scale As Integer
    Public Property XAxis As String
        Get
            Return _Criteria(0)
        End Get
        Set
            _Criteria(0) = Value
        End Set
    End Property
    Public Property YAxis As String
        Get
            Return _Criteria(1)
        End Get
        Set
            _Criteria(1) = Value
        End Set
    End Property
    Public Property ZAxis As String
        Get
            Return _Criteria(2)
        End Get
        Set
            _Criteria(2) = Value
        End Set
    End Property

    Public Property Items As List(Of TTRankingItem)
        Get
            Return _items
        End Get
        Set
            _items = Value
        End Set
    End Property
    Public Property Questions As List(Of TTRankingQuestionInfo)
        Get
            Return _questions
        End Get
        Set
            _questions = Value
        End Set
    End Property
    ''' <summary>
    ''' Every item in the list is zeroed first, so repeated calls start from zero, and the same
    ''' _items list is returned. Questions whose GUID is not found in the session are skipped. A
    ''' Criteria value outside 0 to 2 changes nothing.
    ''' </summary>
    Public Function GetResults(Optional oParts As List(Of TTParticipant) = Nothing) As List(Of TTRankingItem)
        For Each singleItem In _items
            singleItem.X = 0
            singleItem.Y = 0
            singleItem.Z = 0
        Next
        For Each rankQuestion In _questions
            Dim sum As Double = 0
            ' New Guid throws if the stored GUID text is not a valid GUID.
            Dim oQnode As TTQuestion = _Parent.FindQuestionByRepollID(New Guid(rankQuestion.GUID))
            If oQnode IsNot Nothing Then
                Dim tResults As TTResults = oQnode.GetResults(oParts)
                ' Note that this only works if we have exactly 3 entries in Results
                ' This is okay, because this function should only be called on ranking questions
                If tResults.Responders = 0 Then tResults.Responders = 1
                ' Paired question: each item gains the share of responders who chose it, and a
                ' third row is split half to each. With 10 responders and counts 6, 3 and 1, the
                ' first item gains 0.6 + 0.05 = 0.65 and the second 0.3 + 0.05 = 0.35. Several
                ' pair questions on one axis add up.
                If rankQuestion.SecondItem IsNot Nothing Then
                    Select Case rankQuestion.Criteria
                        Case 0
                            rankQuestion.FirstItem.X += tResults(0).Count / tResults.Responders
                            rankQuestion.SecondItem.X += tResults(1).Count / tResults.Responders
                            If tResults.Results.Count > 2 Then
                                rankQuestion.FirstItem.X += tResults(2).Count * 0.5F / tResults.Responders
                                rankQuestion.SecondItem.X += tResults(2).Count * 0.5F / tResults.Responders
                            End If
                        Case 1
                            rankQuestion.FirstItem.Y += tResults(0).Count / tResults.Responders
                            rankQuestion.SecondItem.Y += tResults(1).Count / tResults.Responders
                            If tResults.Results.Count > 2 Then
                                rankQuestion.FirstItem.Y += tResults(2).Count * 0.5F / tResults.Responders
                                rankQuestion.SecondItem.Y += tResults(2).Count * 0.5F / tResults.Responders
                            End If
                        Case 2
                            rankQuestion.FirstItem.Z += tResults(0).Count / tResults.Responders
                            rankQuestion.SecondItem.Z += tResults(1).Count / tResults.Responders
                            If tResults.Results.Count > 2 Then
                                rankQuestion.FirstItem.Z += tResults(2).Count * 0.5F / tResults.Responders
                                rankQuestion.SecondItem.Z += tResults(2).Count * 0.5F / tResults.Responders
                            End If
                    End Select
                Else
                    ' Rated question: weighted mean of the 1-based row position. With 10
                    ' responders and counts 2, 3 and 5, the sum is 2 + 6 + 15 = 23, giving 2.3.
                    ' This assigns rather than adds, so a later rated question for the same item
                    ' and axis replaces the value.
                    Dim rowCnt As Integer
                    For rowCnt = 0 To tResults.Results.Count - 1
                        sum += (tResults(rowCnt).Count * (rowCnt + 1))
                    Next
                    Select Case rankQuestion.Criteria
                        Case 0
                            rankQuestion.FirstItem.X = sum / tResults.Responders
                        Case 1
                            rankQuestion.FirstItem.Y = sum / tResults.Responders
                        Case 2
                            rankQuestion.FirstItem.Z = sum / tResults.Responders
                    End Select
                End If
            End If
        Next
        Return _items
    End Function
#End Region

#Region "Save/Load"
    ''' <summary>
    ''' Items are written before questions because Load resolves question item GUIDs against the
    ''' items already read. The ispaired node is skipped on load, where IsPaired is derived from the
    ''' questions again.
    ''' </summary>
    Public Sub Save(xWriter As XmlWriter)
        xWriter.WriteStartElement("rankingdata")

        XMLMethods.SimpleNode(xWriter, "guid", ShowGUID(ID))
        If IsPaired = False Then
            XMLMethods.SimpleNode(xWriter, "scale", Scale)
        End If
        XMLMethods.ConditionalNode(xWriter, "ispaired", IsPaired)
        XMLMethods.ConditionalNode(xWriter, "xcriteria", XAxis)
        XMLMethods.ConditionalNode(xWriter, "ycriteria", YAxis)
        XMLMethods.ConditionalNode(xWriter, "zcriteria", ZAxis)
        TTRankingItem.Save(xWriter, _items)
        TTRankingQuestionInfo.Save(xWriter, _questions)

        xWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Expects the reader on the rankingdata start element. It reads child elements until the
    ''' matching end element and discards unknown ones, and the final Read moves past the end.
    ''' Values absent from the XML keep their current settings.
    ''' </summary>
    Friend Sub Load(srData As Xml.XmlReader)
        If srData.NodeType <> XmlNodeType.EndElement Then
            srData.Read()
            Do Until srData.NodeType = XmlNodeType.EndElement AndAlso srData.Name = "rankingdata"
                Select Case srData.Name
                    Case "guid" : ID = New Guid(XMLMethods.ReadXMLString(srData))
                    Case "scale" : _Scale = XMLMethods.ReadXMLInteger(srData)
                    Case "ispaired" : srData.Read()
                    Case "xcriteria" : _Criteria(0) = XMLMethods.ReadXMLString(srData)
                    Case "ycriteria" : _Criteria(1) = XMLMethods.ReadXMLString(srData)
                    Case "zcriteria" : _Criteria(2) = XMLMethods.ReadXMLString(srData)
                    Case "items" : _items = TTRankingItem.Load(srData)
                    Case "questions" : _questions = TTRankingQuestionInfo.Load(srData, Me)
                    Case Else : XMLMethods.DestroyUnknownNode(srData)
                End Select
                XMLMethods.EatWhiteSpace(srData)
            Loop
        End If
        srData.Read()
    End Sub
    Public Function SaveText() As String
        Dim tStream As New IO.MemoryStream
        Dim xmlWriter As XmlWriter
        Dim xmlSettings As New XmlWriterSettings()
        xmlSettings.Indent = True
        xmlSettings.IndentChars = Space(4)
        xmlSettings.Encoding = Text.Encoding.UTF8
        xmlWriter = XmlWriter.Create(tStream, xmlSettings)
        xmlWriter.WriteStartDocument()
        Save(xmlWriter)
        xmlWriter.WriteEndDocument()
        ' Flush pushes buffered output into the stream before ToArray copies it.
        xmlWriter.Flush()
        Return Text.Encoding.UTF8.GetString(tStream.ToArray)
    End Function
    ''' <summary>
    ''' Skips elements with other names whole, and other nodes one at a time, until the reader sits
    ''' on rankingdata. It then loads into this instance and returns it.
    ''' </summary>
    Public Function LoadText(sData As String) As TTRankingData
        Dim xmlReader As XmlReader = XmlReader.Create(New IO.MemoryStream(Text.Encoding.UTF8.GetBytes(sData)))
        Do Until xmlReader.Name = "rankingdata"
            If xmlReader.NodeType = XmlNodeType.Element Then
                xmlReader.ReadOuterXml()
            Else
                xmlReader.Read()
            End If
        Loop
        Load(xmlReader)
        Return Me
    End Function

#End Region

End Class
''' <summary>
''' An item placed on up to three axes. Its X, Y and Z are overwritten by GetResults.
''' </summary>
Public Class TTRankingItem
    Public Name As String = ""
    ''' <summary>
    ''' Z starts at 1 here and in the field default, but GetResults resets it to 0.
    ''' </summary>
    Public Sub New(sName As String)
        Name = sName
        X = 0
        Y = 0
        Z = 1
    End Sub
    Public Sub New(sName As String, dX As Double, dY As Double, dZ As Double)
        Name = sName
        X = dX
        Y = dY
        Z = dZ
    End Sub
    Public ID As Guid = Guid.NewGuid
    Public X As Double = 0
    Public Y As Double = 0
    Public Z As Double = 1

#Region "Save/Load"
    ''' <summary>
    ''' Coordinates are written as attributes through implicit Double-to-String conversion, and
    ''' Create reads them back the same way, both under the current culture.
    ''' </summary>
    Private Sub Save(xWriter As XmlWriter)
        xWriter.WriteStartElement("item")
        xWriter.WriteAttributeString("x", X)
        xWriter.WriteAttributeString("y", Y)
        xWriter.WriteAttributeString("z", Z)
        xWriter.WriteElementString("name", Name)
        xWriter.WriteElementString("guid", ShowGUID(ID))
        xWriter.WriteEndElement()
    End Sub
    Public Shared Function Create(xReader As XmlReader) As TTRankingItem
        Dim oItem As New TTRankingItem("")
        ' Attributes are read before Read moves the reader into the child nodes, where they are no
        ' longer available. An item without a guid element keeps a newly generated ID.
        oItem.X = xReader.GetAttribute("x")
        oItem.Y = xReader.GetAttribute("y")
        oItem.Z = xReader.GetAttribute("z")
        xReader.Read()
        Do Until xReader.NodeType = XmlNodeType.EndElement AndAlso xReader.Name = "item"
            Select Case xReader.Name
                Case "name" : oItem.Name = XMLMethods.ReadXMLString(xReader)
                Case "guid" : oItem.ID = New Guid(XMLMethods.ReadXMLString(xReader))
                Case Else : XMLMethods.DestroyUnknownNode(xReader)
            End Select
            XMLMethods.EatWhiteSpace(xReader)
        Loop
        xReader.ReadEndElement()
        Return oItem
    End Function
    ''' <summary>
    ''' Wraps each item's private Save in an items element, keeping the list order.
    ''' </summary>
    Friend Shared Sub Save(xWriter As XmlWriter, oList As List(Of TTRankingItem))
        xWriter.WriteStartElement("items")
        For Each oItem As TTRankingItem In oList
            oItem.Save(xWriter)
        Next
        xWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Same in-memory UTF-8 writing as TTRankingData.SaveText, with items as the root element.
    ''' </summary>
    Public Shared Function SaveText(oList As List(Of TTRankingItem)) As String
        Dim tStream As New IO.MemoryStream
        Dim xmlSettings As New XmlWriterSettings()
        xmlSettings.Indent = True
        xmlSettings.IndentChars = Space(4)
        xmlSettings.Encoding = Text.Encoding.UTF8
        Dim xmlWriter As XmlWriter = XmlWriter.Create(tStream, xmlSettings)
        xmlWriter.WriteStartDocument()
        Save(xmlWriter, oList)
        xmlWriter.WriteEndDocument()
        xmlWriter.Flush()
        Return Text.Encoding.UTF8.GetString(tStream.ToArray)
    End Function
    ''' <summary>
    ''' Expects the reader on the items start element. Nodes that are not item elements are
    ''' discarded, and the final Read moves past the closing element.
    ''' </summary>
    Friend Shared Function Load(srData As Xml.XmlReader) As List(Of TTRankingItem)
        Dim fReturn As New List(Of TTRankingItem)
        If srData.NodeType <> XmlNodeType.EndElement Then
            srData.Read()
            Do Until srData.NodeType = XmlNodeType.EndElement AndAlso srData.Name = "items"
                If srData.NodeType = XmlNodeType.Element AndAlso srData.Name = "item" Then
                    Dim oItem As TTRankingItem = TTRankingItem.Create(srData)
                    If oItem IsNot Nothing Then fReturn.Add(oItem)
                Else
                    XMLMethods.DestroyUnknownNode(srData)
                End If
                XMLMethods.EatWhiteSpace(srData)
            Loop
        End If
        srData.Read()
        Return fReturn
    End Function
    ''' <summary>
    ''' Skips to the first node named items, then loads the list from there.
    ''' </summary>
    Public Shared Function LoadText(sData As String) As List(Of TTRankingItem)
        Dim xmlReader As XmlReader = XmlReader.Create(New IO.MemoryStream(Text.Encoding.UTF8.GetBytes(sData)))
        Do Until xmlReader.Name = "items"
            If xmlReader.NodeType = XmlNodeType.Element Then
                xmlReader.ReadOuterXml()
            Else
                xmlReader.Read()
            End If
        Loop
        Return Load(xmlReader)
    End Function

#End Region

End Class
''' <summary>
''' Links one session question, by its GUID text, to the item or pair of items it scores, and to the
''' axis that receives the score (Criteria 0, 1 or 2).
''' </summary>
Public Class TTRankingQuestionInfo

    Public GUID As String = String.Empty
    Public Criteria As Integer
    Public FirstItem As TTRankingItem = Nothing
    Public SecondItem As TTRankingItem = Nothing

    Public Sub New(sGUID As String, sCriteria As Integer, iItem As TTRankingItem)
        GUID = sGUID
        Criteria = sCriteria
        FirstItem = iItem
        SecondItem = Nothing
    End Sub
    Public Sub New(sGUID As String, sCriteria As Integer, iFirstItem As TTRankingItem, iSecondItem As TTRankingItem)
        GUID = sGUID
        Criteria = sCriteria
        FirstItem = iFirstItem
        SecondItem = iSecondItem
    End Sub

#Region "Save/Load"
    ''' <summary>
    ''' Criteria is saved as a letter, and any value outside 0 to 2 is saved as x, so it reloads as
    ''' 0. FirstItem must be set, since its ID is written unconditionally.
    ''' </summary>
    Public Sub Save(xWriter As XmlWriter)
        xWriter.WriteStartElement("question")
        XMLMethods.SimpleNode(xWriter, "questionguid", GUID)
        Select Case Criteria
            Case 0 : XMLMethods.SimpleNode(xWriter, "criteria", "x")
            Case 1 : XMLMethods.SimpleNode(xWriter, "criteria", "y")
            Case 2 : XMLMethods.SimpleNode(xWriter, "criteria", "z")
            Case Else : XMLMethods.SimpleNode(xWriter, "criteria", "x")
        End Select
        XMLMethods.SimpleNode(xWriter, "firstitem", ShowGUID(FirstItem.ID))
        If SecondItem IsNot Nothing Then
            XMLMethods.ConditionalNode(xWriter, "seconditem", ShowGUID(SecondItem.ID))
        End If
        xWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Starts unpaired with Criteria 0. An unrecognised criteria letter leaves it at 0, and LCase
    ''' also accepts X, Y and Z in capitals. Items are resolved through oData, so its items must
    ''' already be loaded. A GUID with no match gives Nothing, and an unmatched second item makes
    ''' the question count as unpaired.
    ''' </summary>
    Public Shared Function Create(xReader As XmlReader, oData As TTRankingData) As TTRankingQuestionInfo
        Dim oQuestion As New TTRankingQuestionInfo("", 0, Nothing)
        xReader.Read()
        Do Until xReader.NodeType = XmlNodeType.EndElement AndAlso xReader.Name = "question"
            Select Case xReader.Name
                Case "questionguid" : oQuestion.GUID = XMLMethods.ReadXMLString(xReader)
                Case "criteria"
                    Select Case LCase(XMLMethods.ReadXMLString(xReader))
                        Case "x" : oQuestion.Criteria = 0
                        Case "y" : oQuestion.Criteria = 1
                        Case "z" : oQuestion.Criteria = 2
                    End Select
                Case "firstitem" : oQuestion.FirstItem = oData.FindItemByGuid(New Guid(XMLMethods.ReadXMLString(xReader)))
                Case "seconditem" : oQuestion.SecondItem = oData.FindItemByGuid(New Guid(XMLMethods.ReadXMLString(xReader)))
                Case Else : XMLMethods.DestroyUnknownNode(xReader)
            End Select
            XMLMethods.EatWhiteSpace(xReader)
        Loop
        xReader.ReadEndElement()
        Return oQuestion
    End Function
    Friend Shared Sub Save(xWriter As XmlWriter, oList As List(Of TTRankingQuestionInfo))
        xWriter.WriteStartElement("questions")
        For Each oItem As TTRankingQuestionInfo In oList
            oItem.Save(xWriter)
        Next
        xWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Mirrors TTRankingItem.Load for question elements, passing oData so each question can resolve
    ''' its items.
    ''' </summary>
    Friend Shared Function Load(srData As Xml.XmlReader, oData As TTRankingData) As List(Of TTRankingQuestionInfo)
        Dim fReturn As New List(Of TTRankingQuestionInfo)
        If srData.NodeType <> XmlNodeType.EndElement Then
            srData.Read()
            Do Until srData.NodeType = XmlNodeType.EndElement AndAlso srData.Name = "questions"
                If srData.NodeType = XmlNodeType.Element AndAlso srData.Name = "question" Then
                    Dim oQuestion As TTRankingQuestionInfo = TTRankingQuestionInfo.Create(srData, oData)
                    If oQuestion IsNot Nothing Then fReturn.Add(oQuestion)
                Else
                    XMLMethods.DestroyUnknownNode(srData)
                End If
                XMLMethods.EatWhiteSpace(srData)
            Loop
        End If
        srData.Read()
        Return fReturn
    End Function

#End Region

End Class
