Imports Lorvonia.TTSessionLibrary
Imports System.Xml

''' <summary>
''' Builds a question-list TTSession from an XML document. The session, the current question and the
''' current group are held in fields, so the private loaders act on whichever question or group the
''' import loop last selected.
''' </summary>
Public Class TTImportTQZ
#Region "Member variables"
    ''' <summary>
    ''' Replaced by a new session on each LoadQuestionListXML call; FindQuestionGroup and
    ''' SetQuestionGroup search and extend it.
    ''' </summary>
    Private oSession As TTSession
    ''' <summary>
    ''' The question the attribute and child loaders write into; it must be set before LoadQuestion
    ''' runs.
    ''' </summary>
    Private oQuestion As TTQuestion
    ''' <summary>
    ''' Set by the questiongroups loop and also by SetQuestionGroup while questions load, so it
    ''' holds whichever group was touched most recently.
    ''' </summary>
    Private oQuestionGroup As TTQuestionGroup
    ''' <summary>
    ''' Key and IV handed to AESEncryption in DecryptSecureFile.
    ''' </summary>
    Private kKEY() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
    Private kIV() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
#End Region

#Region "Importer Methods"
    ' Decrypt the secure file
    Public Function DecryptSecureFile(ByVal secureFile As String) As String
        ' Builds a cipher from the key and IV fields on each call; input and output are whatever
        ' AESEncryption.Decrypt accepts and returns.
        Dim cipher As New AESEncryption(kKEY, kIV)
        Return cipher.Decrypt(secureFile)
    End Function

    ' Load quesiton list XML
    Public Function LoadQuestionListXML(ByVal oDoc As XmlDocument) As TTSession
        ' Validate the document
        If oDoc.GetElementsByTagName("questionlist").Count <> 1 Then
            ' Needs exactly one questionlist element anywhere in the document; zero or several
            ' give Nothing rather than a partial session.
            Return Nothing
        End If
        Dim oNode As XmlNode = oDoc.GetElementsByTagName("questionlist").Item(0)
        If oNode.Name <> "questionlist" Then
            Return Nothing
        End If

        ' Create a new session as a template
        oSession = New TTSession(TTSessionType.QuestionList)

        Dim oChildNode As XmlNode
        Dim oQuestionNode As XmlNode
        Dim oQuestionGroupNode As XmlNode
        ' Sections are handled in document order. A question whose groupid comes before the
        ' questiongroups section creates that group early; the later questiongroups entry with the
        ' same id then finds and fills it instead of adding a second group.
        For Each oChildNode In oNode.ChildNodes
            Select Case oChildNode.Name
                Case "questions"
                    For Each oQuestionNode In oChildNode.ChildNodes
                        oQuestion = Nothing
                        ' MultiChoice maps to SingleResponse. Any other type skips the question
                        ' entirely, including its attributes and children.
                        Select Case oQuestionNode.Attributes("type").Value
                            ' Create a multichoice question
                            Case "MultiChoice"
                                oQuestion = oSession.AddQuestion(TTQuestionType.SingleResponse)
                                ' Create an essay question
                            Case "Essay"
                                oQuestion = oSession.AddQuestion(TTQuestionType.Essay)
                            Case Else
                                ' Skip unsupported question types
                                Continue For
                        End Select
                        If oQuestion Is Nothing Then Continue For
                        ' Default to show results
                        If oQuestion.TPQuestionType <> TTQuestionType.Essay Then
                            ' Non-essay questions default to showing results; attributes loaded
                            ' next cannot turn this off.
                            oQuestion.ShowResults = True
                        End If
                        ' Relies on oQuestion being the question just added above.
                        LoadQuestion(oQuestionNode)
                    Next
                Case "questiongroups"
                    For Each oQuestionGroupNode In oChildNode.ChildNodes
                        ' Ids are matched against Guid.ToString, which gives lowercase hyphenated
                        ' text, so an id written in uppercase or with braces finds no match and a
                        ' new group is added.
                        oQuestionGroup = FindQuestionGroup(oQuestionGroupNode.Attributes("id").Value)
                        If oQuestionGroup Is Nothing Then
                            oQuestionGroup = oSession.AddGroup
                        End If
                        ' The id attribute is parsed into the group here, so a freshly added group
                        ' gets its id from the node.
                        LoadQuestionGroup(oQuestionGroupNode)
                    Next
                Case Else
                    ' Do nothing
            End Select
        Next

        ' Return information to session
        Return oSession
    End Function

