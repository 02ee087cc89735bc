Public Class frmCustomQuestion
    Private _Title As String = String.Empty
    ''' <summary>
    ''' Title is the question
    ''' </summary>
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
        End Set
    End Property
    Private _Body As String = String.Empty
    ''' <summary>
    ''' Body is the answer
    ''' </summary>
    Public Property Body() As String
        Get
            Return _Body
        End Get
        Set(ByVal value As String)
            _Body = value
        End Set
    End Property

    Private m_bGood As Boolean = False

    Public ReadOnly Property Anonymous() As Boolean
        Get
            Return chkAnonymous.Checked
        End Get
    End Property

    ''' <summary>
    ''' constructor for frmCustomQuestion
    ''' </summary>
    ''' <param name="AnonymousChecked">Specifies whether results should be allowed to be anonymous</param>
    ''' <param name="IsSessionAnonymous">Specifies whether the session being used is anonymous. If so, results cannot be anonymous</param>
    Public Sub New(ByVal AnonymousChecked As Boolean, ByVal IsSessionAnonymous As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetFormText()

        ' An anonymous session overrides AnonymousChecked. The box is forced off and locked.
        If IsSessionAnonymous Then
            chkAnonymous.Checked = False
            chkAnonymous.Enabled = False
        ElseIf AnonymousChecked = True Then
            chkAnonymous.Checked = True
        End If
        ' Closing any way other than Start Polling reports Cancel to the caller.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub SetFormText()
        _Title = String.Empty
        _Body = String.Empty
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmCustomQuestion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Title and Body set after construction but before showing are copied into the boxes here.
        txtTitle.Text = _Title
        txtBody.Text = _Body
        txtTitle.Focus()
    End Sub

    Private Sub btnStartPolling_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartPolling.Click
        If Trim(txtTitle.Text) = String.Empty Then
            TTMsgBox.ShowForm(My.Resources.Localization.CustomQuestion_NoQuestion, MsgBoxStyle.OkOnly, "", Me, "OK")
            Exit Sub
        End If

        If Trim((txtBody.Text.Trim)) = String.Empty Then
            TTMsgBox.ShowForm(My.Resources.Localization.CustomQuestion_NoAnswer, MsgBoxStyle.OkOnly, "", Me, "OK")
            Exit Sub
        End If

        ' Set first: on some runtimes setting DialogResult raises Closing at once.
        m_bGood = True
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub frmCustomQuestion_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' m_bGood is set only after both fields pass validation. Any other way of closing clears
        ' Title and Body.
        If m_bGood = False Then
            _Body = String.Empty
            _Title = String.Empty
            Exit Sub    ' leaves the question dialog variables in their default state, probably means the user clicked Cancel or pressed Alt+F4 to close the dialog
        End If

        _Title = txtTitle.Text ' the title is just a question

        Dim i As Integer
        Dim iChoiceCount As Integer
        Dim sChoices As String = String.Empty

        ' Loop through the body, which contains the "answer choices"
        ' Only consider lines that have content as a valid "answer choices"
        ' Loop the choices 10 times or until you run out of lines
        ' Each answer choice is delimited with a carriage return / line feed
        ' Keep appending the answer choice(s) together until we run out of lines or reach 10 answer choices
        For i = 0 To UBound(txtBody.Lines)
            ' Only lines that are exactly empty are skipped. Whitespace-only lines count as
            ' choices, and lines are kept untrimmed.
            If Not txtBody.Lines(i).Equals(String.Empty) Then
                sChoices &= Chr(13) & Chr(10) & txtBody.Lines(i)
                iChoiceCount += 1
                ' Lines after the tenth kept choice are dropped without telling the user.
                If iChoiceCount = 10 Then
                    Exit For
                End If
            End If
        Next

        ' The loop puts CR/LF before every choice, so dropping the first two characters leaves
        ' them only between choices: lines "A", "", "B" give "A" CR/LF "B". Start Polling checks
        ' that the body has non-blank text, so at least one line is kept here.
        _Body = sChoices.Substring(2)

    End Sub

End Class
