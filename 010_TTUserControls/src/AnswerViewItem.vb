' A WinForms control that shows and edits one TTAnswer: its text, its value type (correct,
' incorrect or no value) in a three-item combo, and an optional overridden points score.
' ShowAnswer loads the answer into the child controls, setting a guard flag so the combo's
' selection handler does not write back to the answer. The edit handlers then write user changes
' into the TTAnswer and raise AnswerChanged. Layout widths come from the parent AnswerView's
' client width and flags in RecalculatePositions, and Position places the children from them. The
' painted background is a gradient whose colours follow the value type and selection, with a
' bullet label drawn at the top left.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports Lorvonia.TTSessionLibrary

Partial Public Class AnswerViewItem : Inherits UserControl
    ''' <summary>
    ''' Raised by the remove button; it carries the shown answer rather than this control.
    ''' </summary>
    Public Event ButtonClick(ByVal oAnswer As TTAnswer)
    ''' <summary>
    ''' Raised after a value-type choice, a modified text edit, or any points update.
    ''' </summary>
    Public Event AnswerChanged(ByVal oAnswerViewItem As AnswerViewItem, ByVal oAnswer As TTAnswer)
    ''' <summary>
    ''' ShowAnswer assigns the backing field _Index, so this reflects the position last passed to
    ''' ShowAnswer.
    ''' </summary>
    Public Property Index() As Integer = 0
    Public ReadOnly Property IsScaled() As Boolean
        Get
            ' True once ScaleControl has stored any factor other than (1, 1), for example (1.5,
            ' 1.5).
            Return Not _scaleFactor.Equals(New SizeF(1, 1))
        End Get
    End Property

    Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
        ' The factor is kept so the fixed pixel margins in RecalculatePositions and Position can
        ' be multiplied by it; a later call replaces it rather than compounding it.
        Me._scaleFactor = factor
        MyBase.ScaleControl(factor, specified)
    End Sub
    ''' <summary>
    ''' Bullet label painted in OnPaintBackground and used in the accessible names; ShowAnswer sets
    ''' it from the question's bullet style.
    ''' </summary>
    Private sBullet As String = ""

    Private COLOR_GREEN As Color = Color.FromArgb(39, 94, 22)
    Private COLOR_RED As Color = Color.FromArgb(153, 0, 0)
    Private Shared oDeleteRed As Color = Color.FromArgb(0, 192, 0, 0)

    Private oAV As AnswerView
    Private iClientWidth As Integer = 0
    Private iValueWidth As Integer = 0
    Private iTextWidth As Integer = 0
    Private iPointsWidth As Integer = 0
    ''' <summary>
    ''' Set by ShowAnswer while it selects the combo item in code, so the selection handler neither
    ''' overwrites the answer's value type nor raises AnswerChanged.
    ''' </summary>
    Private bIgnoreAnswerChanged As Boolean = False
    ''' <summary>
    ''' Captured at the start of each user-driven combo change, so AnswerChanged listeners can
    ''' compare the old type with the new one.
    ''' </summary>
    Private ePreviousValueType As TTValueType = TTValueType.NoValue

    Public ReadOnly Property PreviousValueType() As TTValueType
        Get
            Return ePreviousValueType
        End Get
    End Property

    Private _Selected As Boolean = False

    Public Property Selected() As Boolean
        Get
            Return _Selected
        End Get
        Set(ByVal value As Boolean)
            ' The colours are recomputed at once, because the lightening in ChangeMyColor depends
            ' on this flag.
            _Selected = value
            ChangeMyColor()
        End Set
    End Property

    Private _Answer As TTAnswer
    Public ReadOnly Property Answer() As TTAnswer
        Get
            Return _Answer
        End Get
    End Property

    Public Overrides Property RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return MyBase.RightToLeft
        End Get
        Set(value As System.Windows.Forms.RightToLeft)
            MyBase.RightToLeft = value
        End Set
    End Property
    Private Sub btnRemoveAns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveAns.Click
        RaiseEvent ButtonClick(_Answer)
    End Sub

    Private Sub cboAnsValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboAnsValue.KeyPress
        If e.KeyChar.ToString().ToUpper() = "C" Then
            cboAnsValue.SelectedItem = My.Resources.CorrectText
            e.Handled = True
        ElseIf e.KeyChar.ToString().ToUpper() = "I" Then
            cboAnsValue.SelectedItem = My.Resources.IncorrectText
            e.Handled = True
        ElseIf e.KeyChar.ToString().ToUpper() = "N" Then
            cboAnsValue.SelectedItem = My.Resources.NoValueText
            e.Handled = True
        End If
    End Sub

    Private Sub cboAnsValue_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAnsValue.SelectedIndexChanged
        If Not bIgnoreAnswerChanged Then
            ePreviousValueType = _Answer.ValueType
            ' The indices follow the order in which the constructor adds the items: 0 correct, 1
            ' incorrect, 2 no value.
            Select Case cboAnsValue.SelectedIndex
                Case 0 ' correct
                    _Answer.ValueType = TTValueType.Correct
                    ' The placeholder shows the question's default score for the chosen type while
                    ' no override is typed.
                    txtPoints.PlaceHolderText = CType(_Answer.Question.ScoringInfo.Correct, String)
                Case 1 'incorrect
                    _Answer.ValueType = TTValueType.Incorrect
                    txtPoints.PlaceHolderText = CType(_Answer.Question.ScoringInfo.Incorrect, String)
                Case 2 ' no-value
                    Dim j As Integer
                    ' No value is only allowed when no other answer of the question is correct;
                    ' the loop skips this answer by reference.
                    Dim bCorrectExists = False
                    For j = 0 To _Answer.Question.AnswerCount - 1
                        Dim oAns As TTAnswer = _Answer.Question.Answers(j)
                        If oAns IsNot _Answer Then
                            ' don't include current one
                            If oAns.IsCorrect Then
                                bCorrectExists = True
                                Exit For
                            End If
                        End If
                    Next

                    ' For example, if answer A is correct and the user sets B to no value, B
                    ' becomes Incorrect, and ShowAnswer reloads the control under the guard flag,
                    ' so the combo moves back to the incorrect item.
                    If bCorrectExists Then
                        _Answer.ValueType = TTValueType.Incorrect
                        txtPoints.PlaceHolderText = CType(_Answer.Question.ScoringInfo.Incorrect, String)
                        ShowAnswer(_Index, _Answer)
                    Else
                        _Answer.ValueType = TTValueType.NoValue
                        txtPoints.PlaceHolderText = 0
                    End If
            End Select
            ' ChangeMyColor reads the combo's text, so it must run after the combo, and any
            ' ShowAnswer reload, has settled.
            ChangeMyColor()
            RaiseEvent AnswerChanged(Me, _Answer)
        End If
    End Sub

    Private Sub txtAnswer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAnswer.Enter
        txtAnswer.SelectAll()
    End Sub


    Private Sub txtAnswer_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAnswer.LostFocus
        ' An emptied box is refilled from the answer, so the answer text is never cleared; any
        ' other text is written back.
        If txtAnswer.Text = "" Then
            txtAnswer.Text = _Answer.Text
        Else
            _Answer.Text = txtAnswer.Text
        End If


    End Sub

    Private Sub txtAnswer_Validating(sender As Object, e As CancelEventArgs) Handles txtAnswer.Validating
        ' Modified limits the event to real user edits and is reset so the next validation does
        ' not raise again; blank text is not stored, but the event still fires.
        If txtAnswer.Modified = True Then
            txtAnswer.Modified = False
            If txtAnswer.Text <> "" Then _Answer.Text = txtAnswer.Text
            RaiseEvent AnswerChanged(Me, _Answer)
        End If
    End Sub

    Private Sub ChangeMyColor()
        ' The colours are chosen from the combo's displayed text, compared case-insensitively with
        ' the resource strings, not from _Answer.ValueType.
        Dim sType = cboAnsValue.Text.ToUpper
        Select Case sType
            Case My.Resources.CorrectText.ToUpper
                BackColor1 = Color.FromArgb(255, 194, 222, 145)
                BackColor2 = Color.FromArgb(255, 105, 156, 84)
                Image = My.Resources.correct
            Case My.Resources.IncorrectText.ToUpper
                BackColor1 = Color.FromArgb(255, 240, 181, 181)
                BackColor2 = Color.FromArgb(255, 189, 54, 54)
                Image = My.Resources.incorrect
            Case Else
                Image = Nothing
                BackColor1 = Color.FromArgb(255, 230, 230, 230)
                BackColor2 = Color.FromArgb(255, 179, 179, 179)
        End Select

        If Selected Then
            ' Selection lightens each channel halfway to white. The correct top colour (194, 222,
            ' 145) becomes (224.5, 238.5, 200), which rounds to even as (224, 238, 200).
            BackColor1 = Color.FromArgb(255, (BackColor1.R + 255) / 2, (BackColor1.G + 255) / 2, (BackColor1.B + 255) / 2)
            BackColor2 = Color.FromArgb(255, (BackColor2.R + 255) / 2, (BackColor2.G + 255) / 2, (BackColor2.B + 255) / 2)
        End If

        ' An immediate repaint is needed because the BackColor1 and BackColor2 setters only
        ' invalidate in design mode.
        Refresh()

    End Sub

    Public Sub ShowAnswer(ByVal Index As Integer, ByVal oAnswer As TTAnswer)
        ' _Answer is assigned first because the later steps and every handler read it.
        _Answer = oAnswer
        SetDefaultControlStyles()
        _Index = Index

        txtAnswer.Text = oAnswer.Text
        ' An overridden score is shown as real text; otherwise the text is cleared and the
        ' computed points appear only as the placeholder.
        If oAnswer.IsOverriden = True Then
            txtPoints.PlaceHolderText = ""
            txtPoints.Text = oAnswer.Points
        Else
            txtPoints.PlaceHolderText = ""
            txtPoints.Text = ""
            txtPoints.PlaceHolderText = oAnswer.Points
        End If

        bIgnoreAnswerChanged = True
        Select Case oAnswer.ValueType
            Case TTValueType.Correct
                cboAnsValue.SelectedIndex = 0
            Case TTValueType.Incorrect
                cboAnsValue.SelectedIndex = 1
            Case TTValueType.NoValue
                cboAnsValue.SelectedIndex = 2
        End Select
        bIgnoreAnswerChanged = False

        ' Position sets cboAnsValue.Enabled again, also using _CanChangeAnswers, so whichever of
        ' the two runs last decides.
        cboAnsValue.Enabled = Not oAV._ScoringLocked
        txtAnswer.Enabled = oAV._AllowTextEdit
        txtAnswer.Visible = oAV._ShowAnswerText

        ' Removal is allowed only while the question has more answers than HighestResponse + 1.
        ' With 4 answers and HighestResponse 2, 4 > 3, so it is enabled; with 3 answers it is
        ' disabled.
        If _Answer.Question.AnswerCount > (_Answer.Question.HighestResponse + 1) Then
            btnRemoveAns.Enabled = True
            btnRemoveAns.ForeColor = oDeleteRed
        Else
            btnRemoveAns.Enabled = False
            btnRemoveAns.ForeColor = Color.DarkGray
        End If

        ' The bullet arrays hold ten entries, so for these styles _Index must be 0 to 9 or the
        ' lookup throws. NUMERIC_ZERO uses the index itself.
        Select Case oAnswer.Question.BulletStyle
            Case TTBulletStyle.NUMERIC_ZERO
                ' The index itself becomes the label, so it is zero-based ("0" for the first
                ' answer), while NUMERIC shows "1". A style not listed here keeps the previous
                ' sBullet.
                sBullet = _Index
            Case TTBulletStyle.NUMERIC
                sBullet = kBulletNormal(_Index)
            Case TTBulletStyle.ROMAN_LOWER
                sBullet = kBulletLowerRoman(_Index)
            Case TTBulletStyle.ROMAN_UPPER
                sBullet = kBulletUpperRoman(_Index)
            Case TTBulletStyle.ALPHA_LOWER
                sBullet = kBulletLowerAlpha(_Index)
            Case TTBulletStyle.ALPHA_UPPER
                sBullet = kBulletUpperAlpha(_Index)

        End Select

        ' For example, index 2 with ALPHA_UPPER gives "Answer C Score".
        txtPoints.AccessibleName = "Answer " & sBullet & " Score"
        cboAnsValue.AccessibleName = "Answer " & sBullet & " Value"
        ChangeMyColor()
    End Sub

    ''' <summary>
    ''' Each table is indexed by the zero-based _Index.
    ''' </summary>
    Private kBulletNormal() As String = New String() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"}
    Private kBulletUpperAlpha() As String = New String() {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J"}
    Private kBulletLowerAlpha() As String = New String() {"a", "b", "c", "d", "e", "f", "g", "h", "i", "j"}
    Private kBulletLowerRoman() As String = New String() {"i", "ii", "iii", "iv", "v", "vi", "vii", "viii", "ix", "x"}
    Private kBulletUpperRoman() As String = New String() {"I", "II", "III", "IV", "V", "VI", "VII", "VIII", "IX", "X"}

    Private iPlay As Integer = 0

    Public Sub New(ByVal oParent As AnswerView, ByVal Index As Integer, ByVal oAnswer As TTAnswer)
        ' oAV must be set before ShowAnswer, which reads the parent's flags.
        oAV = oParent
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' ShowAnswer later calls SetDefaultControlStyles, which turns ResizeRedraw off again, so
        ' those settings win.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        UpdateStyles()
        ' The items must exist before ShowAnswer sets SelectedIndex 0 to 2.
        cboAnsValue.Items.Add(My.Resources.CorrectText)
        cboAnsValue.Items.Add(My.Resources.IncorrectText)
        cboAnsValue.Items.Add(My.Resources.NoValueText)

        ShowAnswer(Index, oAnswer)
    End Sub

    ' Set all the default MSDN style flags
    Private Sub SetDefaultControlStyles()
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.ResizeRedraw, False)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.SupportsTransparentBackColor, False)
    End Sub

    Private _Image As Image = Nothing
    Public Property Image() As Image
        Get
            Return _Image
        End Get
        Set(ByVal value As Image)
            _Image = value
        End Set
    End Property

    Private _BackColor1 As Color = SystemColors.Control
    Private _BackColor2 As Color = SystemColors.Control
    Private _GradientMode As LinearGradientMode = LinearGradientMode.Vertical

    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackColor = value
        End Set
    End Property

    Public Property BackColor1() As Color
        Get
            Return _BackColor1
        End Get
        Set(ByVal value As Color)
            _BackColor1 = value
            ' At run time nothing is invalidated here; callers repaint themselves, as
            ' ChangeMyColor does with Refresh.
            If DesignMode Then
                Invalidate()
            End If
        End Set
    End Property

    Public Property BackColor2() As Color
        Get
            Return _BackColor2
        End Get
        Set(ByVal value As Color)
            _BackColor2 = value
            If DesignMode Then
                Invalidate()
            End If
        End Set
    End Property

    Public Property GradientMode() As LinearGradientMode
        Get
            Return _GradientMode
        End Get
        Set(ByVal value As LinearGradientMode)
            _GradientMode = value
            If DesignMode Then
                Invalidate()
            End If
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim lgBrush As New LinearGradientBrush(ClientRectangle, BackColor1, BackColor2, GradientMode)
        e.Graphics.FillRectangle(lgBrush, ClientRectangle)

        ' Only the right and bottom edges are drawn, each as a 1-pixel grey line; the left and top
        ' are set to None.
        ControlPaint.DrawBorder(e.Graphics, ClientRectangle, Color.Transparent, 0, ButtonBorderStyle.None, Color.FromArgb(169, 169, 169), 1, ButtonBorderStyle.Solid, Color.Transparent, 0, ButtonBorderStyle.None, Color.FromArgb(147, 147, 147), 1, ButtonBorderStyle.Solid)

        Using oBulletFont As New Drawing.Font(Me.Font.FontFamily, 10), oBulletBrush As New SolidBrush(Me.ForeColor)
            ' The bullet is drawn at a fixed, unscaled position of (9, 10).
            e.Graphics.DrawString(sBullet, oBulletFont, oBulletBrush, 9, 10)
        End Using
        lgBrush.Dispose()

    End Sub


    Private Sub AnswerViewItem_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If Not Image Is Nothing Then
            e.Graphics.DrawImage(Image, New Rectangle(e.Graphics.ClipBounds.X, e.Graphics.ClipBounds.Y, (Image.Width), (Image.Height)))
        End If
    End Sub

    ''' <summary>
    ''' Stays (1, 1) until ScaleControl stores a factor.
    ''' </summary>
    Private _scaleFactor As SizeF = New SizeF(1.0F, 1.0F)
    Private Sub AnswerViewItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' The hand cursor only signals reordering when the parent allows it.
        If oAV.AllowReorder Then
            Me.Cursor = Cursors.Hand
        End If
    End Sub

    Private Sub AnswerViewItem_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub RecalculatePositions()
        ' Widths are based on the parent's client width, not on this control's own width.
        iClientWidth = oAV.ClientRectangle.Width

        'iPlay is the amount of space left after 10 pixels of space is left for a scrollbar, removing from that any contingent items
        iPlay = iClientWidth - (10.0F * _scaleFactor.Width)
        If oAV.CanAddDeleteAnswers Then
            ' Worked example at scale 1 with a parent width of 500, delete, override and text all
            ' on: iPlay = 500 − 10 − 70 = 420, then 410 after the points margin; points = value =
            ' 82; text = 410 − 82 − 82 = 246.
            iPlay = iPlay - (70.0F * _scaleFactor.Width)  ' allow for delete button
        Else
            iPlay = iPlay - (30.0F * _scaleFactor.Width)
        End If

        If oAV.CanOverridePoints Then
            iPlay = iPlay - (10.0F * _scaleFactor.Width)
            iPointsWidth = iPlay * 0.2
            If iPointsWidth < 60.0F * _scaleFactor.Width Then iPointsWidth = 60.0F * _scaleFactor.Width
        Else
            iPointsWidth = 0
        End If

        iValueWidth = iPlay * 0.2
        If iValueWidth < 60.0F * _scaleFactor.Width Then iValueWidth = 60.0F * _scaleFactor.Width
        ' Without a points box, the combo takes 65 scaled pixels of the freed space.
        If iPointsWidth = 0 Then iValueWidth = iValueWidth + (65.0F * _scaleFactor.Width)

        ' Hidden answer text gives the combo another 20 scaled pixels.
        If oAV.ShowAnswerText = False Then iValueWidth = iValueWidth + (20.0F * _scaleFactor.Width)

        iPlay = iPlay - iValueWidth - iPointsWidth
        If oAV.ShowAnswerText Then
            iTextWidth = iPlay
        Else
            iTextWidth = 0
        End If

    End Sub

    Public Sub Redraw()
        RecalculatePositions()
        Position()
    End Sub

    Private Sub Position()
        ' The item spans the parent's full client width from its left edge.
        Left = 0
        Width = iClientWidth
        SuspendLayout()
        btnRemoveAns.Visible = oAV.CanAddDeleteAnswers

        txtAnswer.Enabled = oAV._CanChangeAnswers
        cboAnsValue.Enabled = oAV._CanChangeAnswers AndAlso Not oAV._ScoringLocked
        txtPoints.Visible = oAV._CanOverridepoints AndAlso Not oAV._ScoringLocked

        ' In right-to-left mode the combo and points box keep their current Left; only the answer
        ' box and the remove button are moved.
        If MyBase.RightToLeft = Windows.Forms.RightToLeft.Yes Then
            cboAnsValue.Width = iValueWidth
            txtAnswer.Width = iTextWidth
            txtPoints.Width = iPointsWidth
            txtAnswer.Left = cboAnsValue.Left + iValueWidth + (10.0F * _scaleFactor.Width)
            btnRemoveAns.Left = 10.0F * _scaleFactor.Width
        Else

            cboAnsValue.Width = iValueWidth
            txtAnswer.Width = iTextWidth
            txtPoints.Width = iPointsWidth

            ' Left to right: text at 20, the combo 10 after the text, and points 10 after the
            ' combo. With the 500 example: text 20–266, combo at 276, points at 368. The remove
            ' button sits 10 pixels from the right edge.
            txtAnswer.Left = 20.0F * _scaleFactor.Width
            btnRemoveAns.Left = iClientWidth - (10.0F * _scaleFactor.Width) - btnRemoveAns.Width
            cboAnsValue.Left = txtAnswer.Left + txtAnswer.Width + (10.0F * _scaleFactor.Width)
            txtPoints.Left = cboAnsValue.Left + cboAnsValue.Width + (10.0F * _scaleFactor.Width)
        End If
        ResumeLayout()
        ' Shows the control once its children have been placed.
        SetVisibleCore(True)
    End Sub

    Private Sub AnswerViewItem_Resize(sender As Object, e As EventArgs) Handles MyClass.Resize
        ' Widths are recomputed only when the parent's width has changed; placement always runs.
        If iClientWidth <> oAV.ClientRectangle.Width Then RecalculatePositions()
        Position()
    End Sub

    Private Sub txtPoints_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPoints.LostFocus
        UpdateOverriddenPoints()
    End Sub

    Public Sub UpdateOverriddenPoints()
        ' A blank box clears the override, and the placeholder then shows the computed points.
        If txtPoints.Text = "" Then
            _Answer.UnsetPoints()
            txtPoints.PlaceHolderText = _Answer.Points
        ElseIf (_Answer.ValueType = TTValueType.Correct And txtPoints.Text = _Answer.Question.ScoringInfo.Correct) Or
                ((_Answer.ValueType = TTValueType.Incorrect Or _Answer.ValueType = TTValueType.NoValue) And txtPoints.Text = _Answer.Question.ScoringInfo.Incorrect) Then
            ' Typing the question's default score for the answer's type counts as no override, so
            ' the text is cleared; a no-value answer is compared with the Incorrect score.
            txtPoints.Text = ""
            _Answer.UnsetPoints()
            txtPoints.PlaceHolderText = _Answer.Points
        Else
            _Answer.SetPoints(txtPoints.Text)
        End If
        ' Raised on every branch, even when the points did not change.
        RaiseEvent AnswerChanged(Me, _Answer)
    End Sub


End Class
