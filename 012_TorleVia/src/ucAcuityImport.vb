' Drives a cascading chooser that walks a remote web service from district to school, class,
' subject and assessment, then shows a checkbox grid of assignments, and finally turns the checked
' assignments into a TTSession answer key and a TTParticipantList. Each combo's
' SelectedIndexChanged handler either clears the levels below it or calls the matching Populate
' method. That method fetches its list through a Try* function and fills the next combo, so
' choosing an item there repeats the cycle one level down. The Try* functions start an
' asynchronous call tagged with a fresh token, then pump the message loop until the matching
' completion handler stores the reply in oCallbackContainer or oCallbackTestSession and sets
' bWorkCompleted. Setup must run first, since it supplies the service whose events those handlers
' listen to, and CreateTest is the step that fills the Test and PartList properties.
Imports Turning
Imports Lorvonia.TTSessionLibrary
Imports TorleVia.AcuityService

''' <summary>
''' The host reacts to DownloadStarted, DownloadEnded and ReadyStateChanged, then calls CreateTest
''' and reads Test and PartList once it returns True.
''' </summary>
Friend Class ucAcuityImport

    ''' <summary>
    ''' True only while a Populate method selects the single real entry of a combo itself. The
    ''' SelectedIndexChanged handler that fires synchronously from that assignment then keeps
    ''' oCurrentContainer instead of clearing it, so the next level can reuse the same reply.
    ''' </summary>
    Private bAutoSettingCombo As Boolean = False
    ''' <summary>
    ''' Set False when a Try* function starts a request, and set True by the matching completion
    ''' handler, by a timeout or by a failure; the Try* wait loop spins until it is True.
    ''' </summary>
    Private bWorkCompleted As Boolean
    ''' <summary>
    ''' The userState of the request the last Try* function started. The completion handlers ignore
    ''' the reply of any other request, such as one that comes after its wait timed out.
    ''' </summary>
    Private oPendingRequest As Object
    ''' <summary>
    ''' Timeout in seconds. The wait loops sleep 100 ms per pass and give up after kTimeOutLength *
    ''' 10 passes, so 10 * 10 = 100 passes, about ten seconds of sleep plus the time spent in
    ''' DoEvents.
    ''' </summary>
    Private Const kTimeOutLength As Integer = 10
    ''' <summary>
    ''' Reply carried over from an auto-selected level. A Populate method reads its list from here
    ''' instead of calling the service when this container already holds that list, and any manual
    ''' selection sets it back to Nothing.
    ''' </summary>
    Private oCurrentContainer As nameIdContainerVO
    ''' <summary>
    ''' Written only by the completion handlers and read by the Try* functions after their wait. It
    ''' holds the reply to the request started last.
    ''' </summary>
    Private oCallbackContainer As nameIdContainerVO
    ''' <summary>
    ''' Reply to the roster generation request; read by TryGenerateTest and then by CreateTest.
    ''' </summary>
    Private oCallbackTestSession As testSessionInfoVO
    ''' <summary>
    ''' Lookups rebuilt by each Populate method and keyed by the id that the combo entries carry as
    ''' their Value, so a selected entry maps back to its full object.
    ''' </summary>
    Private oDistricts As SortedList(Of Long, nameIdVO)
    Private oSchools As SortedList(Of Long, nameIdVO)
    Private oClasses As SortedList(Of Long, nameIdVO)
    Private oSubjects As SortedList(Of Long, nameIdVO)
    ''' <summary>
    ''' Assessments and assignments are keyed by string ids, unlike the Long ids of the levels
    ''' above.
    ''' </summary>
    Private oAssessments As SortedList(Of String, assessmentInfoVO)
    Private oAssignments As SortedList(Of String, assignmentInfoVO)
    ''' <summary>
    ''' Set only by CreateTest after a successful import; Nothing until then.
    ''' </summary>
    Private oTest As TTSession
    Private oPList As TTParticipantList

    ''' <summary>
    ''' Declared WithEvents, so assigning it in Setup attaches the Handles wsAcuity.* completion
    ''' handlers below.
    ''' </summary>
    Private WithEvents wsAcuity As ClickerService
    Private oAcuityService As LMS.Services.Accuity.AccuityServiceAdapter

    ''' <summary>
    ''' Raised at the start and end of each Populate method. When a single-entry level auto-selects,
    ''' the Populate calls nest, so the host can see several DownloadStarted events before the
    ''' matching DownloadEnded ones.
    ''' </summary>
    Public Event DownloadStarted()
    Public Event DownloadEnded()
    ''' <summary>
    ''' Sent False when the grid empties or the assessment is cleared; otherwise it reflects whether
    ''' at least one grid row is checked.
    ''' </summary>
    Public Event ReadyStateChanged(ByVal State As Boolean)

    ''' <summary>
    ''' Must be called before anything else. wsAcuity has to be assigned before InitFindAssessment
    ''' runs, because loading districts starts a request on it and waits for its completion event.
    ''' </summary>
    Public Sub Setup(ByVal oAcuity As LMS.Services.Accuity.AccuityServiceAdapter)
        oAcuityService = oAcuity
        wsAcuity = oAcuityService.WebService
        InitFindAssessment()
    End Sub

    Public ReadOnly Property Test() As TTSession
        Get
            Return oTest
        End Get
    End Property

    Public ReadOnly Property PartList() As TTParticipantList
        Get
            Return oPList
        End Get
    End Property

