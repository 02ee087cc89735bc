' Lists the participants dropped because another participant already had their device ID (Repository.RemovedDuplicates).
Imports Lorvonia.TTSessionLibrary

Public Class frmDuplicatesRemoved
    Inherits TTChoiceForm

    Public Delegate Sub DisplayDelegate(ByVal Removed As SortedList(Of String, List(Of TTParticipant)))
    ''' <summary>
    ''' A ready-made delegate to Display, for callers that need one.
    ''' </summary>
    Public Shared ReadOnly _delegateDisplay As DisplayDelegate = AddressOf Display

    Private ReadOnly lstRemoved As New ListBox With {.Dock = DockStyle.Bottom, .Height = 140}

    Public Shared Sub Display(ByVal Removed As SortedList(Of String, List(Of TTParticipant)))
        ' Nothing is shown when the list is Nothing or empty.
        If Removed Is Nothing OrElse Removed.Count = 0 Then Return
        Using oForm As New frmDuplicatesRemoved
            oForm.ClientSize = New Size(440, 260)
            oForm.lblMessage.Text = "These participants were removed because their device IDs were already registered:"
            ' Each key is a device ID holding every participant dropped for it. One line is
            ' written per participant, as "Name (device ID)".
            For Each oPair In Removed
                For Each oPart As TTParticipant In oPair.Value
                    oForm.lstRemoved.Items.Add(oPart.DisplayName & " (" & oPair.Key & ")")
                Next
            Next
            oForm.Controls.Add(oForm.lstRemoved)
            oForm.lstRemoved.BringToFront()
            oForm.lblMessage.BringToFront()
            oForm.AcceptButton = oForm.AddChoice(My.Resources.Localization.OK, DialogResult.OK)
            ' The dialog opens modal and is owned by the main form.
            oForm.ShowDialog(g_frmMainNew)
        End Using
    End Sub
End Class
