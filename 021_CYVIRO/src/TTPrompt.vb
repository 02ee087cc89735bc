''' <summary>
''' Shows a modal prompt with a message and up to three buttons, and returns which button closed it.
''' ShowForm builds the form, shows it as a dialog, reads the stored result and then disposes the
''' form. A button whose text is Nothing is hidden along with its spacer panel. Each time the form
''' is activated, it is resized to fit the wider of the message panel and the button panel, using
''' the scale factor recorded by ScaleControl.
''' </summary>
Public Class TTPrompt

#Region "Inner Types"
    Enum ePromptResults
        Button1
        Button2
        Button3
    End Enum
#End Region

#Region "Private variables"
    ''' <summary>
    ''' Button2 is the result when the dialog closes without a button click, for example through the
    ''' title bar close box.
    ''' </summary>
    Private m_Result As ePromptResults = ePromptResults.Button2
    ''' <summary>
    ''' Starts at 1,1, so the margins in the Activated handler stay unscaled if ScaleControl never
    ''' runs.
    ''' </summary>
    Private _scaleFactor As New SizeF(1, 1)
#End Region


#Region "Constructor"
    Public Shared Function ShowForm(ByVal message As String, Optional ByVal title As String = "", Optional ByVal buttonOneText As String = "OK", Optional ByVal buttonTwoText As String = "Cancel", Optional ByVal buttonThreeText As String = Nothing, Optional ByVal owner As Form = Nothing) As ePromptResults
        Dim prompt As New TTPrompt(message, title, buttonOneText, buttonTwoText, buttonThreeText)
        prompt.ShowDialog(owner)
        ' The result is read before Dispose. A form shown with ShowDialog is hidden, not disposed,
        ' when it closes.
        Dim result As ePromptResults = prompt.m_Result
        prompt.Dispose()
        Return result
    End Function

    Private Sub New(ByVal message As String, Optional ByVal Title As String = "", Optional ByVal buttonOneText As String = "OK", Optional ByVal buttonTwoText As String = "Cancel", Optional ByVal buttonThreeText As String = Nothing)
        InitializeComponent()
        Me.Text = Title
        Me.lblMessage.Text = message
        Me.btnOne.Text = buttonOneText

        ' Only Nothing hides the button. An empty string leaves a visible blank button.
        If Not IsNothing(buttonTwoText) Then
            btnTwo.Text = buttonTwoText
        Else
            btnTwo.Visible = False
            Me.pnlSpacer2.Visible = False
        End If
        If Not IsNothing(buttonThreeText) Then
            btnThree.Text = buttonThreeText
        Else
            btnThree.Visible = False
            Me.pnlSpacer1.Visible = False
        End If

    End Sub
#End Region


    Protected Overrides Sub ScaleControl(ByVal factor As System.Drawing.SizeF, ByVal specified As System.Windows.Forms.BoundsSpecified)
        _scaleFactor = factor
        MyBase.ScaleControl(factor, specified)
    End Sub

    Private Sub TTPrompt_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If Me.pnlMessage.Width > Me.pnlButtons.Width Then
            ' For example, a message panel 400 wide at scale 1.5 gives a form width of 448. The
            ' button panel is then centred in that width.
            Me.Width = Me.pnlMessage.Width + 32 * _scaleFactor.Width
            Me.pnlButtons.Location = New Point((Me.Width - pnlButtons.Width - 3) / 2, Me.pnlButtons.Location.Y)
        Else
            Me.Width = Me.pnlButtons.Width + 32 * _scaleFactor.Width
        End If

        Me.lblMessage.MaximumSize = New Size(Me.Width - 30 * _scaleFactor.Width, Me.Height - 30 * _scaleFactor.Height)
        ' The height is set after the label's MaximumSize, so it uses the message panel's height
        ' after the new wrap limit.
        Me.Height = Me.pnlMessage.Height + Me.pnlButtons.Height + 46 * _scaleFactor.Height
    End Sub

    Private Sub btnOne_Click(sender As Object, e As System.EventArgs) Handles btnOne.Click
        Me.m_Result = TTPrompt.ePromptResults.Button1
        Me.Close()
    End Sub

    Private Sub btnTwo_Click(sender As Object, e As EventArgs) Handles btnTwo.Click
        Me.m_Result = TTPrompt.ePromptResults.Button2
        Me.Close()
    End Sub

    Private Sub btnThree_Click(sender As Object, e As EventArgs) Handles btnThree.Click
        Me.m_Result = TTPrompt.ePromptResults.Button3
        Me.Close()
    End Sub
End Class
