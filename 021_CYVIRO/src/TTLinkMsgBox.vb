Option Explicit On

Imports System
Imports System.Windows.Forms

Partial Public Class TTLinkMsgBox

#Region "Public Methods"
#Region "Show"
    ''' <summary>
    ''' Shows a message with links to the user.
    ''' </summary>
    ''' <param name="Prompt">The message to display to the user.</param>
    ''' <param name="Title">The title to use for the form.</param>
    Public Overloads Shared Function ShowForm(ByVal Prompt As String, Optional ByVal Title As String = "") As DialogResult
        If String.IsNullOrEmpty(Title) Then
            Title = My.Application.Info.ProductName
        End If

        ' A null or empty prompt shows nothing and returns Cancel.
        If Prompt IsNot Nothing AndAlso Prompt <> String.Empty Then
            frmProgress.HideProgress()
            Dim msgBox As New TTLinkMsgBox With {.Text = Title}
            msgBox.ShowLinkText(Prompt)
            Dim result = msgBox.ShowDialog
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            msgBox.Dispose()
            frmProgress.RestoreProgress()
            Return result
        Else
            Return DialogResult.Cancel
        End If
    End Function
#End Region

#End Region

#Region "Private"

    ''' <summary>
    ''' A private constructor to avoid any instances being created other than here.
    ''' </summary>
    Private Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "Overrides"
    Protected Overrides Sub ScaleControl(ByVal factor As System.Drawing.SizeF, ByVal specified As System.Windows.Forms.BoundsSpecified)
        MyBase.ScaleControl(factor, specified)
    End Sub


#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Continues with the results.
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Ends the interaction.
    ''' </summary>
    Private Sub Cancel_Button_Click(sender As Object, e As System.EventArgs)
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

#Region "Change to Links"

    Protected Sub ShowLinkText(ByVal prompt As String)
        ' Padding the brackets with a null character makes Split return "<", the tag body and ">" as separate
        ' parts.
        prompt = prompt.Replace("<", ControlChars.NullChar & "<" & ControlChars.NullChar) ' Pad tags with null characters
        prompt = prompt.Replace(">", ControlChars.NullChar & ">" & ControlChars.NullChar)

        Dim promptParts() As String = prompt.Split(ControlChars.NullChar)

        Dim newPrompt = String.Empty
        Dim inTag = False
        Dim linkTarget As String = Nothing

        For Each s As String In promptParts
            If s = "<" Then
                inTag = True
            ElseIf s = ">" Then
                inTag = False
            ElseIf inTag Then
                If s.StartsWith("a href=") Then
                    ' Drops 'a href="' and the closing quote: 'a href="abc"' has length 12, giving
                    ' Substring(8, 3) = "abc".
                    linkTarget = s.Substring(8, s.Length - 9)
                End If
            Else
                If linkTarget IsNot Nothing Then
                    ' The link covers only the next text part after the tag, starting where the
                    ' plain text so far ends; closing and other tags add no text.
                    lblText.Links.Add(New LinkLabel.Link(newPrompt.Length, s.Length, linkTarget))
                    linkTarget = Nothing
                End If

                newPrompt += s
            End If
        Next
        lblText.Text = newPrompt

    End Sub

#End Region
End Class
