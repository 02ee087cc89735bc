' A two-page wizard dialog that gathers items to rank, up to three criteria and a rating scale,
' then generates PowerPoint polling slides and a closing ranking chart slide. Page one collects
' items (typed or imported, capped at 200 entries of 200 characters) and criteria; page two picks
' standard or paired comparison, the no-preference answer, grouping order and the scale rows. The
' first press of btnContinue validates and switches pages; the second calls CreateRanking, which
' copies the controls into _items, _scale and _criteria and builds one slide per item or pair per
' criterion. The first slide becomes _baseSlide and is copied to the clipboard, so later slides
' are pasted copies. _isScaleChanging stops lstvScale_ItemChecked from reacting while code changes
' check states.
Imports Lorvonia.TTSessionLibrary

Public Class frmRankingWizard

#Region "Private Members"
    ''' <summary>
    ''' Starts True so the ItemChecked events raised while the constructor adds and checks the ten
    ''' rows are ignored; Activated clears it.
    ''' </summary>
    Private _isScaleChanging As Boolean = True
    ''' <summary>
    ''' While True, scale labels are rebuilt from the localized default texts whenever the checked
    ''' range changes; importing or editing a label turns it off, and Reset turns it back on.
    ''' </summary>
    Private _usingDefaultScale As Boolean = True

    Private _pairedComparison As Boolean
    Private _noPreference As Boolean
    Private _groupByCriteria As Boolean

    ''' <summary>
    ''' These three lists are refilled from the controls at the start of every CreateRanking run and
    ''' then read by the slide builders.
    ''' </summary>
    Private _items As New List(Of TTRankingItem)
    Private _criteria As New List(Of String)
    Private _scale As New List(Of String)

    ''' <summary>
    ''' Reset to Nothing at the start of each run, so the first slide built in a run creates and
    ''' copies the template that later slides are pasted from.
    ''' </summary>
    Private _baseSlide As TPRankingDataSlide = Nothing

    Private _slideCount As Integer
    ''' <summary>
    ''' Starts at 1 so UpdateSlideCount never divides by zero, even before CreateRanking sets the
    ''' real total.
    ''' </summary>
    Private _maxSlides As Integer = 1

    ''' <summary>
    ''' Holds the last factor passed to ScaleControl, or (1,1) until then, and is used to scale
    ''' fixed pixel sizes.
    ''' </summary>
    Private _scaleFactor As New SizeF(1, 1)
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Fills the scale with ten checked rows. Later code strips the label text up to the first ".
    ''' ", so every label must start with its number followed by ". ".
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        For n As Integer = 0 To 9
            lstvScale.Items.Add("")
            lstvScale.Items(n).Checked = True
            If _usingDefaultScale Then
                lstvScale.Items(n).Text = DisplayString(My.Resources.Localization.DefaultRankItem, n + 1)
            End If
        Next

        If _usingDefaultScale Then
            ' The end rows get the low and high labels, so a fresh scale reads low at row 1 and
            ' high at row 10.
            lstvScale.Items(0).Text = DisplayString(My.Resources.Localization.LowRankItem, 1)
            lstvScale.Items(9).Text = DisplayString(My.Resources.Localization.HighRankItem, 10)
        End If

        ' With IntegralHeight off the list takes the exact height set below instead of snapping to
        ' whole rows; 134 is multiplied by the vertical scale factor.
        lstItems.IntegralHeight = False
        lstItems.Height = 134 * _scaleFactor.Height

        btnContinue.Text = My.Resources.Localization.NextText

    End Sub
#End Region

#Region "Form Events"

    Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
        ' The factor is stored before the base call so later size calculations match the form's
        ' DPI scaling.
        _scaleFactor = factor
        MyBase.ScaleControl(factor, specified)
    End Sub

    ''' <summary>
    ''' One button drives both pages: on page one it validates and moves to page two, on page two it
    ''' generates the slides and closes the form.
    ''' </summary>
    Private Sub btnContinue_Click(sender As System.Object, e As System.EventArgs) Handles btnContinue.Click
        If (pnlPage1.Visible = True) Then
            ' Needs at least two items and a non-blank first criterion; otherwise the user stays
            ' on page one.
            If (lstItems.Items.Count < 2) OrElse (Trim(txtXAxis.Text) = "") Then
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.Need2Items1Criteria, MsgBoxStyle.OkOnly, Text, Nothing, "OK")
            Else
                Me.SuspendLayout()
                pnlPage1.Visible = False
                pnlPageTwo.Visible = True
                btnBack.Visible = True

                btnContinue.Text = My.Resources.Localization.CreateText

                ' txtZAxis is enabled only once txtYAxis has text, so this picks the preview for
                ' two or three criteria versus one.
                If txtZAxis.Enabled Then
                    picCriteria.Image = My.Resources.Criteria_2_3
                Else
                    picCriteria.Image = My.Resources.Criteria_1
                End If

                ' Paired comparison needs n(n-1)/2 slides per criterion: 20 items give 190, 21
                ' give 210, so above 20 items the wizard forces standard comparison.
                If lstItems.Items.Count > 20 Then
                    optStandardComparison.Checked = True
                    optPairedComparison.Enabled = False
                    chkNoPreference.Enabled = False
                Else
                    optPairedComparison.Enabled = True
                End If

                Me.ResumeLayout(True)
            End If
        Else
            ' CreateRanking reports its own errors, so Close runs whether or not generation
            ' succeeded.
            CreateRanking()
            Close()
        End If
    End Sub

    Private Sub btnBack_Click(sender As System.Object, e As System.EventArgs) Handles btnBack.Click
        ' Returns to page one and restores the Next caption that page two replaced with Create.
        Me.SuspendLayout()
        pnlPage1.Visible = True
        pnlPageTwo.Visible = False
        btnBack.Visible = False

        btnContinue.Text = My.Resources.Localization.NextText

        Me.ResumeLayout(True)
    End Sub

    Private Sub btnItemsImport_Click(sender As System.Object, e As System.EventArgs) Handles btnItemsImport.Click
        ' Import stops with a message once 200 items exist, keeping the lines already added;
        ' longer lines are cut to 200 characters and empty lines are skipped.
        Dim items() As String = FileControl.LoadTextFile
        If Not items Is Nothing Then
            For Each sItem In items
                If (lstItems.Items.Count > 199) Then
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ImportLimit200Items, MsgBoxStyle.OkOnly, Text, Nothing, "OK")
                    Return
                End If
                If sItem.Length > 200 Then
                    sItem = sItem.Substring(0, 200)
                End If
                If sItem.Length > 0 Then
                    lstItems.Items.Add(sItem)
                End If
            Next
        End If
    End Sub

    Private Sub btnItemsSave_Click(sender As System.Object, e As System.EventArgs) Handles btnItemsSave.Click
        ' Writes every item in list order as one array entry for the file.
        Dim sCriteria(lstItems.Items.Count - 1) As String

        For n As Integer = 0 To lstItems.Items.Count - 1
            sCriteria(n) = lstItems.Items(n)
        Next

        FileControl.SaveTextFile(sCriteria)
    End Sub

    ''' <summary>
    ''' Only checked rows are saved, and each has its "n. " prefix removed by splitting at the first
    ''' ". " into two parts and keeping the second, so "3. Good" saves as "Good".
    ''' </summary>
    Private Sub btnSaveScale_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveScale.Click
        Dim arrScale(0) As String

        For n As Integer = 0 To lstvScale.Items.Count - 1
            If lstvScale.Items(n).Checked Then
                ' The array is grown to index n before the assignment; checked rows form a run
                ' from the top, so n follows the order of the saved entries.
                ReDim Preserve arrScale(n)
                arrScale(n) = Split(lstvScale.Items(n).Text, ". ", 2)(1)
            End If
        Next

        FileControl.SaveTextFile(arrScale)
    End Sub

    ''' <summary>
    ''' The first ten lines of the file become checked rows numbered "n. line", cut to 200
    ''' characters including the prefix; any rows left over get unchecked default labels. A
    ''' four-line file yields rows 1–4 checked and rows 5–10 unchecked; lines after the tenth are
    ''' ignored.
    ''' </summary>
    Private Sub btnImportScale_Click(sender As System.Object, e As System.EventArgs) Handles btnImportScale.Click
        Dim arrScale() As String
        Dim sItem As String
        Dim n As Integer = 0

        arrScale = FileControl.LoadTextFile
        If Not arrScale Is Nothing Then
            ' The flag is raised before Clear and Add so ItemChecked does not rearrange rows while
            ' they are rebuilt.
            _isScaleChanging = True
            lstvScale.Items.Clear()
            For n = 0 To 9
                If (n < arrScale.Length) Then
                    sItem = arrScale(n)
                    sItem = (n + 1) & ". " & sItem
                    If (sItem.Length > 200) Then
                        sItem = sItem.Substring(0, 200)
                    End If
                    lstvScale.Items.Add(sItem)
                    lstvScale.Items(n).Checked = True
                Else
                    lstvScale.Items.Add(DisplayString(My.Resources.Localization.DefaultRankItem, n + 1))
                    lstvScale.Items(n).Checked = False
                End If
            Next
            _usingDefaultScale = False
            _isScaleChanging = False
        End If
    End Sub

    ''' <summary>
    ''' Adds the trimmed text, refusing at 200 items and cutting the text to 200 characters.
    ''' </summary>
    Private Sub btnAddItem_Click(sender As System.Object, e As System.EventArgs) Handles btnAddItem.Click
        Dim sItem As String
        If Trim(txtNewItem.Text) <> "" Then
            If (lstItems.Items.Count > 199) Then
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.Limit200Items, MsgBoxStyle.OkOnly, Text, Nothing, "OK")
                Return
            End If
            sItem = Trim(txtNewItem.Text)
            If (sItem.Length > 200) Then
                sItem = sItem.Substring(0, 200)
            End If
            lstItems.Items.Add(sItem)
            txtNewItem.Text = ""
        End If
    End Sub

    Private Sub txtNewItem_PreviewKeyDown(sender As System.Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtNewItem.PreviewKeyDown
        ' Enter adds the box text as it stands and clears the box.
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Return Then
            If txtNewItem.Text <> "" Then
                lstItems.Items.Add(txtNewItem.Text)
                txtNewItem.Text = ""
            End If
        End If
    End Sub

    Private Sub txtNewItem_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtNewItem.TextChanged
        ' Keeps the Add button disabled while the box is empty.
        If (txtNewItem.Text = "") Then
            btnAddItem.Enabled = False
        Else
            btnAddItem.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps criteria packed from the top: if X is emptied while Y has text, Y moves to X and Z to
    ''' Y. For example X="", Y="Cost", Z="Speed" becomes X="Cost", Y="Speed", Z="". Each empty box
    ''' then disables the box after it.
    ''' </summary>
    Private Sub txtXAxis_LostFocus(sender As System.Object, e As System.EventArgs) Handles txtXAxis.LostFocus
        If (txtXAxis.Text = "") AndAlso (txtYAxis.Text <> "") Then
            txtXAxis.Text = txtYAxis.Text
            txtYAxis.Text = txtZAxis.Text
            txtZAxis.Text = ""
        End If
        If txtYAxis.Text.Length = 0 Then
            txtZAxis.Enabled = False
        End If
        If txtXAxis.Text.Length = 0 Then
            txtYAxis.Enabled = False
        End If
    End Sub

    Private Sub txtXAxis_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtXAxis.TextChanged
        ' Typing in X enables Y; disabling happens only in the LostFocus handlers.
        If txtXAxis.Text.Length > 0 Then
            txtYAxis.Enabled = True
        End If
    End Sub

    Private Sub txtYAxis_LostFocus(sender As System.Object, e As System.EventArgs) Handles txtYAxis.LostFocus
        ' Same packing as the X handler, one level down: an empty Y takes Z's text.
        If (txtYAxis.Text = "") AndAlso (txtZAxis.Text <> "") Then
            txtYAxis.Text = txtZAxis.Text
            txtZAxis.Text = ""
        End If
        If txtYAxis.Text.Length = 0 Then
            txtZAxis.Enabled = False
        End If
    End Sub

    Private Sub txtYAxis_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtYAxis.TextChanged
        ' Typing in Y enables Z, which page two reads to choose the criteria preview.
        If txtYAxis.Text.Length > 0 Then
            txtZAxis.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the ten checked default rows with the low and high end labels, with ItemChecked
    ''' held off by the flag.
    ''' </summary>
    Private Sub btnResetScale_Click(sender As System.Object, e As System.EventArgs) Handles btnResetScale.Click
        Dim n As Integer
        _isScaleChanging = True
        lstvScale.Items.Clear()
        For n = 0 To 9
            If (n = 0) Then
                lstvScale.Items.Add(DisplayString(My.Resources.Localization.LowRankItem, n + 1))
            Else
                If (n = 9) Then
                    lstvScale.Items.Add(DisplayString(My.Resources.Localization.HighRankItem, n + 1))
                Else
                    lstvScale.Items.Add(DisplayString(My.Resources.Localization.DefaultRankItem, n + 1))
                End If
            End If
            lstvScale.Items(n).Checked = True
        Next
        _usingDefaultScale = True
        _isScaleChanging = False
    End Sub

    Private Sub lstvScale_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lstvScale.AfterLabelEdit
        ' Label is Nothing when the edit ends with no change, so nothing is done then.
        If e.Label IsNot Nothing Then
            ' Blank or all-space labels are rejected and the old text stays.
            If ((e.Label = "") Or (e.Label.Replace(" ", "") = "")) Then
                e.CancelEdit = True
            Else
                ' The edit is cancelled after the text is set so the ListView keeps the numbered
                ' text rather than the raw label; editing row index 2 to "Good" stores "3. Good".
                lstvScale.Items(e.Item).Text = (e.Item + 1).ToString & ". " & e.Label
                e.CancelEdit = True
                _usingDefaultScale = False
            End If
        End If
    End Sub

    Private Sub lstvScale_DoubleClick(sender As Object, e As System.EventArgs) Handles lstvScale.DoubleClick
        ' Starts in-place editing of the focused row; with FauxListView the event may arrive with
        ' e as Nothing, which this handler never reads.
        If lstvScale.FocusedItem IsNot Nothing Then
            lstvScale.FocusedItem.BeginEdit()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the checked rows contiguous from the top with at least two. With k the clicked row's
    ''' index, rows 0 to max(2, k+1)-1 end up checked and the rest unchecked, whichever way the
    ''' click went. Clicking row index 5 leaves rows 1–6 checked; clicking row index 0 leaves rows
    ''' 1–2 checked.
    ''' </summary>
    Private Sub lstvScale_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles lstvScale.ItemChecked
        Dim n As Integer, last As Integer

        If _isScaleChanging = False Then

            ' Raised during the loops so the Checked assignments below don't re-enter this
            ' handler; BeginUpdate and EndUpdate make the list redraw once.
            _isScaleChanging = True
            lstvScale.BeginUpdate()
            last = e.Item.Index
            If last < 2 Then
                last = 2
            Else
                last = last + 1
            End If

            For n = 0 To last - 1
                lstvScale.Items(n).Checked = True
                If _usingDefaultScale Then
                    lstvScale.Items(n).Text = DisplayString(My.Resources.Localization.DefaultRankItem, n + 1)
                End If
            Next

            If _usingDefaultScale Then
                lstvScale.Items(0).Text = DisplayString(My.Resources.Localization.LowRankItem, 1)
                ' With the default scale, the high label moves to the last checked row, e.g. row 6
                ' when six rows are checked.
                lstvScale.Items(last - 1).Text = DisplayString(My.Resources.Localization.HighRankItem, last)
            End If

            For n = last To 9
                lstvScale.Items(n).Checked = False
                If _usingDefaultScale Then
                    lstvScale.Items(n).Text = DisplayString(My.Resources.Localization.DefaultRankItem, n + 1)
                End If
            Next

            lstvScale.EndUpdate()
            _isScaleChanging = False
        End If
    End Sub

    Private Sub frmRankingWizard_Activated(sender As Object, e As System.EventArgs) Handles MyBase.Activated
        'minor kluge to handle an issue where the scale changing flag is somehow raised
        _isScaleChanging = False
    End Sub

    Private Sub lstItems_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles lstItems.PreviewKeyDown
        ' Removes every selected item; index 0 of SelectedIndices is taken each pass because the
        ' indices shift after each removal.
        If e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back Then
            While lstItems.SelectedItems.Count > 0
                lstItems.Items.RemoveAt(lstItems.SelectedIndices(0))
            End While
        End If
    End Sub

    Private Sub lstvScale_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles lstvScale.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Return Then
            ' Enter edits a row only when exactly one is selected.
            If lstvScale.SelectedIndices.Count = 1 Then
                lstvScale.Items(lstvScale.SelectedIndices(0)).BeginEdit()
            End If
        End If
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Builds one pairwise slide: the criterion is the question and the two item names, plus an
    ''' optional no-preference answer, are the choices. The first call in a run creates the template
    ''' slide, copies it to the clipboard and records its position. Later calls paste after the last
    ''' inserted slide and swap in the new question, so the clipboard must still hold the template.
    ''' The Static iInsert belongs to this function alone.
    ''' </summary>
    Private Function CreatePairedSlide(ByVal iFirst As Integer, ByVal iSecond As Integer, ByVal iCriteria As Integer) As TPRankingDataSlide
        Dim question As MultiChoiceQuestion
        Dim chartType As ITPChart.TpChartType
        Static iInsert As Integer = 0

        question = CType(New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)

        ' The settings below are assigned after this call, so they win over any value it sets for
        ' the same properties.
        TPSlides.QuestionSettings(question)

        question.ResponseLimit = 1
        question.ShowResults = chkShowChart.Checked
        question.FirstResponseOnly = chkFirstResponse.Checked
        question.Text = _criteria(iCriteria)
        question.AddAnswer(_items(iFirst).Name, TTValueType.NoValue)
        question.AddAnswer(_items(iSecond).Name, TTValueType.NoValue)
        If (_noPreference) Then
            question.AddAnswer(My.Resources.Localization.NoPreference, TTValueType.NoValue)
        End If

        If (_baseSlide Is Nothing) Then
            If chkShowChart.Checked = False Then
                chartType = ITPChart.TpChartType.NONE
            Else
                chartType = ITPChart.TpChartType.VERTICAL
            End If
            ' The chart type follows the Show Chart box: none when unchecked, vertical when
            ' checked.
            _baseSlide = CType(TPSlides.CreateSpecialPollingSlide(question, chartType, ITPSlide.TPSlideType.RankingDataSlide, False), TPRankingDataSlide)
            _baseSlide.PowerPointSlide.Copy()
            iInsert = _baseSlide.PowerPointSlide.SlideIndex
            Return _baseSlide
        Else
            ' Paste returns the inserted range and Item(1) is the new slide; iInsert moves forward
            ' so each slide lands after the previous one, keeping generation order.
            With Common.PPApp.ActivePresentation.Slides.Paste(iInsert + 1)
                iInsert += 1
                Dim slide As TPRankingDataSlide = CType(TPSlides.LoadSlide(.Item(1), False), TPRankingDataSlide)
                slide.SetQuestion(question)
                Return slide
            End With
        End If
    End Function

    ''' <summary>
    ''' Builds one rating slide: the item name, a line break, then the indented criterion as the
    ''' question, and each checked scale label as an answer in order. It uses the same template,
    ''' copy and paste scheme as CreatePairedSlide with its own Static insert position.
    ''' </summary>
    Private Function CreateRankingSlide(ByVal iItem As Integer, ByVal iCriteria As Integer) As TPRankingDataSlide
        Dim question As MultiChoiceQuestion
        Dim chartType As ITPChart.TpChartType
        Static iInsert As Integer = 0

        question = CType(New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)

        TPSlides.QuestionSettings(question)

        question.ResponseLimit = 1
        question.ShowResults = chkShowChart.Checked
        question.FirstResponseOnly = chkFirstResponse.Checked
        question.Text = _items(iItem).Name & vbCrLf & "    " & _criteria(iCriteria)
        For n As Integer = 0 To _scale.Count - 1
            question.AddAnswer(_scale(n), TTValueType.NoValue)
        Next

        If (_baseSlide Is Nothing) Then
            If chkShowChart.Checked = False Then
                chartType = ITPChart.TpChartType.NONE
            Else
                chartType = ITPChart.TpChartType.VERTICAL
            End If
            _baseSlide = CType(TPSlides.CreateSpecialPollingSlide(question, chartType, ITPSlide.TPSlideType.RankingDataSlide, False), TPRankingDataSlide)

            ' Under PowerPoint 2003 the answer box gets a fixed height and 28-point text with
            ' autosize off, then shape-to-fit autosize is turned back on.
            If ControlModule.PowerPointVersion = POWERPOINT2003 Then
                Dim answerShape As Microsoft.Office.Interop.PowerPoint.Shape = _baseSlide.PowerPointSlide.Shapes("TPAnswers")
                If Not answerShape Is Nothing Then
                    answerShape.TextFrame.AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
                    answerShape.Height = 356.37503F
                    answerShape.TextFrame.TextRange.Font.Size = 28
                    answerShape.TextFrame.AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                End If
            End If

            ' Copied after the 2003 adjustment so pasted slides inherit the resized answer box.
            _baseSlide.PowerPointSlide.Copy()
            iInsert = _baseSlide.PowerPointSlide.SlideIndex
            Return _baseSlide
        Else
            With Common.PPApp.ActivePresentation.Slides.Paste(iInsert + 1)
                iInsert += 1
                Dim slide As TPRankingDataSlide = CType(TPSlides.LoadSlide(.Item(1), False), TPRankingDataSlide)
                slide.SetQuestion(question)
                question.ResponseLimit = 1
                ' The question text is also written straight into the TPQuestion shape so the
                ' pasted slide shows this item and criterion.
                slide.PowerPointSlide.Shapes("TPQuestion").TextFrame.TextRange.Text = question.Text

                If ControlModule.PowerPointVersion = POWERPOINT2003 Then
                    Dim answerShape As Microsoft.Office.Interop.PowerPoint.Shape = _baseSlide.PowerPointSlide.Shapes("TPAnswers")
                    If Not answerShape Is Nothing Then
                        answerShape.TextFrame.AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
                        answerShape.Height = 356.37503F
                        answerShape.TextFrame.TextRange.Font.Size = 28
                        answerShape.TextFrame.AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                    End If
                End If

                slide.SaveSlide()
                Return slide
            End With
        End If

    End Function

    Private Function CreateRankingChartSlide(ByVal oData As TTRankingData) As TPRankingChartSlide
        ' The chart slide is built from the aggregated ranking data.
        Return TPSlides.InsertRankingChartSlide(oData, False)
    End Function

    Private Sub UpdateSlideCount()
        _slideCount += 1
        lblProgress.Text = DisplayString(My.Resources.Localization.GeneratingSlideX, _slideCount, _maxSlides)
        ' Progress is the fraction done times the bar maximum: slide 3 of 7 with a maximum of 100
        ' gives 42.86, stored as 43. DoEvents lets the form repaint during the long loop.
        prgProgress.Value = _slideCount / _maxSlides * prgProgress.Maximum
        Application.DoEvents()
    End Sub

    Private Sub CreateRanking()
        Dim i As Integer, j As Integer, n As Integer
        Dim oRankingQuestions As New List(Of TTRankingQuestionInfo)
        Dim slides As New List(Of TPRankingDataSlide)
        Dim oLastSlide As TPRankingDataSlide = Nothing

        Try
            ' The form is disabled for the whole run; Finally re-enables it and hides the progress
            ' controls even if generation fails.
            Me.Enabled = False
            lblProgress.Visible = True
            prgProgress.Visible = True
            _baseSlide = Nothing

            _pairedComparison = optPairedComparison.Checked
            _noPreference = chkNoPreference.Checked
            _groupByCriteria = optGroupCriteria.Checked

            'load items, scale and criteria
            _items.Clear()
            For i = 0 To lstItems.Items.Count - 1
                _items.Add(New TTRankingItem(CType(lstItems.Items(i), String)))
            Next

            _scale.Clear()
            For i = 0 To lstvScale.Items.Count - 1
                If (lstvScale.Items(i).Checked = True) Then
                    Dim sText As String = lstvScale.Items(i).Text
                    ' Drops everything through the first "." plus the one character after it, so
                    ' "3. Good" becomes "Good".
                    sText = sText.Substring(sText.IndexOf(".") + 2)
                    _scale.Add(sText)
                End If
            Next

            _criteria.Clear()
            ' Criteria are taken in order and each is used only if the one before it is set,
            ' matching the packing done by the LostFocus handlers.
            If (txtXAxis.Text <> "") Then
                _criteria.Add(txtXAxis.Text)
                If (txtYAxis.Text <> "") Then
                    _criteria.Add(txtYAxis.Text)
                    If (txtZAxis.Text <> "") Then
                        _criteria.Add(txtZAxis.Text)
                    End If
                End If
            End If

            _slideCount = 0
            If _pairedComparison Then
                ' Total slides: n(n-1)/2 pairs or n items, times the criteria count, plus one
                ' chart slide. Five items, two criteria, paired: 10 × 2 + 1 = 21.
                _maxSlides = (CType(_items.Count * (_items.Count - 1), Double) / 2.0)
            Else
                _maxSlides = _items.Count
            End If
            _maxSlides = _maxSlides * _criteria.Count
            _maxSlides += 1

            ' With items A, B, C and criteria X, Y in paired mode, grouping by criteria gives
            ' AB-X, AC-X, BC-X, AB-Y…, and the other order gives AB-X, AB-Y, AC-X….
            If _groupByCriteria Then
                'do all criteria first
                For j = 0 To _criteria.Count - 1
                    'now do all items/pairs
                    If _pairedComparison Then
                        For i = 0 To _items.Count - 2
                            For n = i + 1 To _items.Count - 1
                                oLastSlide = CreatePairedSlide(i, n, j)
                                slides.Add(oLastSlide)
                                ' Each question info ties a slide's GUID to its criterion index
                                ' and its item or pair, so the chart can map responses back to
                                ' what they rate.
                                oRankingQuestions.Add(New TTRankingQuestionInfo(PublicMethods.ShowGUID(oLastSlide.SlideGUID), j, _items(i), _items(n)))
                            Next
                        Next
                    Else
                        For i = 0 To _items.Count - 1
                            oLastSlide = CreateRankingSlide(i, j)
                            slides.Add(oLastSlide)
                            oRankingQuestions.Add(New TTRankingQuestionInfo(PublicMethods.ShowGUID(oLastSlide.SlideGUID), j, _items(i)))
                        Next
                    End If
                Next
            Else
                'do all items/pairs first
                If _pairedComparison Then
                    For i = 0 To _items.Count - 2
                        For n = i + 1 To _items.Count - 1
                            'now do each criteria
                            For j = 0 To _criteria.Count - 1
                                oLastSlide = CreatePairedSlide(i, n, j)
                                slides.Add(oLastSlide)
                                oRankingQuestions.Add(New TTRankingQuestionInfo(PublicMethods.ShowGUID(oLastSlide.SlideGUID), j, _items(i), _items(n)))
                            Next
                        Next
                    Next
                Else
                    For i = 0 To _items.Count - 1
                        For j = 0 To _criteria.Count - 1
                            oLastSlide = CreateRankingSlide(i, j)
                            slides.Add(oLastSlide)
                            oRankingQuestions.Add(New TTRankingQuestionInfo(PublicMethods.ShowGUID(oLastSlide.SlideGUID), j, _items(i)))
                        Next
                    Next
                End If
            End If

            ' oLastSlide stays Nothing only when no slide was made, in which case no chart slide
            ' is inserted either.
            If Not oLastSlide Is Nothing Then
                For i = 0 To slides.Count - 1
                    ' Each slide's question object is refreshed here, and this loop alone drives
                    ' the progress bar.
                    slides(i).ForceUpdateQuestionObject()
                    UpdateSlideCount()
                Next

                oLastSlide.PowerPointSlide.Select()
                Application.DoEvents()

                ' The chart data carries the items, question links, axis labels and the number of
                ' scale points.
                Dim oData As New TTRankingData(Nothing)
                oData.Items = _items
                oData.Questions = oRankingQuestions
                LoadCriteria(oData, _criteria)
                oData.Scale = _scale.Count
                CreateRankingChartSlide(oData)
            End If
        Catch ex As Exception
            ' Any failure is shown with the localized error text plus the exception message, and
            ' the wizard then closes.
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.UnknownError & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, Text, Nothing, "OK")
        Finally
            Me.Enabled = True

            lblProgress.Visible = False
            prgProgress.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Maps the first three criteria to the X, Y and Z axes, using an empty string for any that are
    ''' absent.
    ''' </summary>
    Private Sub LoadCriteria(ByVal oData As TTRankingData, ByVal oCriteria As List(Of String))
        If oCriteria.Count > 0 Then
            oData.XAxis = oCriteria(0)
        Else
            oData.XAxis = ""
        End If
        If oCriteria.Count > 1 Then
            oData.YAxis = oCriteria(1)
        Else
            oData.YAxis = ""
        End If
        If oCriteria.Count > 2 Then
            oData.ZAxis = oCriteria(2)
        Else
            oData.ZAxis = ""
        End If
    End Sub

#End Region

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' The no-preference option is enabled only for paired comparison, and the preview image
    ''' follows the mode and that box.
    ''' </summary>
    Private Sub optPairedComparison_CheckedChanged(sender As Object, e As System.EventArgs) Handles optPairedComparison.CheckedChanged
        If optPairedComparison.Checked Then
            chkNoPreference.Enabled = True
            If chkNoPreference.Checked Then
                picSlide.Image = My.Resources.paired
            Else
                picSlide.Image = My.Resources.paired_nopreference
            End If
        Else
            chkNoPreference.Enabled = False
            picSlide.Image = My.Resources.individual
        End If
    End Sub

    Private Sub chkNoPreference_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkNoPreference.CheckedChanged
        If chkNoPreference.Checked Then
            picSlide.Image = My.Resources.paired
        Else
            picSlide.Image = My.Resources.paired_nopreference
        End If
    End Sub

    ''' <summary>
    ''' A ListView that catches the left-button double-click message and raises DoubleClick itself
    ''' instead of passing the message to the base control, so the base ListView's own double-click
    ''' handling is skipped.
    ''' </summary>
    Friend Class FauxListView
        Inherits ListView

        Private Const WM_LBUTTONDBLCLK As Long = &H203&

        Protected Overrides Sub WndProc(ByRef m As Message)
            Static LastDC As Date = Now.AddDays(-1)

            Select Case m.Msg
                Case WM_LBUTTONDBLCLK
                    ' DoubleClick handlers receive Nothing for e here, so they must not read it.
                    OnDoubleClick(Nothing)
                    LastDC = Now
                Case Else
                    ' Every other message goes to the normal ListView handling.
                    MyBase.WndProc(m)
            End Select

        End Sub

    End Class

End Class