#Region "combo handlers"

    ''' <summary>
    ''' Index 0 is the placeholder entry and -1 means no selection; both clear every level below and
    ''' leave the group enabled. A real choice keeps gbAssessment disabled while the next level
    ''' loads, and the Populate method re-enables it at each Exit Sub and at its normal end.
    ''' </summary>
    Private Sub cboDistrict_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDistrict.SelectedIndexChanged
        gbAssessment.Enabled = False
        If cboDistrict.SelectedIndex <= 0 Then
            InitFindAssessmentCombo(cboSchool)
            InitFindAssessmentCombo(cboClass)
            InitFindAssessmentCombo(cboSubject)
            InitFindAssessmentCombo(cboAssessment)
            InitFindAssignmentGrid()
            oCurrentContainer = Nothing
            gbAssessment.Enabled = True
        Else
            ' A user choice drops any carried-over reply, so the schools are fetched for the new
            ' district. During an automatic selection the reply is kept, because it may already
            ' hold schoolList.
            If Not bAutoSettingCombo Then oCurrentContainer = Nothing
            PopulateSchoolCombo()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the district handler, one level lower: the placeholder clears class,
    ''' subject, assessment and the grid.
    ''' </summary>
    Private Sub cboSchool_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSchool.SelectedIndexChanged
        gbAssessment.Enabled = False
        If cboSchool.SelectedIndex <= 0 Then
            InitFindAssessmentCombo(cboClass)
            InitFindAssessmentCombo(cboSubject)
            InitFindAssessmentCombo(cboAssessment)
            InitFindAssignmentGrid()
            oCurrentContainer = Nothing
            gbAssessment.Enabled = True
        Else
            If Not bAutoSettingCombo Then oCurrentContainer = Nothing
            PopulateClassCombo()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern again; a real class choice loads the subjects.
    ''' </summary>
    Private Sub cboClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboClass.SelectedIndexChanged
        gbAssessment.Enabled = False
        If cboClass.SelectedIndex <= 0 Then
            InitFindAssessmentCombo(cboSubject)
            InitFindAssessmentCombo(cboAssessment)
            InitFindAssignmentGrid()
            oCurrentContainer = Nothing
            gbAssessment.Enabled = True
        Else
            If Not bAutoSettingCombo Then oCurrentContainer = Nothing
            PopulateSubjectCombo()
        End If
    End Sub

    ''' <summary>
    ''' A real subject choice loads the assessments. PopulateAssessmentCombo reads both the class
    ''' and the subject combos, so the class selection must already be a real entry.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        gbAssessment.Enabled = False
        If cboSubject.SelectedIndex <= 0 Then
            InitFindAssessmentCombo(cboAssessment)
            InitFindAssignmentGrid()
            oCurrentContainer = Nothing
            gbAssessment.Enabled = True
        Else
            If Not bAutoSettingCombo Then oCurrentContainer = Nothing
            PopulateAssessmentCombo()
        End If
    End Sub

    ''' <summary>
    ''' The assessment level has no combo below it. Clearing it also forgets the last reply and
    ''' tells the host that nothing can be imported, while a real choice fills the assignment grid.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        gbAssessment.Enabled = False
        If cboAssessment.SelectedIndex <= 0 Then
            InitFindAssignmentGrid()
            oCallbackContainer = Nothing
            RaiseEvent ReadyStateChanged(False)
            gbAssessment.Enabled = True
        Else
            PopulateAssignmentGrid()
        End If
    End Sub

#End Region

