' Displays a multiple-choice question's answers as a vertical stack of AnswerViewItem child
' controls, one per answer, each placed at its index times the item height (times the recorded
' scale factor when the item reports it is not scaled). ShowQuestion stores the question, and
' UpdateQuestion reuses, adds or disposes items until their number matches AnswerCount. Item
' events come back here. A value change applies the correct/incorrect rules and raises
' AnswersChanged, and the remove button deletes an answer. MouseDown, MouseMove and MouseUp
' together drag an item to a new place, moving only controls until MouseUp commits the move to the
' question and rebuilds.
Imports Lorvonia.TTSessionLibrary
Public Class AnswerView
#Region "private data members"
    Private _Question As ITTMultiChoiceQuestion
    Private oAnswerViewItems As New Generic.List(Of AnswerViewItem)
    ''' <summary>
    ''' Holds the most recently created item. MouseMove and ResetPositions read its Height and
    ''' IsScaled when laying out every row.
    ''' </summary>
    Private WithEvents oAVItem As AnswerViewItem
    ''' <summary>
    ''' The item under the pointer chosen by SelectItem. It is the only item a drag may move, and it
    ''' is cleared when the pointer leaves the control or on MouseUp.
    ''' </summary>
    Private oCurrent As AnswerViewItem
    Public Property AllowReorder As Boolean = True
    Private bInMove As Boolean = False
    ''' <summary>
    ''' Row index computed by the last SelectItem call. MouseDown copies it into both
    ''' iOriginalPosition and iNewPosition.
    ''' </summary>
    Private iHookPoint As Integer = 0
    Private iSlot As Integer = 0
    Private iOriginalPosition As Integer = 0
    Private iNewPosition As Integer
    Friend _CanAddDeleteAnswers As Boolean = True
    Friend _CanChangeAnswers As Boolean = True
    Friend _CanOverridepoints As Boolean = True
    Friend _ScoringLocked As Boolean = False
    Friend _AllowTextEdit As Boolean = True
    Friend _ShowAnswerText As Boolean = True
    ''' <summary>
    ''' Set by ScaleControl and used to stretch row offsets when an item is not scaled itself. For
    ''' example, height 30 at index 2 with factor 1.25 gives Top 75.
    ''' </summary>
    Friend _scaleFactor As New SizeF(1.0F, 1.0F)
#End Region

#Region "events"
    Public Event AnswersChanged(ByVal Question As ITTMultiChoiceQuestion)
#End Region

#Region "constructor and destructor"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.HorizontalScroll.Enabled = False
    End Sub
#End Region

    Private Sub AnswerView_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged

    End Sub

#Region "public properties"
    Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
        ' Keeps the factor before passing it to the base class, so later rows laid out by
        ' AddAnswerViewItem and UpdateQuestion use the current scale.
        _scaleFactor = factor
        MyBase.ScaleControl(factor, specified)
    End Sub

    Public Property ShowAnswerText As Boolean
        Get
            Return _ShowAnswerText
        End Get
        Set(value As Boolean)
            _ShowAnswerText = value
            ' Only affects items that already exist; items created later do not read this flag in
            ' the code here.
            For Each oAVItem As AnswerViewItem In oAnswerViewItems
                oAVItem.txtAnswer.Visible = value
            Next
        End Set
    End Property

    Public Property AllowTextEdit As Boolean
        Get
            Return _AllowTextEdit
        End Get
        Set(value As Boolean)
            ' Writes the same txtAnswer.Enabled flag as CanChangeAnswers, so whichever of the two
            ' properties is set last decides whether the text can be edited.
            _AllowTextEdit = value
            For Each oAVItem As AnswerViewItem In oAnswerViewItems
                oAVItem.txtAnswer.Enabled = value
            Next
        End Set
    End Property

    Public Property ScoringLocked As Boolean
        Get
            Return _ScoringLocked
        End Get
        Set(value As Boolean)
            _ScoringLocked = value
            ' Rebinds and redraws every item, so the new lock state is shown immediately.
            UpdateQuestion()
        End Set
    End Property

    Public Property CanOverridePoints As Boolean
        Get
            Return _CanOverridepoints
        End Get
        Set(value As Boolean)
            _CanOverridepoints = value
            ' Items pick up the new value only through Redraw; the field is Friend so code
            ' elsewhere in the assembly can read it.
            For i = 0 To oAnswerViewItems.Count - 1
                oAnswerViewItems(i).Redraw()
            Next
        End Set
    End Property

    Public Property CanChangeAnswers As Boolean
        Get
            Return _CanChangeAnswers
        End Get
        Set(value As Boolean)
            _CanChangeAnswers = value
            For i = 0 To oAnswerViewItems.Count - 1
                oAnswerViewItems(i).txtAnswer.Enabled = value
            Next
        End Set
    End Property

    Public Property CanAddDeleteAnswers As Boolean
        Get
            Return _CanAddDeleteAnswers
        End Get
        Set(value As Boolean)
            _CanAddDeleteAnswers = value
            For i = 0 To oAnswerViewItems.Count - 1
                oAnswerViewItems(i).btnRemoveAns.Visible = value
            Next
        End Set
    End Property
