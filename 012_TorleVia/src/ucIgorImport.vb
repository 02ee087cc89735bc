' Lets the user drill down through school, teacher, TCS, assessment term and assessment lists
' fetched as XML from the IGOR web service adapter, then downloads that assessment's students and
' answer key into a participant list and a test session. Setup loads the schools. Each combo's
' SelectedIndexChanged handler then refills the next combo, or clears and disables it and every
' level below when only the placeholder is chosen, ending with ReadyStateChanged. CreateTest reads
' the current selections, so it needs every combo to hold a real choice. It publishes its results
' through the Test and PartList properties, between DownloadStarted and DownloadEnded.
Imports Turning

Class ucIgorImport
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' DownloadStarted and DownloadEnded bracket every CreateTest call, and the latter is raised
    ''' from a Finally block so it follows even a failed download.
    ''' </summary>
    Public Event DownloadStarted()
    Public Event DownloadEnded()
    ''' <summary>
    ''' Raised with True only when a real assessment, not the placeholder, is selected, and with
    ''' False whenever any level above is reset.
    ''' </summary>
    Public Event ReadyStateChanged(State As Boolean)

    ''' <summary>
    ''' Set by Setup; every handler and CreateTest dereference it, so Setup must run before any
    ''' combo selection changes.
    ''' </summary>
    Private _igor As LMS.Services.Igor.IgorServiceAdapter
    Private _partList As TTSessionLibrary.TTParticipantList
    Private _test As TTSessionLibrary.TTSession

    ''' <summary>
    ''' Session built by the last CreateTest call; Nothing before the first call or after one that
    ''' threw, but still set when the question count check fails.
    ''' </summary>
    Public ReadOnly Property Test As TTSessionLibrary.TTSession
        Get
            Return _test
        End Get
    End Property

    Public ReadOnly Property PartList As TTSessionLibrary.TTParticipantList
        Get
            Return _partList
        End Get
    End Property

    ''' <summary>
    ''' Loads the school list for the adapter's district, then runs the school handler so the
    ''' teacher combo matches the resulting selection. If loading fails, the error is shown, the
    ''' handler clears the lower levels because no school is selected, and the school combo stays
    ''' disabled.
    ''' </summary>
    Friend Sub Setup(oIgor As LMS.Services.Igor.IgorServiceAdapter)
        _igor = oIgor
        Try
            PopulateCombo(cboSchool, _igor.WebService.GetSchoolList(_igor.DistrictCode), "School", My.Resources.Localization.SelectSchool, My.Resources.Localization.NoSchools)
            cboSchool_SelectedIndexChanged(cboSchool, Nothing)  'Populate the teachers
        Catch ex As Exception
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ErrorLoadingData, MsgBoxStyle.OkOnly, AKNAME, Nothing, "OK")
            cboSchool_SelectedIndexChanged(cboSchool, Nothing)  'Populate the teachers
            cboSchool.Enabled = False
        End Try
    End Sub
    ''' <summary>
    ''' Parses the XML and adds one KeyValuePair per fieldName element anywhere in the document,
    ''' keyed by its id attribute and shown by its text, then prepends a placeholder with an empty
    ''' key. Any failure leaves the combo empty and disabled and rethrows so the caller shows the
    ''' error.
    ''' </summary>
    Private Sub PopulateCombo(combo As ComboBox, xmlData As String, fieldName As String, SelectMessage As String, NoDataWarning As String)
        'Clear then populate the combo
        Dim doc = New Xml.XmlDocument
        Dim Node As Xml.XmlNode
        Try
            doc.LoadXml(xmlData)
            combo.Items.Clear()
            combo.DisplayMember = "Value"
            combo.ValueMember = "Key"
            For Each Node In doc.SelectNodes("//" & fieldName)
                combo.Items.Add(New KeyValuePair(Of String, String)(Node.Attributes("id").Value, Node.InnerText))
            Next
            If combo.Items.Count > 0 Then
                combo.Items.Insert(0, New KeyValuePair(Of String, String)("", SelectMessage))
                combo.Enabled = True
                ' With more than one real entry the placeholder stays selected; with exactly one
                ' it is chosen automatically. For example, one school gives two items, index 1 is
                ' selected, and the selection change fills the teacher list without user input.
                If combo.Items.Count > 2 Then
                    combo.SelectedIndex = 0
                Else
                    combo.SelectedIndex = 1
                End If
            Else
                ' No matching elements: the combo stays disabled and the warning is shown, but
                ' nothing is rethrown, so the caller's follow-up call sees no selection and resets
                ' the levels below.
                combo.Enabled = False
                CYVIRO.TTMsgBox.ShowForm(NoDataWarning, MsgBoxStyle.OkOnly, My.Resources.Localization.NoDataAvailable, Nothing, "OK")
            End If
        Catch ex As Exception
            combo.Items.Clear()
            combo.Enabled = False
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 is the placeholder and -1 means empty, so only a positive index counts as a school
    ''' choice. SelectedItem is a KeyValuePair held as Object, so its Key is read late-bound.
    ''' </summary>
    Private Sub cboSchool_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSchool.SelectedIndexChanged
        If cboSchool.SelectedIndex > 0 Then
            Try
                PopulateCombo(cboTeacher, _igor.WebService.GetTeacherList(_igor.DistrictCode, CStr(cboSchool.SelectedItem.Key)), "Teacher", My.Resources.Localization.SelectTeacher, My.Resources.Localization.NoTeacherWarning)
                cboTeacher_SelectedIndexChanged(cboTeacher, Nothing)
            Catch ex As Exception
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ErrorLoadingData, MsgBoxStyle.OkOnly, AKNAME, Nothing, "OK")
                cboTeacher.Items.Clear()
                cboTeacher.Enabled = False
                cboTeacher_SelectedIndexChanged(cboTeacher, Nothing)
            End Try
        Else
            ' Clearing and disabling this level and then calling the next handler resets every
            ' combo below in turn, down to ReadyStateChanged(False).
            cboTeacher.Items.Clear()
            cboTeacher.Enabled = False
            cboTeacher_SelectedIndexChanged(Nothing, Nothing)
        End If

    End Sub

    Private Sub cboTeacher_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTeacher.SelectedIndexChanged
        If cboTeacher.SelectedIndex > 0 Then
            Try
                ' The TCS lookup needs both the school id and the teacher id.
                PopulateCombo(cboTCS, _igor.WebService.GetTCSList(_igor.DistrictCode, CStr(cboSchool.SelectedItem.Key), CStr(cboTeacher.SelectedItem.Key)), "TCS", My.Resources.Localization.SelectTCS, My.Resources.Localization.NoTCS)
                cboTCS_SelectedIndexChanged(cboTCS, Nothing)
            Catch ex As Exception
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ErrorLoadingData, MsgBoxStyle.OkOnly, AKNAME, Nothing, "OK")
                cboTCS.Items.Clear()
                cboTCS.Enabled = False
                cboTCS_SelectedIndexChanged(cboTeacher, Nothing)
            End Try
        Else
            cboTCS.Items.Clear()
            cboTCS.Enabled = False
            cboTCS_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub cboTCS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTCS.SelectedIndexChanged
        If cboTCS.SelectedIndex > 0 Then
            Try
                ' Assessment terms are requested for the district alone, so the same list is
                ' loaded for every TCS.
                PopulateCombo(cboTerm, _igor.WebService.GetAssessmentTerms(_igor.DistrictCode), "AssessmentTerm", My.Resources.Localization.SelectAssessmentTerm, My.Resources.Localization.NoAssessmentTerm)
            Catch ex As Exception
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ErrorLoadingData, MsgBoxStyle.OkOnly, AKNAME, Nothing, "OK")
                cboTerm_SelectedIndexChanged(cboTeacher, Nothing)
            End Try
        Else
            cboTerm.Items.Clear()
            cboTerm.Enabled = False
            cboTerm_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        If cboTerm.SelectedIndex > 0 Then
            Try
                ' The term is passed by its displayed text (Value), while teacher and TCS are
                ' passed by their ids (Key).
                PopulateCombo(cboAssessment, _igor.WebService.GetAssessmentList(_igor.DistrictCode, CStr(cboTeacher.SelectedItem.Key), CStr(cboTerm.SelectedItem.Value), CStr(cboTCS.SelectedItem.Key)), "Assessment", My.Resources.Localization.SelectAssessment, My.Resources.Localization.NoAssessment)
            Catch ex As Exception
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ErrorLoadingData, MsgBoxStyle.OkOnly, AKNAME, Nothing, "OK")
                cboAssessment.Items.Clear()
                cboAssessment.Enabled = False
                cboAssessment_SelectedIndexChanged(cboTeacher, Nothing)
            End Try
        Else
            cboAssessment.Items.Clear()
            cboAssessment.Enabled = False
            cboAssessment_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        If cboAssessment.SelectedIndex > 0 Then
            RaiseEvent ReadyStateChanged(True)
        Else
            RaiseEvent ReadyStateChanged(False)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the download succeeds and the key yields between 1 and 250 questions.
    ''' Requires a real item selected in every combo.
    ''' </summary>
    Public Function CreateTest() As Boolean
        Dim res As Boolean
        res = False
        Dim nDoc As Xml.XmlDocument = Nothing
        Dim nNode As Xml.XmlNode = Nothing
        Dim nTest As New TTSessionLibrary.TTSession(TTSessionLibrary.TTSessionType.TorleVia)
        Dim nData As String
        Dim nPartList As TTSessionLibrary.TTParticipantList = Nothing
        Dim nQuestion As TTSessionLibrary.MultiChoiceQuestion = Nothing
        Dim i As Integer = 0
        Dim CorrectIndex As Integer = 0
        Dim NumberOfAnswers As Integer

        Try
            RaiseEvent DownloadStarted()
            nDoc = New Xml.XmlDocument


            'Create the Participant list
            nData = _igor.WebService.GetStudents(_igor.DistrictCode, CStr(cboSchool.SelectedItem.key), CStr(cboTeacher.SelectedItem.key), CStr(cboTCS.SelectedItem.key))
            nDoc.LoadXml(nData)

            nPartList = New TTSessionLibrary.TTParticipantList
            nPartList.Name = cboAssessment.Text
            nPartList.AddHeader("firstname")
            nPartList.AddHeader("lastname")
            nPartList.AddHeader("userid")
            For Each nNode In nDoc.SelectNodes("//Student")
                Dim nPart As TTSessionLibrary.TTParticipant = nPartList.AddParticipant
                nPart.FirstName = nNode.SelectSingleNode("FirstName").InnerText
                nPart.LastName = nNode.SelectSingleNode("LastName").InnerText
                nPart.Userinfo = nNode.Attributes("id").Value
            Next
            ' An empty class is only reported; the import still continues and can succeed with no
            ' participants.
            If nPartList.Count = 0 Then
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.NoStudents, MsgBoxStyle.OkOnly, My.Resources.Localization.NoDataAvailable, Nothing, "OK")
            End If

            'Populate the test info
            nData = _igor.WebService.GetKey(CStr(cboAssessment.SelectedItem.key))
            nDoc = New Xml.XmlDocument
            nDoc.LoadXml(nData)
            nTest.Name = cboAssessment.SelectedItem.Value
            nTest.Description = cboAssessment.SelectedItem.Value
            nTest.SessionType = TTSessionLibrary.TTSessionType.TorleVia
            nTest.Template.CorrectValue = 1
            nTest.Template.IncorrectValue = 0
            nTest.IsReadOnly = True
            ' These entries record where the question list came from, using the selected ids, the
            ' term text and the AssessmentID from the key.
            nTest.QuestionListSource("lmsname") = "IGOR"
            nTest.QuestionListSource("districtcode") = _igor.DistrictCode
            nTest.QuestionListSource("schoolcode") = cboSchool.SelectedItem.Key
            nTest.QuestionListSource("teacherid") = cboTeacher.SelectedItem.Key
            nTest.QuestionListSource("tcsid") = cboTCS.SelectedItem.Key
            nTest.QuestionListSource("assessmentterm") = cboTerm.SelectedItem.Value
            nTest.QuestionListSource("assessmentid") = nDoc.SelectSingleNode("//AssessmentID").InnerText

            'Create the questions
            For Each nNode In nDoc.SelectNodes("//Question")
                CorrectIndex = 0
                nQuestion = CType(nTest.AddQuestion(TTSessionLibrary.TTQuestionType.SingleResponse), TTSessionLibrary.MultiChoiceQuestion)
                nQuestion.BulletStyle = TTSessionLibrary.TTBulletStyle.ALPHA_UPPER
                ' CorrectAnswer is a 1-based choice number. Non-numeric text gives 0, which
                ' matches no choice, so that question gets no correct answer.
                If IsNumeric(nNode.SelectSingleNode("CorrectAnswer").InnerText) Then
                    CorrectIndex = CInt(nNode.SelectSingleNode("CorrectAnswer").InnerText)
                Else
                    CorrectIndex = 0
                End If
                NumberOfAnswers = CInt(nNode.SelectSingleNode("NumberOfChoice").InnerText)
                i = 1
                ' Adds NumberOfChoice generically labelled answers. Example: NumberOfChoice 4 and
                ' CorrectAnswer 3 add answers 1 to 4, with only answer 3 marked Correct.
                Do While i <= NumberOfAnswers
                    If i = CorrectIndex Then
                        nQuestion.AddAnswer(DisplayString(My.Resources.Localization.AnswerX, CStr(i)), TTSessionLibrary.TTValueType.Correct)
                    Else
                        nQuestion.AddAnswer(DisplayString(My.Resources.Localization.AnswerX, CStr(i)), TTSessionLibrary.TTValueType.Incorrect)
                    End If
                    i += 1
                Loop
            Next

            ' Zero questions or more than 250 leave res False, but the Finally block still stores
            ' the built test and list.
            If nTest.QuestionCount = 0 Then
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.NoQuestions, MsgBoxStyle.OkOnly, My.Resources.Localization.NoDataAvailable, Nothing, "OK")
            ElseIf nTest.QuestionCount > 250 Then
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.InvalidQuestionList250, MsgBoxStyle.OkOnly, My.Resources.Localization.InvalidQuestionList, Nothing, "OK")
            Else
                'Record Analytics
                Repository.Analytics.LMSImport(Repository.Analytics.LMSType.IGOR)
                res = True
            End If
        Catch ex As Exception
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ErrorLoadingData, MsgBoxStyle.OkOnly, My.Resources.Localization.NoDataAvailable, Nothing, "OK")
            res = False
            ' On any exception both results are discarded, so Test and PartList become Nothing.
            nPartList = Nothing
            nTest = Nothing
        Finally
            ' Runs on every path, so the properties always reflect this call and DownloadEnded
            ' always pairs with DownloadStarted.
            _partList = nPartList
            _test = nTest
            RaiseEvent DownloadEnded()
        End Try
        Return res
    End Function

End Class