#Region "combo initializers"

    ''' <summary>
    ''' Resets all five combos and the cached replies, then loads districts. Always returns True; a
    ''' failed district load is reported by PopulateDistrictCombo itself.
    ''' </summary>
    Private Function InitFindAssessment() As Boolean
        InitFindAssessmentCombo(cboDistrict)
        InitFindAssessmentCombo(cboSchool)
        InitFindAssessmentCombo(cboClass)
        InitFindAssessmentCombo(cboSubject)
        InitFindAssessmentCombo(cboAssessment)
        ' Clearing the three containers makes the district load below go to the service rather
        ' than reuse an earlier reply.
        oCallbackContainer = Nothing
        oCallbackTestSession = Nothing
        oCurrentContainer = Nothing
        PopulateDistrictCombo()
        Return True
    End Function

    ''' <summary>
    ''' Removing rows one at a time raises RowsRemoved for each, which sends
    ''' ReadyStateChanged(False) once the grid is empty. The explicit CheckAssignmentRowCount covers
    ''' a grid that was already empty, where the loop raises nothing.
    ''' </summary>
    Private Sub InitFindAssignmentGrid()
        While dgvAssignments.Rows.Count > 0
            dgvAssignments.Rows.RemoveAt(0)
        End While
        CheckAssignmentRowCount()
    End Sub

    ''' <summary>
    ''' Items are DictionaryEntry objects, so "key" shows the name and "value" is the id read back
    ''' through SelectedItem.Value. The combo stays disabled until a Populate method fills it.
    ''' </summary>
    Private Sub InitFindAssessmentCombo(ByRef oCombo As ComboBox)
        If oCombo IsNot Nothing Then
            oCombo.DisplayMember = "key"
            oCombo.ValueMember = "value"
            oCombo.Items.Clear()
            oCombo.Enabled = False
        End If
    End Sub

#End Region

#Region "combo populators"

    ''' <summary>
    ''' Takes the district list from the carried-over container if it has one, otherwise fetches it.
    ''' With exactly one distinct district it selects entry 1 itself, which runs the district
    ''' handler and cascades downward; with more it selects the placeholder and waits for the user.
    ''' </summary>
    Private Sub PopulateDistrictCombo()
        RaiseEvent DownloadStarted()
        Dim oContainer As nameIdContainerVO
        If oCurrentContainer IsNot Nothing AndAlso oCurrentContainer.districtList IsNot Nothing Then
            oContainer = oCurrentContainer
        ElseIf TryFindDistricts() Then
            oContainer = oCallbackContainer
        Else
            RaiseEvent DownloadEnded()
            gbAssessment.Enabled = True
            Exit Sub
        End If
        Dim oList() As nameIdVO = oContainer.districtList
        oDistricts = New SortedList(Of Long, nameIdVO)
        If oList IsNot Nothing AndAlso oList.Length > 0 Then
            cboDistrict.Enabled = True
            cboDistrict.Items.Clear()
            ' Entry 0 is the placeholder and entries 1..n follow the list in order. This is why
            ' the handlers treat index 0 as nothing chosen, and why a single district sits at
            ' index 1.
            cboDistrict.Items.Add(DisplayString(My.Resources.Localization.ParanX, My.Resources.Localization.SelectDistrict))
            For i As Integer = 0 To oList.Length - 1
                Dim oItem As nameIdVO = oList(i)
                ' A repeated id replaces the earlier object in the lookup but still adds its own
                ' combo row, so the single-entry test below counts distinct ids. For example, two
                ' rows with id 7 give Count = 1, and row 1 is auto-selected.
                If Not oDistricts.ContainsKey(oItem.id) Then
                    oDistricts.Add(oItem.id, oItem)
                Else
                    oDistricts(oItem.id) = oItem
                End If
                Dim oEntry As New DictionaryEntry(oItem.name, oItem.id)
                cboDistrict.Items.Add(oEntry)
            Next
            If oDistricts.Count = 1 Then
                ' Set around the selection so that the synchronously fired handler keeps
                ' oCurrentContainer; this container is handed down in case it also carries the
                ' next level's list.
                bAutoSettingCombo = True
                oCurrentContainer = oContainer
                ' Raises cboDistrict_SelectedIndexChanged before the next line runs, which loads
                ' the schools while the flag is still True.
                cboDistrict.SelectedIndex = 1
                bAutoSettingCombo = False
            Else
                If oDistricts.Count > 1 Then
                    ' Moving to the placeholder fires the handler's reset branch, which clears the
                    ' lower combos.
                    cboDistrict.SelectedIndex = 0
                End If
                oCurrentContainer = Nothing
            End If
        Else
            ' An empty or missing list clears every level and the grid.
            MessageBox.Show(My.Resources.Localization.NoDistricts, My.Resources.Localization.NoDataAvailable)
            InitFindAssessmentCombo(cboDistrict)
            InitFindAssessmentCombo(cboSchool)
            InitFindAssessmentCombo(cboClass)
            InitFindAssessmentCombo(cboSubject)
            InitFindAssessmentCombo(cboAssessment)
            InitFindAssignmentGrid()
            RaiseEvent DownloadEnded()
            gbAssessment.Enabled = True
            Exit Sub
        End If
        RaiseEvent DownloadEnded()
        gbAssessment.Enabled = True
    End Sub

    ''' <summary>
    ''' Looks up the selected district through its id. The rest follows PopulateDistrictCombo,
    ''' fetching schools for that district unless the carried-over container already holds
    ''' schoolList.
    ''' </summary>
    Private Sub PopulateSchoolCombo()
        RaiseEvent DownloadStarted()

        'find our current district!!
        Dim oDistrict As nameIdVO
        ' SelectedItem is a DictionaryEntry, so Value is the district id added in
        ' PopulateDistrictCombo; the member is reached through late binding.
        oDistrict = oDistricts.Item(cboDistrict.SelectedItem.Value)

        If oDistrict IsNot Nothing Then
            Dim oContainer As nameIdContainerVO
            If oCurrentContainer IsNot Nothing AndAlso oCurrentContainer.schoolList IsNot Nothing Then
                oContainer = oCurrentContainer
            ElseIf TryFindSchools(oDistrict.id) Then
                oContainer = oCallbackContainer
            Else
                RaiseEvent DownloadEnded()
                gbAssessment.Enabled = True
                Exit Sub
            End If
            Dim oList() As nameIdVO = oContainer.schoolList
            oSchools = New SortedList(Of Long, nameIdVO)
            If oList IsNot Nothing AndAlso oList.Length > 0 Then
                cboSchool.Enabled = True
                cboSchool.Items.Clear()
                cboSchool.Items.Add(DisplayString(My.Resources.Localization.ParanX, My.Resources.Localization.SelectSchool))
                For i As Integer = 0 To oList.Length - 1
                    Dim oItem As nameIdVO = oList(i)
                    If Not oSchools.ContainsKey(oItem.id) Then
                        oSchools.Add(oItem.id, oItem)
                    Else
                        oSchools(oItem.id) = oItem
                    End If
                    Dim oEntry As New DictionaryEntry(oItem.name, oItem.id)
                    cboSchool.Items.Add(oEntry)
                Next
                If oSchools.Count = 1 Then
                    bAutoSettingCombo = True
                    oCurrentContainer = oContainer
                    cboSchool.SelectedIndex = 1
                    bAutoSettingCombo = False
                Else
                    If oSchools.Count > 1 Then
                        cboSchool.SelectedIndex = 0
                    End If
                    oCurrentContainer = Nothing
                End If
            Else
                MessageBox.Show(My.Resources.Localization.NoSchoolsForDistrict, My.Resources.Localization.NoDataAvailable)
                InitFindAssessmentCombo(cboSchool)
                InitFindAssessmentCombo(cboClass)
                InitFindAssessmentCombo(cboSubject)
                InitFindAssessmentCombo(cboAssessment)
                InitFindAssignmentGrid()
                RaiseEvent DownloadEnded()
                gbAssessment.Enabled = True
                Exit Sub
            End If
        Else
            RaiseEvent DownloadEnded()
            gbAssessment.Enabled = True
            Exit Sub
        End If
        RaiseEvent DownloadEnded()
        gbAssessment.Enabled = True
    End Sub

    ''' <summary>
    ''' Same shape as PopulateSchoolCombo, keyed by the selected school and filling cboClass.
    ''' </summary>
    Private Sub PopulateClassCombo()
        RaiseEvent DownloadStarted()

        'find our current school!!
        Dim oSchool As nameIdVO
        oSchool = oSchools.Item(cboSchool.SelectedItem.Value)

        If oSchool IsNot Nothing Then
            Dim oContainer As nameIdContainerVO
            If oCurrentContainer IsNot Nothing AndAlso oCurrentContainer.classList IsNot Nothing Then
                oContainer = oCurrentContainer
            ElseIf TryFindClasses(oSchool.id) Then
                oContainer = oCallbackContainer
            Else
                RaiseEvent DownloadEnded()
                gbAssessment.Enabled = True
                Exit Sub
            End If
            Dim oList() As nameIdVO = oContainer.classList
            oClasses = New SortedList(Of Long, nameIdVO)
            If oList IsNot Nothing AndAlso oList.Length > 0 Then
                cboClass.Enabled = True
                cboClass.Items.Clear()
                cboClass.Items.Add(DisplayString(My.Resources.Localization.ParanX, My.Resources.Localization.SelectClass))
                For i As Integer = 0 To oList.Length - 1
                    Dim oItem As nameIdVO = oList(i)
                    If Not oClasses.ContainsKey(oItem.id) Then
                        oClasses.Add(oItem.id, oItem)
                    Else
                        oClasses(oItem.id) = oItem
                    End If
                    Dim oEntry As New DictionaryEntry(oItem.name, oItem.id)
                    cboClass.Items.Add(oEntry)
                Next
                If oClasses.Count = 1 Then
                    bAutoSettingCombo = True
                    oCurrentContainer = oContainer
                    cboClass.SelectedIndex = 1
                    bAutoSettingCombo = False
                Else
                    If oClasses.Count > 1 Then
                        cboClass.SelectedIndex = 0
                    End If
                    oCurrentContainer = Nothing
                End If
            Else
                MessageBox.Show(My.Resources.Localization.NoClassesFor_School, My.Resources.Localization.NoDataAvailable)
                InitFindAssessmentCombo(cboClass)
                InitFindAssessmentCombo(cboSubject)
                InitFindAssessmentCombo(cboAssessment)
                InitFindAssignmentGrid()
                RaiseEvent DownloadEnded()
                gbAssessment.Enabled = True
                Exit Sub
            End If
        Else
            RaiseEvent DownloadEnded()
            gbAssessment.Enabled = True
            Exit Sub
        End If
        RaiseEvent DownloadEnded()
        gbAssessment.Enabled = True
    End Sub

    ''' <summary>
    ''' Same shape again, keyed by the selected class and filling cboSubject.
    ''' </summary>
    Private Sub PopulateSubjectCombo()
        RaiseEvent DownloadStarted()

        Dim oClass As nameIdVO
        oClass = oClasses.Item(cboClass.SelectedItem.value)

        If oClass IsNot Nothing Then
            Dim oContainer As nameIdContainerVO
            If oCurrentContainer IsNot Nothing AndAlso oCurrentContainer.subjectList IsNot Nothing Then
                oContainer = oCurrentContainer
            ElseIf TryFindSubjects(oClass.id) Then
                oContainer = oCallbackContainer
            Else
                RaiseEvent DownloadEnded()
                gbAssessment.Enabled = True
                Exit Sub
            End If
            Dim oList() As nameIdVO = oContainer.subjectList
            oSubjects = New SortedList(Of Long, nameIdVO)
            If oList IsNot Nothing AndAlso oList.Length > 0 Then
                cboSubject.Enabled = True
                cboSubject.Items.Clear()
                cboSubject.Items.Add(DisplayString(My.Resources.Localization.ParanX, My.Resources.Localization.SelectSubject))
                For i As Integer = 0 To oList.Length - 1
                    Dim oItem As nameIdVO = oList(i)
                    If Not oSubjects.ContainsKey(oItem.id) Then
                        oSubjects.Add(oItem.id, oItem)
                    Else
                        oSubjects(oItem.id) = oItem
                    End If
                    Dim oEntry As New DictionaryEntry(oItem.name, oItem.id)
                    cboSubject.Items.Add(oEntry)
                Next
                If oSubjects.Count = 1 Then
                    bAutoSettingCombo = True
                    oCurrentContainer = oContainer
                    cboSubject.SelectedIndex = 1
                    bAutoSettingCombo = False
                Else
                    If oSubjects.Count > 1 Then
                        cboSubject.SelectedIndex = 0
                    End If
                    oCurrentContainer = Nothing
                End If
            Else
                MessageBox.Show(My.Resources.Localization.NoSubjectsForClass, My.Resources.Localization.NoDataAvailable)
                InitFindAssessmentCombo(cboSubject)
                InitFindAssessmentCombo(cboAssessment)
                InitFindAssignmentGrid()
                RaiseEvent DownloadEnded()
                gbAssessment.Enabled = True
                Exit Sub
            End If
        Else
            RaiseEvent DownloadEnded()
            gbAssessment.Enabled = True
            Exit Sub
        End If
        RaiseEvent DownloadEnded()
        gbAssessment.Enabled = True
    End Sub

    ''' <summary>
    ''' Needs both the class and the subject ids, because the assessment request is made per class
    ''' and subject rather than per user.
    ''' </summary>
    Private Sub PopulateAssessmentCombo()
        RaiseEvent DownloadStarted()

        Dim oClass As nameIdVO
        oClass = oClasses.Item(cboClass.SelectedItem.value)

        Dim oSubject As nameIdVO
        oSubject = oSubjects.Item(cboSubject.SelectedItem.value)

        If oClass IsNot Nothing AndAlso oSubject IsNot Nothing Then
            Dim oContainer As nameIdContainerVO
            If oCurrentContainer IsNot Nothing AndAlso oCurrentContainer.assessmentList IsNot Nothing Then
                oContainer = oCurrentContainer
            ElseIf TryFindAssessments(oClass.id, oSubject.id) Then
                oContainer = oCallbackContainer
            Else
                RaiseEvent DownloadEnded()
                gbAssessment.Enabled = True
                Exit Sub
            End If
            Dim oList() As assessmentInfoVO = oContainer.assessmentList
            ' Keyed by testId; each combo entry carries testName as its Key and testId as its
            ' Value.
            oAssessments = New SortedList(Of String, assessmentInfoVO)
            If oList IsNot Nothing AndAlso oList.Length > 0 Then
                cboAssessment.Enabled = True
                cboAssessment.Items.Clear()
                cboAssessment.Items.Add(DisplayString(My.Resources.Localization.ParanX, My.Resources.Localization.SelectAssessment))
                For i As Integer = 0 To oList.Length - 1
                    Dim oItem As assessmentInfoVO = oList(i)
                    If Not oAssessments.ContainsKey(oItem.testId) Then
                        oAssessments.Add(oItem.testId, oItem)
                    Else
                        oAssessments(oItem.testId) = oItem
                    End If
                    Dim oEntry As New DictionaryEntry(oItem.testName, oItem.testId)
                    cboAssessment.Items.Add(oEntry)
                Next
                If oAssessments.Count = 1 Then
                    bAutoSettingCombo = True
                    oCurrentContainer = oContainer
                    cboAssessment.SelectedIndex = 1
                    bAutoSettingCombo = False
                Else
                    If oAssessments.Count > 1 Then
                        cboAssessment.SelectedIndex = 0
                    End If
                    oCurrentContainer = Nothing
                End If
            Else
                MessageBox.Show(My.Resources.Localization.NoAssessmentsForClassAndSubject, My.Resources.Localization.NoDataAvailable)
                InitFindAssessmentCombo(cboAssessment)
                InitFindAssignmentGrid()
                RaiseEvent DownloadEnded()
                gbAssessment.Enabled = True
                Exit Sub
            End If
        Else
            RaiseEvent DownloadEnded()
            gbAssessment.Enabled = True
            Exit Sub
        End If
        gbAssessment.Enabled = True
        RaiseEvent DownloadEnded()
    End Sub

    ''' <summary>
    ''' Fills the grid rather than a combo, so nothing auto-selects here. Each row starts checked,
    ''' shows the name and the start and end text, and keeps assignmentId in its Tag for CreateTest.
    ''' The grid is cleared before the request, so a failed load leaves it empty.
    ''' </summary>
    Private Sub PopulateAssignmentGrid()
        gbAssessment.Enabled = False
        InitFindAssignmentGrid()
        RaiseEvent DownloadStarted()

        Dim oClass As nameIdVO
        oClass = oClasses.Item(cboClass.SelectedItem.Value)

        Dim oSubject As nameIdVO
        oSubject = oSubjects.Item(cboSubject.SelectedItem.Value)

        Dim oAssessment As assessmentInfoVO
        ' Assessment ids are strings, matching the key type of oAssessments.
        oAssessment = oAssessments.Item(cboAssessment.SelectedItem.Value)

        If oClass IsNot Nothing AndAlso oSubject IsNot Nothing AndAlso oAssessment IsNot Nothing Then
            Dim oContainer As nameIdContainerVO
            ' Reused only when every level down to the assessment was auto-selected from one reply
            ' that already holds assignmentList.
            If oCurrentContainer IsNot Nothing AndAlso oCurrentContainer.assignmentList IsNot Nothing Then
                oContainer = oCurrentContainer
            ElseIf TryFindAssignments(oClass.id, oSubject.id, oAssessment.testId) Then
                oContainer = oCallbackContainer
            Else
                RaiseEvent DownloadEnded()
                gbAssessment.Enabled = True
                Exit Sub
            End If
            Dim oList() As assignmentInfoVO = oContainer.assignmentList
            oAssignments = New SortedList(Of String, assignmentInfoVO)
            If oList IsNot Nothing AndAlso oList.Length > 0 Then
                For i As Integer = 0 To oList.Length - 1
                    Dim oAssignment As assignmentInfoVO = oList(i)
                    oAssignments.Add(oAssignment.assignmentId, oAssignment)
                    ' Rows are added in list order, so row i matches oList(i). Each Add also
                    ' raises RowsAdded, which enables the select buttons.
                    dgvAssignments.Rows.Add()
                    dgvAssignments.Rows(i).Cells(0).Value = True
                    dgvAssignments.Rows(i).Cells(1).Value = oAssignment.name
                    ' Only the text before the first space is shown, so a value "X Y" becomes "X",
                    ' and a value with no space is shown whole.
                    If oAssignment.startDate.Contains(" ") Then
                        dgvAssignments.Rows(i).Cells(2).Value = oAssignment.startDate.Substring(0, oAssignment.startDate.IndexOf(" "))
                    Else
                        dgvAssignments.Rows(i).Cells(2).Value = oAssignment.startDate
                    End If
                    If oAssignment.endDate.Contains(" ") Then
                        dgvAssignments.Rows(i).Cells(3).Value = oAssignment.endDate.Substring(0, oAssignment.endDate.IndexOf(" "))
                    Else
                        dgvAssignments.Rows(i).Cells(3).Value = oAssignment.endDate
                    End If
                    ' CreateTest reads this Tag back to build the list of checked assignment ids.
                    dgvAssignments.Rows(i).Tag = oAssignment.assignmentId
                Next
            Else
                MessageBox.Show(My.Resources.Localization.NoAssignmentForAssessment, My.Resources.Localization.NoDataAvailable)
                InitFindAssignmentGrid()
                RaiseEvent DownloadEnded()
                gbAssessment.Enabled = True
                Exit Sub
            End If
        Else
            RaiseEvent DownloadEnded()
            gbAssessment.Enabled = True
            Exit Sub
        End If
        RaiseEvent DownloadEnded()
        gbAssessment.Enabled = True
    End Sub

