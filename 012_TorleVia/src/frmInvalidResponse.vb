' Holds a shared, sorted record of flagged device IDs and their participants, and shows it in one
' shared window that lists each ID with a name. AddInvalid recreates the window from the record if
' it is missing or disposed and then shows it. RemoveInvalid and Clear update both.
Imports Lorvonia.TTSessionLibrary

Public Class frmInvalidResponse

    Private Shared oForm As frmInvalidResponse
    ''' <summary>
    ''' Keyed by device ID, so each ID is stored once. Its entries survive the window being closed.
    ''' </summary>
    Private Shared oInvalid As New SortedList(Of String, TTParticipant)

    Public Shared Sub AddInvalid(DeviceID As String, oPart As TTParticipant)
        If oForm Is Nothing OrElse oForm.IsDisposed Then
            oForm = New frmInvalidResponse
            For i = 0 To oInvalid.Keys.Count - 1
                oForm.AddItem(oInvalid.Keys(i), oInvalid(oInvalid.Keys(i)))
            Next
        End If
        oForm.Show()
        ' A repeated ID only shows the window again; it is added to the list and the record just
        ' once.
        If Not oInvalid.ContainsKey(DeviceID) Then
            oForm.AddItem(DeviceID, oPart)
            oInvalid.Add(DeviceID, oPart)
        End If
    End Sub

    Private Sub AddItem(DeviceID As String, oPart As TTParticipant)
        Dim li As ListViewItem = lstvUsers.Items.Add(DeviceID)
        If oPart IsNot Nothing Then
            li.SubItems.Add(Trim(oPart.FirstName & " " & oPart.LastName))
        Else
            li.SubItems.Add("")
        End If
    End Sub

    Public Shared Sub RemoveInvalid(DeviceID As String)
        If oInvalid.ContainsKey(DeviceID) Then
            oInvalid.Remove(DeviceID)
            For i = 0 To oForm.lstvUsers.Items.Count - 1
                ' SubItems(0) holds the item's own text, the device ID. The loop stops at the
                ' first match because IDs are unique.
                If oForm.lstvUsers.Items(i).SubItems(0).Text = DeviceID Then
                    oForm.lstvUsers.Items.RemoveAt(i)
                    Exit For
                End If
            Next
        End If
    End Sub

    Public Shared Sub Clear()
        If oForm IsNot Nothing AndAlso Not oForm.IsDisposed Then
            oForm.Close()
        End If
        oInvalid.Clear()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
