' Lets the user choose between classroom mode and a district test picked by subject and grade
' levels, using the course service from the supplied adapter. LoadData fills the subject combo and
' grade list once from XML replies, then resets the form to classroom mode. Changing the subject
' or the grades calls RefreshTests, which asks for tests matching the subject id and comma-joined
' grade ids and rebinds lstTests. UpdateApplyState keeps Apply enabled only in classroom mode or
' when exactly one test is selected. TestId and TestName return empty strings in classroom mode.
Imports Repository.StudentData
Imports VelviTra
Imports System.Xml
Imports ELLEREN.LMS.Services.PerformanceMatters
Imports ELLEREN.LMS.Services.PerformanceMatters.PerformanceMattersService

Public Class frmPM_TestSelection

    ''' <summary>
    ''' Supplies the session token, user id and course service used by every service call in this
    ''' form.
    ''' </summary>
    Private _ServiceAdapter As PerformanceMattersServiceAdapter
    ''' <summary>
    ''' Holds the subject id and comma-joined grade ids last sent to GetSubjectGradeTests; they are
    ''' reset to 0 and "" when either selection is empty.
    ''' </summary>
    Private _SubjectId As Double = 0.0
    Private _GradeLevels As String = ""
    ''' <summary>
    ''' Set to True only once both lists have items, so later LoadData calls skip the service
    ''' requests.
    ''' </summary>
    Private _HasData As Boolean

    Public Sub New(ByVal serviceAdapter As PerformanceMattersServiceAdapter)
        InitializeComponent()
        _ServiceAdapter = serviceAdapter
    End Sub

    Public ReadOnly Property TestId As String
        Get
            ' The returned value is the bound DictionaryEntry key, which is the testId text from
            ' the reply.
            If rdoClassroom.Checked = True Then Return "" Else Return Me.lstTests.SelectedValue
        End Get
    End Property

    Public ReadOnly Property TestName As String
        Get
            If rdoClassroom.Checked = True Then Return "" Else Return Me.lstTests.SelectedItem.value
        End Get
    End Property

    Public ReadOnly Property HasData As Boolean
        Get
            Return Me._HasData
        End Get
    End Property

    ''' <summary>
    ''' Set only by LoadData when a WebException occurs, and never cleared by this form.
    ''' </summary>
    Private _HasWebException As Boolean = False
    Public Property HasWebException As Boolean
        Get
            Return Me._HasWebException
        End Get
        Set(value As Boolean)
            Me._HasWebException = value
        End Set
    End Property

    ' Public members

    Public Sub LoadData()
        Dim mapResponse As StructMap
        Dim doc As New XmlDocument
        Dim settingNode As XmlNode
        Dim listData As List(Of DictionaryEntry)

        'Only load data one time
        If _HasData = False Then

            'Call webserivce to get data for subjects and grades
            Try
                listData = New List(Of DictionaryEntry)
                mapResponse = _ServiceAdapter.getPMCourseService.GetCourseSubjects(_ServiceAdapter.SessionToken, _ServiceAdapter.UserId, True)
                ' The reply's item(2) value is parsed as XML, the same as in the other two
                ' requests.
                doc.LoadXml(mapResponse.item(2).val)
                For Each settingNode In doc.GetElementsByTagName("subject")
                    ' If a subject element lacks either child node, InnerText throws and the
                    ' general Catch swallows it. The combo then stays unbound, and the count check
                    ' below reports no data.
                    listData.Add(New DictionaryEntry(settingNode.SelectSingleNode("subjectId").InnerText, settingNode.SelectSingleNode("subjectName").InnerText))
                Next

                Me.cboSubject.DisplayMember = "value"
                Me.cboSubject.ValueMember = "key"
                ' Binding the data source may raise SelectedIndexChanged, which runs RefreshTests.
                ' No grades are selected yet, so it only clears the test list.
                Me.cboSubject.DataSource = listData

                mapResponse = _ServiceAdapter.getPMCourseService.GetGradeLevels(_ServiceAdapter.SessionToken, _ServiceAdapter.UserId, True)
                ' A new list is created so the grade list is not bound to the same list as the
                ' subjects.
                listData = New List(Of DictionaryEntry)
                doc.LoadXml(mapResponse.item(2).val)
                For Each settingNode In doc.GetElementsByTagName("grade")
                    listData.Add(New DictionaryEntry(settingNode.SelectSingleNode("gradeLevelId").InnerText, settingNode.SelectSingleNode("gradeMoniker").InnerText))
                Next

                Me.lstGradeLevels.DisplayMember = "value"
                Me.lstGradeLevels.ValueMember = "key"
                Me.lstGradeLevels.DataSource = listData
            Catch ex As System.Net.WebException
                Me.HasWebException = True
                ' Leaves the method with _HasData still False, so the caller can retry and check
                ' HasWebException.
                Exit Sub
            Catch ex As Exception
            End Try

        End If

        ' Runs even when loading was skipped, so an empty list from a swallowed error leaves
        ' HasData False and the form not reset.
        If cboSubject.Items.Count = 0 OrElse lstGradeLevels.Items.Count = 0 Then
            _HasData = False
            Exit Sub
        End If

        ' Each successful call resets the form to classroom mode with the district controls
        ' disabled and no test selected.
        Me.rdoClassroom.Checked = True
        Me.grpDistrictInfo.Enabled = False
        Me.lstTests.SelectedItems.Clear()
        _HasData = True
    End Sub

    ' Private methods

    Private Sub RefreshTests()
        Dim mapResponse As StructMap
        Dim doc As New XmlDocument
        Dim settingNode As XmlNode
        Dim listData As New List(Of DictionaryEntry)
        Dim itemData As DictionaryEntry

        Try
            If Me.cboSubject.SelectedItem IsNot Nothing Then
                ' The subject key string is converted implicitly to Double. A non-numeric key
                ' throws and ends in the message dialog below.
                _SubjectId = Me.cboSubject.SelectedValue
            Else
                _SubjectId = 0
                Me.lstTests.DataSource = Nothing
                Me.lstTests.Items.Clear()
                Exit Sub
            End If

            'Update grades
            If Me.lstGradeLevels.SelectedItems.Count > 0 Then
                _GradeLevels = ""
                For Each itemData In Me.lstGradeLevels.SelectedItems
                    _GradeLevels &= itemData.Key & ","
                Next
                ' For selected grade keys "3" and "5", the loop builds "3,5," and this trims it to
                ' "3,5". The count check above guarantees there is a trailing comma to remove.
                _GradeLevels = _GradeLevels.Substring(0, _GradeLevels.Length - 1)
            Else
                _GradeLevels = ""
                Me.lstTests.DataSource = Nothing
                Me.lstTests.Items.Clear()
                Exit Sub
            End If

            'Call webservice to get test list
            mapResponse = _ServiceAdapter.getPMCourseService.GetSubjectGradeTests(_ServiceAdapter.SessionToken, _ServiceAdapter.UserId, _SubjectId, _GradeLevels, True)
            doc.LoadXml(mapResponse.item(2).val)
            For Each settingNode In doc.GetElementsByTagName("test")
                listData.Add(New DictionaryEntry(settingNode.SelectSingleNode("testId").InnerText, settingNode.SelectSingleNode("testName").InnerText))
            Next
            Me.lstTests.DisplayMember = "value"
            Me.lstTests.ValueMember = "key"
            Me.lstTests.DataSource = listData
        Catch ex As Exception
            ' Pop dialog
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.LMSServices_UnableConnect, MsgBoxStyle.OkCancel, "", Nothing, "OK")
            ' Any failure, whether from the service, the XML parsing or the conversion, leaves the
            ' test list empty after the message.
            Me.lstTests.DataSource = Nothing
            Me.lstTests.Items.Clear()
        End Try

        'Select nothing by default
        Me.lstTests.SelectedItems.Clear()

        ' The test list and its selection have just changed, so Apply must be re-evaluated.
        Call UpdateApplyState()

    End Sub

    Private Sub UpdateApplyState()
        If rdoClassroom.Checked = True Then
            Me.btnApply.Enabled = True
        Else
            ' District mode needs exactly one test, because TestId and TestName read a single
            ' selected item.
            If lstTests.SelectedItems.Count = 1 Then
                Me.btnApply.Enabled = True
            Else
                Me.btnApply.Enabled = False
            End If
        End If
    End Sub

    Private Sub rdoClassroom_CheckedChanged(sender As Object, e As EventArgs) Handles rdoClassroom.CheckedChanged
        Call UpdateApplyState()
    End Sub

    Private Sub lstTests_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstTests.SelectedIndexChanged
        Call UpdateApplyState()
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        RefreshTests()
    End Sub

    Private Sub lstGradeLevels_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstGradeLevels.SelectedIndexChanged
        RefreshTests()
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ' Setting OK is what marks an applied choice; Cancel only closes the form and leaves the
        ' result at its default.
        Me.DialogResult = DialogResult.OK
        ' Exit
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmPM_TestSelection_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated

    End Sub

    Private Sub rdoDistrict_CheckedChanged(sender As Object, e As EventArgs) Handles rdoDistrict.CheckedChanged
        ' The district group follows the radio button, and Apply is updated separately through the
        ' rdoClassroom handler.
        Me.grpDistrictInfo.Enabled = Me.rdoDistrict.Checked
    End Sub
End Class