#End Region

#Region "public methods"
    Public Sub ShowQuestion(oQuestion As ITTMultiChoiceQuestion)
        _Question = oQuestion
        UpdateQuestion()
    End Sub

    Public Function AddAnswer() As Boolean
        Dim oAnswer As TTAnswer
        ' DirectCast throws if the question is some other ITTMultiChoiceQuestion implementation.
        Dim oMultiChoice=DirectCast(_Question, MultiChoiceQuestion)
        ' Graded questions start a new answer as Incorrect, ungraded ones as NoValue, both with
        ' empty text.
        If (oMultiChoice.IsGraded) Then
            oAnswer = oMultiChoice.AddAnswer("", TTValueType.Incorrect)
        Else
            oAnswer = oMultiChoice.AddAnswer("", TTValueType.NoValue)
        End If
        If oAnswer Is Nothing Then
            Return False
        End If
        ' The question appends the answer, so its item goes into the last slot, AnswerCount - 1.
        AddAnswerViewItem(oAnswer, _Question.AnswerCount - 1)
        Return True
    End Function

    Private Sub AddAnswerViewItem(ByVal oAnswer As TTAnswer, ByVal Index As Integer)
        oAVItem = New AnswerViewItem(Me, Index, oAnswer)
        oAnswerViewItems.Add(oAVItem)
        ' These handlers must be removed again with RemoveHandler when UpdateQuestion drops the
        ' item.
        AddHandler oAVItem.ButtonClick, AddressOf oAVItem_ButtonClick
        AddHandler oAVItem.AnswerChanged, AddressOf oAVItem_AnswerChanged
        AddHandler oAVItem.MouseDown, AddressOf oAVItem_MouseDown
        AddHandler oAVItem.MouseUp, AddressOf oAVItem_MouseUp
        AddHandler oAVItem.MouseMove, AddressOf oAVItem_MouseMove
        Controls.Add(oAVItem)
        oAVItem.Left = 0
        ' Anchored only left and top, so the width has to follow the control by hand in
        ' AnswerView_Resize.
        oAVItem.Anchor = AnchorStyles.Left Or AnchorStyles.Top
        oAVItem.Width = Me.ClientRectangle.Width
        If (oAVItem.IsScaled) Then ''if answers not scaled, adjust the scaling of the table.
            ' AutoScrollPosition.Y is zero or negative, so adding it places the row correctly
            ' while the view is scrolled down.
            oAVItem.Top = oAVItem.Height * Index + AutoScrollPosition.Y
        Else
            oAVItem.Top = oAVItem.Height * Index * _scaleFactor.Height + AutoScrollPosition.Y
        End If
    End Sub

    Public Sub UpdateQuestion() ''multichoice
        If _Question Is Nothing Then
            Exit Sub
        End If
        Dim oAnswer As TTAnswer
        Dim i As Integer = 0
        SuspendLayout()
        ' Scrolls to the top first, because the reuse branch below sets Top from the index alone
        ' with no scroll offset.
        VerticalScroll.Value = 0
        For i = 0 To _Question.AnswerCount - 1
            oAnswer = _Question.Answers(i)
            ' Items beyond the current count are created; existing ones are rebound to the answer
            ' at the same index, so the item list order always follows the question's answer order
            ' after this loop.
            If Not oAnswerViewItems.Count > i Then
                AddAnswerViewItem(oAnswer, i)
            Else
                oAnswerViewItems(i).ShowAnswer(i, oAnswer)
                oAnswerViewItems(i).Top = If(oAnswerViewItems(i).IsScaled, i * oAnswerViewItems(i).Height, i * oAnswerViewItems(i).Height * _scaleFactor.Height)
                oAnswerViewItems(i).Width = Me.Width
            End If
            oAnswerViewItems(i).Redraw()
        Next
        ' Surplus items are taken from the end each pass, index AnswerCount, until the counts
        ' match; their handlers are detached before Dispose.
        While oAnswerViewItems.Count > _Question.AnswerCount
            Dim oRemoved As AnswerViewItem = oAnswerViewItems(_Question.AnswerCount)
            Controls.Remove(oRemoved)
            RemoveHandler oRemoved.ButtonClick, AddressOf oAVItem_ButtonClick
            RemoveHandler oRemoved.AnswerChanged, AddressOf oAVItem_AnswerChanged
            RemoveHandler oRemoved.MouseDown, AddressOf oAVItem_MouseDown
            RemoveHandler oRemoved.MouseUp, AddressOf oAVItem_MouseUp
            RemoveHandler oRemoved.MouseMove, AddressOf oAVItem_MouseMove
            oAnswerViewItems.RemoveAt(_Question.AnswerCount)
            oRemoved.Dispose()
        End While
        ResumeLayout()
        PerformLayout()
    End Sub

    Private Sub oAVItem_AnswerChanged(ByVal oAVItem As AnswerViewItem, ByVal oAnswer As TTAnswer)
        Dim oRespSourceAnswer As TTAnswer
        Dim i As Integer
        ' Choosing NoValue in a graded question clears every Correct answer to NoValue.
        If oAnswer.ValueType = TTValueType.NoValue Then
            If _Question.IsGraded Then
                For i = 0 To _Question.AnswerCount - 1
                    oRespSourceAnswer = _Question.Answers(i)

                    If oRespSourceAnswer.ValueType = TTValueType.Correct Then
                        oRespSourceAnswer.ValueType = TTValueType.NoValue
                    End If
                Next
                UpdateQuestion()
            End If
        ElseIf oAnswer.ValueType = TTValueType.Correct Then
            For i = 0 To _Question.AnswerCount - 1
                oRespSourceAnswer = _Question.Answers(i)

                If oRespSourceAnswer.ValueType = TTValueType.NoValue Then
                    oRespSourceAnswer.ValueType = TTValueType.Incorrect
                End If
            Next
            UpdateQuestion()
        ElseIf oAnswer.ValueType = TTValueType.Incorrect Then
        End If
        ' Raised for every value change, including Incorrect and ungraded NoValue, which change no
        ' other answers.
        RaiseEvent AnswersChanged(_Question)
    End Sub

    Private Sub oAVItem_ButtonClick(ByVal oAnswer As TTAnswer)
        Dim oMultiChoice=DirectCast(_Question, MultiChoiceQuestion)
        ' Removal needs more than one answer and more answers than HighestResponse + 1. For
        ' example, with HighestResponse 2 an answer can only be deleted while there are at least
        ' four.
        If (_Question.AnswerCount > 1) AndAlso (_Question.AnswerCount > oAnswer.Question.HighestResponse + 1) Then
            oMultiChoice.RemoveAnswer(oAnswer)
            UpdateQuestion()
        End If
    End Sub

    Private Sub tmrMouseOver_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrMouseOver.Tick
        If bInMove = True Then
        End If
    End Sub

    Private Sub SelectItem()
        If oAnswerViewItems.Count = 0 Then
            Exit Sub
        End If
        ' Works from the screen pointer position rather than event arguments, so it can be called
        ' from any item's handler.
        Dim ptCurrentPosition As Drawing.Point = Control.MousePosition
        Dim ptBasePosition As Drawing.Point = PointToScreen(New Point(0, 0))
        If ptCurrentPosition.X > ptBasePosition.X AndAlso ptCurrentPosition.X < ptBasePosition.X + Width Then
            ''pointer is within the width of the control
            If ptCurrentPosition.Y > ptBasePosition.Y AndAlso ptCurrentPosition.Y < ptBasePosition.Y + Height Then
                ''pointer is within the top and bottom of the control
                iSlot = Math.Floor((ptCurrentPosition.Y - ptBasePosition.Y - AutoScrollPosition.Y) / (oAnswerViewItems(0).Height))
                ' Only the row at iSlot is marked selected; if iSlot is past the last row,
                ' oCurrent keeps its previous value.
                For i = 0 To oAnswerViewItems.Count - 1
                    If i = iSlot Then
                        oCurrent = oAnswerViewItems(i)
                        oAnswerViewItems(i).Selected = True
                    Else
                        oAnswerViewItems(i).Selected = False
                    End If
                Next
            Else
                ''not in the right height
                If Not oCurrent Is Nothing Then
                    oCurrent.Selected = False
                    oCurrent = Nothing
                End If
            End If
        Else
            ''not in the right width
            If Not oCurrent Is Nothing Then
                oCurrent.Selected = False
                oCurrent = Nothing
            End If
        End If
    End Sub

    Private Sub oAVItem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If AllowReorder = False Then
            Exit Sub
        End If
        SelectItem()
        If oCurrent Is Nothing Then
            Exit Sub
        End If
        bInMove = True
        Cursor = Cursors.Hand
        iOriginalPosition = iSlot
        iNewPosition = iSlot
        ' Records where inside the item the pointer grabbed it, so the item keeps that offset
        ' while following the pointer.
        iBase = e.Location.Y
        ' Brought to the front so the dragged item is drawn over the rows it passes.
        oCurrent.BringToFront()
    End Sub
    Private iBase As Integer=0
    Private Sub oAVItem_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Guards against re-entry, for example from MouseMove messages dispatched by
        ' Application.DoEvents below; Finally always clears it.
        Static bWorking As Boolean = False
        Dim iPosition As Integer = 0
        Dim ptBasePosition As Drawing.Point = PointToScreen(New Point(0, 0))
        If bInMove = True AndAlso bWorking = False Then
            Try
                bWorking = True
                ' Only the item that MouseDown selected is dragged.
                If Not sender Is oCurrent Then
                    Exit Sub
                End If
                Dim oReorderedItems As New Generic.List(Of AnswerViewItem)
                ' The target row is clamped to 0 through Count - 1, so dragging past either end
                ' snaps to the first or last slot.
                iPosition = Math.Floor((Control.MousePosition.Y - ptBasePosition.Y - AutoScrollPosition.Y) / (oAnswerViewItems(0).Height))
                If iPosition < 0 Then
                    iPosition = 0
                ElseIf iPosition >= oAnswerViewItems.Count Then
                    iPosition = oAnswerViewItems.Count - 1
                End If
                ' New Top is the item's top plus the pointer's offset inside it, minus the grab
                ' offset, clamped so the item stays within the stack.
                Dim iMousePointToClient As Integer = oCurrent.Top + oCurrent.PointToClient(Control.MousePosition).Y - iBase
                If iMousePointToClient < 0 Then
                    iMousePointToClient = 0
                ElseIf iMousePointToClient > (oAVItem.Height * (oAnswerViewItems.Count - 1)) Then
                    iMousePointToClient = (oAVItem.Height * (oAnswerViewItems.Count - 1))
                End If
                ' While the target row is unchanged, only the dragged item follows the pointer and
                ' the other rows stay where they are.
                If iPosition = iNewPosition Then ''same spot. move normally
                    oCurrent.Top = iMousePointToClient
                    Exit Sub
                End If
                iNewPosition = iPosition
                ' Builds the preview order: with four items dragged from 1 to 3, [0,2,3] becomes
                ' [0,2,3,1]. oAnswerViewItems itself is not reordered.
                For i = 0 To oAnswerViewItems.Count - 1
                    If i <> iOriginalPosition Then
                        oReorderedItems.Add(oAnswerViewItems(i))
                    End If
                Next
                oReorderedItems.Insert(iNewPosition, oAnswerViewItems(iOriginalPosition))
                SuspendLayout()
                For i = 0 To oReorderedItems.Count - 1
                    oReorderedItems(i).SuspendLayout()
                    ' Renumbers each item to its preview row and moves it there; the dragged item
                    ' is then placed back under the pointer.
                    oReorderedItems(i).ShowAnswer(i, oReorderedItems(i).Answer)
                    If (oAVItem.IsScaled) Then ''if answers not scaled, adjust the scaling of the table.
                        oReorderedItems(i).Top = i * oAVItem.Height
                    Else
                        oReorderedItems(i).Top = i * oAVItem.Height * _scaleFactor.Height
                    End If
                Next
                oCurrent.Top = iMousePointToClient
                For i = 0 To oReorderedItems.Count - 1
                    oReorderedItems(i).ResumeLayout()
                Next
                ResumeLayout()
                Application.DoEvents()
                oReorderedItems.Clear()
            Catch
            Finally
                bWorking = False
            End Try
        End If
    End Sub

    Private Sub ResetPositions()
        ''Reset Positions
        SuspendLayout()
        For i = 0 To oAnswerViewItems.Count - 1
            oAnswerViewItems(i).SuspendLayout()
            oAnswerViewItems(i).ShowAnswer(i, oAnswerViewItems(i).Answer)
            If (oAVItem.IsScaled) Then ''if answers not scaled, adjust the scaling of the table.
                oAnswerViewItems(i).Top = i * oAVItem.Height
            Else
                oAnswerViewItems(i).Top = i * oAVItem.Height * _scaleFactor.Height
            End If
        Next
        ResumeLayout()
        For i = 0 To oAnswerViewItems.Count - 1
            oAnswerViewItems(i).ResumeLayout()
        Next
    End Sub

    Private Sub oAVItem_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If bInMove Then
            bInMove = False
            Cursor = Cursors.Default
            ' The question itself changes only here; UpdateQuestion then rebinds every item to the
            ' reordered answers and lays them out again.
            _Question.MoveAnswer(iOriginalPosition, iNewPosition)
            UpdateQuestion()
        End If
        ' Clears the selection even when no drag was in progress, for example when reordering is
        ' disabled.
        If oCurrent IsNot Nothing Then
            oCurrent.Selected = False
            oCurrent = Nothing
        End If
    End Sub
#End Region

    Private Sub AnswerView_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Needed because the items are anchored only left and top and do not stretch with the
        ' control.
        For i = 0 To oAnswerViewItems.Count - 1
            oAnswerViewItems(i).Width = Me.ClientRectangle.Width
        Next
    End Sub

    Public Sub ResetAnswers()
        Dim oAVItem As AnswerViewItem

        ' Applied only to Correct answers before the second pass sets every item the same way.
        For Each oAVItem In oAnswerViewItems
            ' If Answer is correct then reset the answer value
            If oAVItem.Answer.ValueType = TTValueType.Correct Then
                ' Index 2 of the value combo is used here with no name given to it.
                oAVItem.cboAnsValue.SelectedIndex = 2
            End If
        Next

        For Each oAVItem In oAnswerViewItems
            ''We don't want to trigger change answers when resetting the answerview's answers
            oAVItem.cboAnsValue.SelectedIndex = 2
            oAVItem.txtPoints.Text = ""
            ' Clearing txtPoints before this call lets each item recompute its overridden points
            ' from the empty text.
            oAVItem.UpdateOverriddenPoints()
        Next
    End Sub
End Class