#End Region

#Region "Private Methods"
    ' Load a question from the question node
    Private Sub LoadQuestion(oNode As XmlNode)
        Dim oAttr As XmlNode
        ' Attributes load before children, so groupid and bullettype are applied before text and
        ' answers.
        For Each oAttr In oNode.Attributes
            LoadQuestionAttribute(oAttr)
        Next

        Dim oChild As XmlNode
        For Each oChild In oNode.ChildNodes
            LoadQuestionChild(oChild)
        Next
    End Sub

    ' Load question attributes
    Private Sub LoadQuestionAttribute(oAttr As XmlNode)
        ' Attribute names are matched case-insensitively, but bullettype values are
        ' case-sensitive: "A" and "a" give different styles.
        Select Case LCase(oAttr.Name)
            Case "id"
                ' New Guid parses the id; a malformed value raises an exception that is not caught
                ' anywhere in this class, ending the import.
                oQuestion.SourceID = PublicMethods.ShowGUID(New Guid(oAttr.Value))
            Case "bullettype"
                ' bullettype applies only to multichoice questions; essays ignore it.
                If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                    Dim oMCQuestion As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
                    Select Case oAttr.Value
                        Case "A"
                            oMCQuestion.BulletStyle = TTBulletStyle.ALPHA_UPPER
                        Case "0"
                            oMCQuestion.BulletStyle = TTBulletStyle.NUMERIC
                        Case "1"
                            oMCQuestion.BulletStyle = TTBulletStyle.NUMERIC_ZERO
                        Case "a"
                            oMCQuestion.BulletStyle = TTBulletStyle.ALPHA_LOWER
                        Case Else
                            ' Unrecognised values fall back to NUMERIC_ZERO, the same style as
                            ' "1".
                            oMCQuestion.BulletStyle = TTBulletStyle.NUMERIC_ZERO
                    End Select
                End If
            Case "groupid"
                ' An empty groupid leaves the question without a group.
                If oAttr.Value.Length > 0 Then
                    SetQuestionGroup(oAttr.Value)
                End If
            Case "correctvalue"
                oQuestion.ScoringInfo.Correct = oAttr.Value
            Case "incorrectvalue"
                oQuestion.ScoringInfo.Incorrect = oAttr.Value
            Case "multiresponse"
                If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                    ' Only multichoice questions take a response limit; essays ignore the
                    ' attribute.
                    CType(oQuestion, MultiChoiceQuestion).ResponseLimit = oAttr.Value
                End If
            Case Else
                ' Do nothing with these.
        End Select
    End Sub

    ' Set the appropriate question group
    Private Sub SetQuestionGroup(sGroupID As String)
        ' Reuses a matching group or creates one. Either way oQuestionGroup is left pointing at
        ' it.
        oQuestionGroup = FindQuestionGroup(sGroupID)
        If oQuestionGroup Is Nothing Then
            oQuestionGroup = oSession.AddGroup
            ' Storing the parsed id lets later questions and the questiongroups section find this
            ' same group.
            oQuestionGroup.ID = New Guid(sGroupID)
        End If
        oQuestion.Group = oQuestionGroup
    End Sub

    ' Find a question group if I encounter it
    Private Function FindQuestionGroup(sGroupID As String) As TTQuestionGroup
        ' Linear scan of the session's groups; the first match wins.
        For nIdx = 0 To oSession.GroupCount - 1
            If oSession.Group(nIdx).ID.ToString = sGroupID Then
                Return oSession.Group(nIdx)
            End If
        Next nIdx
        Return Nothing
    End Function

    ' Load question child nodes
    Private Sub LoadQuestionChild(oChild As XmlNode)
        Dim oAnswer As XmlNode
        Dim oImage As XmlNode
        Dim oStandard As XmlNode
        Select Case LCase(oChild.Name)
            ' Classification nodes are read but ignored.
            Case "classification"
            Case "questiontext"
                oQuestion.Text = oChild.InnerText
            Case "questionhtml"
                oQuestion.HTML = oChild.InnerText
            Case "standards"
                For Each oStandard In oChild.ChildNodes
                    ' Each standard is wrapped on its own, so a missing id or an unparsable Guid
                    ' drops only that standard and the loop continues.
                    Try
                        Dim oItem As TTStandard
                        ' "NA" in any case gives a standard with an empty id and the raw inner
                        ' text, which skips UpdateStandardText.
                        If oStandard.Attributes("id").Value.ToUpper = "NA" Then
                            oItem = New TTStandard("", oStandard.InnerText, "", "")
                        Else
                            Dim sText As String = oStandard.InnerText
                            UpdateStandardText(sText)
                            Dim id As Guid = New Guid(oStandard.Attributes("id").Value)
                            ' An all-empty Guid keeps its text form as the id but is not tagged
                            ' with the AcademicBenchmarks source.
                            If id = Guid.Empty Then
                                oItem = New TTStandard(PublicMethods.ShowGUID(id), sText, "", "")
                            Else
                                oItem = New TTStandard(PublicMethods.ShowGUID(id), sText, TTStandard.AcademicBenchmarks, "")
                            End If
                        End If
                        oQuestion.Standards.Add(oItem)
                    Catch
                    End Try
                Next
            Case "images"
                For Each oImage In oChild.ChildNodes
                    oQuestion.AddFile(oImage.Attributes("filename").Value)
                Next
            Case "answers"
                ' Answers are loaded only for multichoice questions; an answers node under an
                ' essay is ignored.
                If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                    Dim oQ As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
                    Dim oA As TTAnswer
                    For Each oAnswer In oChild.ChildNodes
                        Dim oANode As XmlElement = CType(oAnswer, XmlElement)
                        ' Uses the first answertext descendant. The answer starts as NoValue, and
                        ' the iscorrect attribute then sets it to Correct or Incorrect.
                        oA = oQ.AddAnswer(oANode.GetElementsByTagName("answertext").Item(0).InnerText, TTValueType.NoValue)
                        If Common.ReadBoolean(Common.GetAttrValue(oANode.Attributes("iscorrect"))) Then
                            oA.ValueType = TTValueType.Correct
                        Else
                            oA.ValueType = TTValueType.Incorrect
                        End If
                        ' Uses the first answerhtml descendant of this answer.
                        oA.HTML = oANode.GetElementsByTagName("answerhtml").Item(0).InnerText
                        ' GetElementsByTagName searches every descendant, so images are added only
                        ' when exactly one images element sits anywhere under the answer.
                        If oANode.GetElementsByTagName("images").Count = 1 Then
                            Dim oImageNode As XmlNode
                            Dim oImages As XmlNode = oANode.GetElementsByTagName("images").Item(0)
                            For Each oImageNode In oImages.ChildNodes
                                oA.AddFile(oImageNode.Attributes("filename").Value)
                            Next
                        End If
                    Next
                End If
            Case Else
                ' Do nothing with these.
        End Select
    End Sub

    ' Load questiongroup from the questiongroup node
    Private Sub LoadQuestionGroup(oNode As XmlNode)
        Dim oAttr As XmlNode
        For Each oAttr In oNode.Attributes
            LoadQuestionGroupAttribute(oAttr)
        Next

        Dim oChild As XmlNode
        For Each oChild In oNode.ChildNodes
            LoadQuestionGroupChild(oChild)
        Next
    End Sub

    ' Load questiongroup attributes
    Private Sub LoadQuestionGroupAttribute(oAttr As XmlNode)
        Select Case LCase(oAttr.Name)
            Case "id"
                ' Overwrites the group id with the parsed attribute. A malformed value raises an
                ' exception here.
                oQuestionGroup.ID = New Guid(oAttr.Value)
            Case "passage"
                ' The passage attribute becomes the group's name.
                oQuestionGroup.Name = oAttr.Value
            Case "filename"
                oQuestionGroup.ContentFile = oAttr.Value
            Case Else
                ' Do nothing with these.
        End Select
    End Sub

    ' Load question group child nodes
    Private Sub LoadQuestionGroupChild(oChild As XmlNode)
        Dim oImage As XmlNode
        ' Only images children are handled; every other child of a group is ignored.
        Select Case LCase(oChild.Name)
            Case "images"
                For Each oImage In oChild.ChildNodes
                    oQuestionGroup.AddFile(oImage.Attributes("filename").Value)
                Next
        End Select
    End Sub

    ' Update the standard text not handled upon decrypt
    Private Sub UpdateStandardText(ByRef Text As String)
        ' Turns entity text left in the decrypted content into plain quotes. For example,
        ' "&#147;Hi&#146;" becomes a double quote, then Hi, then an apostrophe. Both &#145; and
        ' &#146; map to the same apostrophe.
        Text = Text.Replace("&#145;", "'")
        Text = Text.Replace("&#146;", "'")
        Text = Text.Replace("&#147;", """")
    End Sub
#End Region
End Class