#End Region

#Region "ws callers"

    ''' <summary>
    ''' Starts the district request and blocks until its reply arrives. The completion event is
    ''' raised on the UI thread, so the loop calls DoEvents to let that handler run; sleeping alone
    ''' would never see bWorkCompleted change. Returns True only when a container other than Nothing
    ''' came back, and shows a message for each failure.
    ''' </summary>
    Private Function TryFindDistricts() As Boolean
        bWorkCompleted = False
        ' A fresh token for each request; the completion handlers compare e.UserState to it by
        ' reference.
        oPendingRequest = New Object
        Dim passes As Integer = 0
        Try
            ' An exception while starting the call is treated like an empty reply: there is no
            ' wait, the no-data message is shown and the function returns False.
            wsAcuity.getDistrictListByUserAsync(oAcuityService.UserID, oPendingRequest)
        Catch ex As Exception
            oCallbackContainer = Nothing
            bWorkCompleted = True
            MessageBox.Show(My.Resources.Localization.NoDistricts, My.Resources.Localization.NoDataAvailable)
            Return False
        End Try
        While Not bWorkCompleted
            Threading.Thread.Sleep(100)
            Try
                ' DoEvents also processes user input and can run other handlers. An exception
                ' escaping one of them ends the wait with the error message.
                Application.DoEvents()
            Catch ex As Exception
                bWorkCompleted = True
                oCallbackContainer = Nothing
                MessageBox.Show(My.Resources.Localization.ErrorLoadingData, AKNAME)
                Return False
            End Try
            passes += 1
            ' With kTimeOutLength = 10 this fires on pass 100, after about ten seconds of sleep.
            If passes = (kTimeOutLength * 10) Then
                bWorkCompleted = True
                oCallbackContainer = Nothing
                MessageBox.Show(My.Resources.Localization.ConnectionTimeout, AKNAME)
                Return False
            End If
        End While
        ' A completion handler leaves oCallbackContainer as Nothing when e.Result threw, so a
        ' failed call ends up here.
        If oCallbackContainer IsNot Nothing Then
            Return True
        Else
            MessageBox.Show(My.Resources.Localization.NoDistricts, My.Resources.Localization.NoDataAvailable)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same wait pattern as TryFindDistricts, for the schools of one district.
    ''' </summary>
    Private Function TryFindSchools(ByVal lDistrictID As Long) As Boolean
        bWorkCompleted = False
        oPendingRequest = New Object
        Dim passes As Integer = 0
        Try
            wsAcuity.getSchoolListByUserAndDistrictAsync(oAcuityService.UserID, lDistrictID, oPendingRequest)
        Catch ex As Exception
            oCallbackContainer = Nothing
            bWorkCompleted = True
            MessageBox.Show(My.Resources.Localization.NoSchoolsForDistrict, My.Resources.Localization.NoDataAvailable)
            Return False
        End Try
        While Not bWorkCompleted
            Threading.Thread.Sleep(100)
            Try
                Application.DoEvents()
            Catch ex As Exception
                bWorkCompleted = True
                oCallbackContainer = Nothing
                MessageBox.Show(My.Resources.Localization.ErrorLoadingData, AKNAME)
                Return False
            End Try
            passes += 1
            If passes = (kTimeOutLength * 10) Then
                bWorkCompleted = True
                oCallbackContainer = Nothing
                MessageBox.Show(My.Resources.Localization.ConnectionTimeout, AKNAME)
                Return False
            End If
        End While
        If oCallbackContainer IsNot Nothing Then
            Return True
        Else
            MessageBox.Show(My.Resources.Localization.NoSchoolsForDistrict, My.Resources.Localization.NoDataAvailable)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same wait pattern, for the classes of one school.
    ''' </summary>
    Private Function TryFindClasses(ByVal lSchoolID As Long) As Boolean
        bWorkCompleted = False
        oPendingRequest = New Object
        Dim passes As Integer = 0
        Try
            wsAcuity.getClassListByUserAndSchoolAsync(oAcuityService.UserID, lSchoolID, oPendingRequest)
        Catch ex As Exception
            oCallbackContainer = Nothing
            bWorkCompleted = True
            MessageBox.Show(My.Resources.Localization.NoClassesFor_School, My.Resources.Localization.NoDataAvailable)
            Return False
        End Try
        While Not bWorkCompleted
            Threading.Thread.Sleep(100)
            Try
                Application.DoEvents()
            Catch ex As Exception
                bWorkCompleted = True
                oCallbackContainer = Nothing
                MessageBox.Show(My.Resources.Localization.ErrorLoadingData, AKNAME)
                Return False
            End Try
            passes += 1
            If passes = (kTimeOutLength * 10) Then
                bWorkCompleted = True
                oCallbackContainer = Nothing
                MessageBox.Show(My.Resources.Localization.ConnectionTimeout, AKNAME)
                Return False
            End If
        End While
        If oCallbackContainer IsNot Nothing Then
            Return True
        Else
            MessageBox.Show(My.Resources.Localization.NoClassesFor_School, My.Resources.Localization.NoDataAvailable)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same wait pattern, for the subjects of one class.
    ''' </summary>
    Private Function TryFindSubjects(ByVal lClassID As Long) As Boolean
        bWorkCompleted = False
        oPendingRequest = New Object
        Dim passes As Integer = 0
        Try
            wsAcuity.getSubjectsByUserAndClassAsync(oAcuityService.UserID, lClassID, oPendingRequest)
        Catch ex As Exception
            oCallbackContainer = Nothing
            bWorkCompleted = True
            MessageBox.Show(My.Resources.Localization.NoSubjectsForClass, My.Resources.Localization.NoDataAvailable)
            Return False
        End Try
        While Not bWorkCompleted
            Threading.Thread.Sleep(100)
            Try
                Application.DoEvents()
            Catch ex As Exception
                bWorkCompleted = True
                oCallbackContainer = Nothing
                MessageBox.Show(My.Resources.Localization.ErrorLoadingData, AKNAME)
                Return False
            End Try
            passes += 1
            If passes = (kTimeOutLength * 10) Then
                bWorkCompleted = True
                oCallbackContainer = Nothing
                MessageBox.Show(My.Resources.Localization.ConnectionTimeout, AKNAME)
                Return False
            End If
        End While
        If oCallbackContainer IsNot Nothing Then
            Return True
        Else
            MessageBox.Show(My.Resources.Localization.NoSubjectsForClass, My.Resources.Localization.NoDataAvailable)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same wait pattern; this request passes the class and subject ids but not the user id.
    ''' </summary>
    Private Function TryFindAssessments(ByVal lClassID As Long, ByVal lSubjectID As Long) As Boolean
        bWorkCompleted = False
        oPendingRequest = New Object
        Dim passes As Integer = 0
        Try
            wsAcuity.getAssessmentListAsync(lClassID, lSubjectID, oPendingRequest)
        Catch ex As Exception
            oCallbackContainer = Nothing
            bWorkCompleted = True
            MessageBox.Show(My.Resources.Localization.NoAssessmentsForClassAndSubject, My.Resources.Localization.NoDataAvailable)
            Return False
        End Try
        While Not bWorkCompleted
            Threading.Thread.Sleep(100)
            Try
                Application.DoEvents()
            Catch ex As Exception
                bWorkCompleted = True
                oCallbackContainer = Nothing
                MessageBox.Show(My.Resources.Localization.ErrorLoadingData, AKNAME)
                Return False
            End Try
            passes += 1
            If passes = (kTimeOutLength * 10) Then
                bWorkCompleted = True
                oCallbackContainer = Nothing
                MessageBox.Show(My.Resources.Localization.ConnectionTimeout, AKNAME)
                Return False
            End If
        End While
        If oCallbackContainer IsNot Nothing Then
            Return True
        Else
            MessageBox.Show(My.Resources.Localization.NoAssessmentsForClassAndSubject, My.Resources.Localization.NoDataAvailable)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same wait pattern, for the assignments of one assessment within a class and subject.
    ''' </summary>
    Private Function TryFindAssignments(ByVal lClassID As Long, ByVal lSubjectID As Long, ByVal sAssessmentID As String) As Boolean
        bWorkCompleted = False
        oPendingRequest = New Object
        Dim passes As Integer = 0
        Try
            wsAcuity.getAssignmentListAsync(lClassID, lSubjectID, sAssessmentID, oPendingRequest)
        Catch ex As Exception
            bWorkCompleted = True
            oCallbackContainer = Nothing
            MessageBox.Show(My.Resources.Localization.NoAssignmentForAssessment, My.Resources.Localization.NoDataAvailable)
            Return False
        End Try
        While Not bWorkCompleted
            Threading.Thread.Sleep(100)
            Try
                Application.DoEvents()
            Catch ex As Exception
                bWorkCompleted = True
                oCallbackContainer = Nothing
                MessageBox.Show(My.Resources.Localization.ErrorLoadingData, AKNAME)
                Return False
            End Try
            passes += 1
            If passes = (kTimeOutLength * 10) Then
                bWorkCompleted = True
                oCallbackContainer = Nothing
                MessageBox.Show(My.Resources.Localization.ConnectionTimeout, AKNAME)
                Return False
            End If
        End While
        If oCallbackContainer IsNot Nothing Then
            Return True
        Else
            MessageBox.Show(My.Resources.Localization.NoAssignmentForAssessment, My.Resources.Localization.NoDataAvailable)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same wait pattern, but the reply is a test session held in oCallbackTestSession. Success
    ''' also needs at least one question and at least one student. Both checks always run, so a
    ''' reply with neither shows two messages before returning False.
    ''' </summary>
    Private Function TryGenerateTest(ByVal lClassID As Long, ByVal lSubjectID As Long, ByVal saAssignments() As String) As Boolean
        bWorkCompleted = False
        oPendingRequest = New Object
        Dim passes As Integer = 0
        Try
            wsAcuity.generateClassRosterForAssignmentsAsync(lClassID, lSubjectID, saAssignments, oPendingRequest)
        Catch ex As Exception
            bWorkCompleted = True
            oCallbackTestSession = Nothing
            MessageBox.Show(My.Resources.Localization.SessionTransmissionError, AKNAME)
            Return False
        End Try
        While Not bWorkCompleted
            Threading.Thread.Sleep(100)
            Try
                Application.DoEvents()
            Catch ex As Exception
                MessageBox.Show(My.Resources.Localization.SessionTransmissionError, AKNAME)
                bWorkCompleted = True
                oCallbackTestSession = Nothing
                Return False
            End Try
            passes += 1
            If passes = (kTimeOutLength * 10) Then
                bWorkCompleted = True
                oCallbackTestSession = Nothing
                MessageBox.Show(My.Resources.Localization.ConnectionTimeout, AKNAME)
                Return False
            End If
        End While
        ' Reached with a value only when the completion handler stored a reply.
        If oCallbackTestSession IsNot Nothing Then
            Dim bSettingOK As Boolean = True
            If oCallbackTestSession.questionList Is Nothing OrElse oCallbackTestSession.questionList.Length = 0 Then
                MessageBox.Show(My.Resources.Localization.NoQuestionsForAssignment, My.Resources.Localization.NoDataAvailable)
                bSettingOK = False
            End If
            If oCallbackTestSession.studentList Is Nothing OrElse oCallbackTestSession.studentList.Length = 0 Then
                MessageBox.Show(My.Resources.Localization.NoParticipantsForAssignment, My.Resources.Localization.NoDataAvailable)
                bSettingOK = False
            End If
            Return bSettingOK
        Else
            MessageBox.Show(My.Resources.Localization.SessionTransmissionError, My.Resources.Localization.NoDataAvailable)
            Return False
        End If
    End Function

