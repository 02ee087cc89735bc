Imports System.Linq
Imports System.Windows.Forms
Imports Lorvonia.TTSessionLibrary
Imports System.Threading
Imports System.Collections.Generic
Imports Turning.Repository

''' <summary>
''' This form displays a warning listing the unlicensed participants so the user
''' can either remove them or cancel the session start.
''' </summary>
Public Class frmUnlicensedParticipantsNotification

	Dim _unlicensedParticipants As List(Of TTParticipant)

	''' <summary>
	''' Given the list of unlicensed participants, display the messages for them.
	''' </summary>
	''' <param name="unlicensedParticipants">The list of unlicensed participants to show.</param>
	Public Sub New(unlicensedParticipants As List(Of TTParticipant), Optional alternateWarning As String = Nothing, Optional showCancel As Boolean = False)
		' This call is required by the designer.
		InitializeComponent()

		' Nothing keeps the localized resource text. An empty string would blank the label.
		If alternateWarning IsNot Nothing Then lblDescription.Text = alternateWarning

		' Add any initialization after the InitializeComponent() call.
		Me._unlicensedParticipants = unlicensedParticipants
		For Each p In Me._unlicensedParticipants
			Me.lstUnlicensedParticipants.Items.Add(Language.DisplayString(My.Resources.Localization.UnlicensedParticipantInfo, p.LastName, p.FirstName))
		Next

		' Without Cancel, OK takes its place: Left = Cancel.Left + Cancel.Width - OK.Width, which
		' lines up both right edges. The bottom-right anchor keeps OK in that corner when the
		' layout changes.
		If Not showCancel Then
			btnCancel.Visible = False
			btnOK.Left = btnCancel.Left + btnCancel.Width - btnOK.Width
			btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
		End If
	End Sub

	Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
		Me.DialogResult = Windows.Forms.DialogResult.OK
	End Sub

	Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
		Me.DialogResult = Windows.Forms.DialogResult.Cancel
	End Sub

	Private Function GetStringArray(items As ListBox.ObjectCollection) As List(Of String)
		Dim lines = New List(Of String)()
		For Each item In items
			' Items holds only the display strings added in the constructor, so each converts
			' directly.
			lines.Add(CStr(item))
		Next
		Return lines
	End Function

	Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
		' Clipboard.SetText only works on an STA thread, and the apartment state must be set
		' before Start. As a background thread, an unfinished copy never keeps the process alive
		' on exit.
		Dim copyThread = New Thread(Sub() ClipboardCopy())
		copyThread.IsBackground = True
		copyThread.SetApartmentState(ApartmentState.STA)
		copyThread.Start()
	End Sub

	Private Sub ClipboardCopy()
		' The copied text is the description, then one participant per line, all joined with CRLF.
		' For example, two participants give three lines. An empty list gives the description
		' followed by a single CRLF.
		Clipboard.SetText(lblDescription.Text & vbCrLf & String.Join(vbCrLf, GetStringArray(lstUnlicensedParticipants.Items).ToArray()))
	End Sub
End Class