#End Region

#Region "ws callbacks"

    ''' <summary>
    ''' Ignores replies whose token is not the current one. Reading e.Result throws when the call
    ''' failed or was cancelled, so a failure becomes Nothing; either way the flag is set, so the
    ''' wait loop ends.
    ''' </summary>
    Private Sub wsAcuity_generateClassRosterForAssignmentsCompleted(ByVal sender As Object, ByVal e As generateClassRosterForAssignmentsCompletedEventArgs) Handles wsAcuity.generateClassRosterForAssignmentsCompleted
        If e.UserState IsNot oPendingRequest Then Exit Sub
        Try
            oCallbackTestSession = e.Result
        Catch ex As Exception
            oCallbackTestSession = Nothing
        End Try
        bWorkCompleted = True
    End Sub

    ''' <summary>
    ''' Same handler shape as the roster handler, but it stores a container instead; the four below
    ''' follow it exactly.
    ''' </summary>
    Private Sub wsAcuity_getAssessmentListCompleted(ByVal sender As Object, ByVal e As getAssessmentListCompletedEventArgs) Handles wsAcuity.getAssessmentListCompleted
        If e.UserState IsNot oPendingRequest Then Exit Sub
        Try
            oCallbackContainer = e.Result
        Catch ex As Exception
            oCallbackContainer = Nothing
        End Try
        bWorkCompleted = True
    End Sub

    Private Sub wsAcuity_getAssignmentListCompleted(ByVal sender As Object, ByVal e As getAssignmentListCompletedEventArgs) Handles wsAcuity.getAssignmentListCompleted
        If e.UserState IsNot oPendingRequest Then Exit Sub
        Try
            oCallbackContainer = e.Result
        Catch ex As Exception
            oCallbackContainer = Nothing
        End Try
        bWorkCompleted = True
    End Sub

    Private Sub wsAcuity_getClassListByUserAndSchoolCompleted(ByVal sender As Object, ByVal e As getClassListByUserAndSchoolCompletedEventArgs) Handles wsAcuity.getClassListByUserAndSchoolCompleted
        If e.UserState IsNot oPendingRequest Then Exit Sub
        Try
            oCallbackContainer = e.Result
        Catch ex As Exception
            oCallbackContainer = Nothing
        End Try
        bWorkCompleted = True
    End Sub

    Private Sub wsAcuity_getDistrictListByUserCompleted(ByVal sender As Object, ByVal e As getDistrictListByUserCompletedEventArgs) Handles wsAcuity.getDistrictListByUserCompleted
        If e.UserState IsNot oPendingRequest Then Exit Sub
        Try
            oCallbackContainer = e.Result
        Catch ex As Exception
            oCallbackContainer = Nothing
        End Try
        bWorkCompleted = True
    End Sub

    Private Sub wsAcuity_getSchoolListByUserAndDistrictCompleted(ByVal sender As Object, ByVal e As getSchoolListByUserAndDistrictCompletedEventArgs) Handles wsAcuity.getSchoolListByUserAndDistrictCompleted
        If e.UserState IsNot oPendingRequest Then Exit Sub
        Try
            oCallbackContainer = e.Result
        Catch ex As Exception
            oCallbackContainer = Nothing
        End Try
        bWorkCompleted = True
    End Sub

    Private Sub wsAcuity_getSubjectsByUserAndClassCompleted(ByVal sender As Object, ByVal e As getSubjectsByUserAndClassCompletedEventArgs) Handles wsAcuity.getSubjectsByUserAndClassCompleted
        If e.UserState IsNot oPendingRequest Then Exit Sub
        Try
            oCallbackContainer = e.Result
        Catch ex As Exception
            oCallbackContainer = Nothing
        End Try
        bWorkCompleted = True
    End Sub

#End Region

#Region "build session"

    ''' <summary>
    ''' Builds the session from the checked grid rows. It looks up the selected class, subject and
    ''' assessment, gathers each checked row's Tag, asks the service for a roster, then converts the
    ''' reply. Returns False without setting Test or PartList when any step fails or the reply has
    ''' more than 200 questions.
    ''' </summary>
    Public Function CreateTest() As Boolean
        Dim oClass As nameIdVO
        oClass = oClasses.Item(cboClass.SelectedItem.value)

        Dim oSubject As nameIdVO
        oSubject = oSubjects.Item(cboSubject.SelectedItem.value)

        Dim oAssessment As assessmentInfoVO
        oAssessment = oAssessments.Item(cboAssessment.SelectedItem.value)

        If oClass IsNot Nothing AndAlso oSubject IsNot Nothing AndAlso oAssessment IsNot Nothing Then
            Dim olstAssignments As New List(Of String)()
            For i As Integer = 0 To dgvAssignments.Rows.Count - 1
                ' Cell 0 is the check box column; Tag holds the assignment id stored by
                ' PopulateAssignmentGrid.
                If dgvAssignments.Rows(i).Cells(0).Value = True Then
                    olstAssignments.Add(CStr(dgvAssignments.Rows(i).Tag))
                End If
            Next
            ' Count - 1 is the upper bound, so with three checked rows the array spans 0 to 2, and
            ' with none it is declared as (-1), a zero-length array.
            Dim oAssignments(olstAssignments.Count - 1) As String
            For i As Integer = 0 To olstAssignments.Count - 1
                oAssignments(i) = olstAssignments(i)
            Next
            If TryGenerateTest(oClass.id, oSubject.id, oAssignments) Then
                ' Recorded only after the roster request succeeds, and before the size check
                ' below.
                Repository.Analytics.LMSImport(Repository.Analytics.LMSType.Acuity)
                Dim oAcuityTest As testSessionInfoVO = oCallbackTestSession
                ' Sessions with more than 200 questions are rejected; exactly 200 is accepted.
                If oAcuityTest Is Nothing OrElse oAcuityTest.questionList Is Nothing OrElse oAcuityTest.questionList.Length > 200 Then
                    MessageBox.Show(DisplayString(My.Resources.Localization.AssessmentNotCompatibleWithX, AKNAME), AKNAME)
                    Return False
                End If
                ' Test and PartList are replaced only after the size check passes, and both are
                ' built from the same reply.
                oTest = CreateAnswerKey(oAcuityTest, oAssessment.testName)
                oPList = CreateParticipantList(oAcuityTest)
                Return True
            End If
            Return False
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Works only from its arguments, not the controls. It maps each source question, in order, to
    ''' one question in a single version named "1". Multiple choice questions get one answer per
    ''' choice with the lettered correct answer marked; any other question becomes an Unknown
    ''' question, so positions still line up.
    ''' </summary>
    Public Function CreateAnswerKey(ByVal oTestSession As testSessionInfoVO, ByVal sAssessmentName As String) As TTSession
        Dim oTest As New TTSession(TTSessionType.TorleVia)
        ' The untouched name is kept for Description; only Name is shortened and cleaned.
        Dim sSourceName = sAssessmentName
        ' Names over 24 characters keep their first 21 and gain "...". A 30-character name
        ' therefore becomes exactly 24 characters, and a 24-character name is left alone.
        If sAssessmentName.Length > 24 Then
            sAssessmentName = sAssessmentName.Substring(0, 21) & "..."
        End If

        ' Each character outside the listed printable set, such as a tab or an accented letter, is
        ' replaced by "-" everywhere in the name. The loop walks the string as it was when the
        ' loop began, because reassigning the variable does not change what For Each enumerates.
        For Each c In sAssessmentName
            If Not ("!""#$%&'()*+,-./0123456789:;<=>?@ABCDEFGHIJKLMNOPQRSTUVWXYZ[\]^_`abcdefghijklmnopqrstuvwxyz{|}~ ").Contains(c.ToString()) Then
                sAssessmentName = sAssessmentName.Replace(c, "-")
            End If
        Next
        oTest.Name = sAssessmentName
        oTest.Description = sSourceName
        oTest.SessionType = TTSessionType.TorleVia
        ' A correct answer scores 1 and an incorrect one 0, so a total equals the number of
        ' correct answers.
        oTest.Template.CorrectValue = 1
        oTest.Template.IncorrectValue = 0
        oTest.IsReadOnly = True

        ' Records on the session where the questions came from, together with the source test id.
        oTest.QuestionListSource("lmsname") = "Acuity"
        oTest.QuestionListSource("testid") = oTestSession.testId

        Dim oActiveVersion As TTVersion = oTest.AddVersion("1")

        Dim oQuestionInfo As questionInfoVO
        Dim oQuestion As TTQuestion
        For Each oQuestionInfo In oTestSession.questionList
            ' A question counts as multiple choice only when it has at least one choice and a
            ' non-empty correct letter.
            If oQuestionInfo.noOfChoices > 0 AndAlso oQuestionInfo.correctAnswer IsNot Nothing AndAlso oQuestionInfo.correctAnswer <> "" Then
                'multichoice question:
                oQuestion = oTest.AddQuestion(TTQuestionType.SingleResponse)
                oActiveVersion.AddQuestion(oQuestion)
                Dim oMCQ As MultiChoiceQuestion = DirectCast(oQuestion, MultiChoiceQuestion)
                oMCQ.BulletStyle = TTBulletStyle.ALPHA_UPPER
                Dim idx As Integer = 0
                ' Asc reads the first character, and 65 is the code of "A". So "A" gives 0, and
                ' "C" gives 2, which marks the third answer. A letter past the last choice, such
                ' as "E" with four choices, leaves no answer marked.
                Dim iCorrect As Integer = Asc(oQuestionInfo.correctAnswer) - 65
                For idx = 0 To oQuestionInfo.noOfChoices - 1
                    If idx = iCorrect Then
                        ' Labels are numbered from 1, so index 2 is shown as answer 3, while the
                        ' bullets show letters.
                        oMCQ.AddAnswer(DisplayString(My.Resources.Localization.AnswerX, idx + 1), TTValueType.Correct)
                    Else
                        oMCQ.AddAnswer(DisplayString(My.Resources.Localization.AnswerX, idx + 1))
                    End If
                Next
            Else
                'non-multichoice question:
                oQuestion = oTest.AddQuestion(TTQuestionType.Unknown)
                ' Still added so that the question count and order match the source list.
                oActiveVersion.AddQuestion(oQuestion)
            End If
        Next
        Return oTest
    End Function

    ''' <summary>
    ''' Creates one participant per student under four headers. Userinfo and the last header both
    ''' carry the student id.
    ''' </summary>
    Private Function CreateParticipantList(ByVal oTestSession As testSessionInfoVO) As TTParticipantList
        Dim oList As New TTParticipantList
        ' The list is named after the assessment combo's visible text.
        oList.Name = cboAssessment.Text
        oList.AddHeader("firstname")
        oList.AddHeader("lastname")
        oList.AddHeader("userid")
        oList.AddHeader("Acuity ID")
        For Each oStudent As studentInfoVO In oTestSession.studentList
            Dim oParticipant As TTParticipant = oList.AddParticipant()
            oParticipant.FirstName = oStudent.firstName
            oParticipant.LastName = oStudent.lastName
            oParticipant.Userinfo = oStudent.studentId
            ' ShowGUID is given a new Guid for each participant, so importing the same roster
            ' twice yields different IDs.
            oParticipant.ID = PublicMethods.ShowGUID(Guid.NewGuid())

            ' The last header holds the student id as text.
            oParticipant.Header("Acuity ID") = oStudent.studentId.ToString
        Next
        Return oList
    End Function

#End Region

#Region "selection handlers"

    ''' <summary>
    ''' Committing the edit on mouse up makes a check box click raise CellValueChanged right away,
    ''' instead of when the cell loses focus.
    ''' </summary>
    Private Sub dgvAssignments_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvAssignments.CellMouseUp
        dgvAssignments.EndEdit()
    End Sub

    Private Sub dgvAssignments_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvAssignments.MouseUp
        dgvAssignments.EndEdit()
    End Sub

    ''' <summary>
    ''' Only the check box column matters: the host is told the import is ready when any row is
    ''' checked, and not ready when none is.
    ''' </summary>
    Private Sub dgvAssignments_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvAssignments.CellValueChanged
        If e.ColumnIndex = 0 Then
            For r As Integer = 0 To dgvAssignments.Rows.Count - 1
                If dgvAssignments.Rows(r).Cells(0).Value = True Then
                    RaiseEvent ReadyStateChanged(True)
                    Exit Sub
                End If
            Next
            RaiseEvent ReadyStateChanged(False)
        End If
    End Sub

    Private Sub btnDeselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeselectAll.Click
        ChangeAllAssignmentSelection(False)
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        ChangeAllAssignmentSelection(True)
    End Sub

    Private Sub ChangeAllAssignmentSelection(ByVal SelectAll As Boolean)
        For r As Integer = 0 To dgvAssignments.Rows.Count - 1
            dgvAssignments.Rows(r).Cells(0).Value = SelectAll
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Adding or removing rows keeps the two select buttons enabled only while the grid has rows.
    ''' </summary>
    Private Sub dgvAssignments_RowsAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgvAssignments.RowsAdded
        CheckAssignmentRowCount()
    End Sub

    Private Sub dgvAssignments_RowsRemoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles dgvAssignments.RowsRemoved
        CheckAssignmentRowCount()
        ' An empty grid cannot be imported, so the host is told as soon as the last row goes.
        If dgvAssignments.Rows.Count = 0 Then
            RaiseEvent ReadyStateChanged(False)
        End If
    End Sub

    Private Sub CheckAssignmentRowCount()
        btnSelectAll.Enabled = dgvAssignments.Rows.Count > 0
        btnDeselectAll.Enabled = dgvAssignments.Rows.Count > 0
    End Sub

End Class
