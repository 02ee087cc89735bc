' A reusable two-column summary dialog. Clear sets the title and headers and empties the list,
' then AddItem appends rows.
Imports System.Windows.Forms.Form


Public Class frmSessionImportSummary

    Public Sub Clear(ByVal Title As String, _
                     ByVal sFirstColumn As String, _
                     ByVal sLastColumn As String)
        Me.Text = Title
        lstvSummary.Columns(0).Text = sFirstColumn
        lstvSummary.Columns(1).Text = sLastColumn
        lstvSummary.Items.Clear()
    End Sub
    Public Sub AddItem(ByVal Title As String, ByVal Description As String)
        Dim item As ListViewItem
        item = lstvSummary.Items.Add(Title)
        item.SubItems.Add(Description)
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Hiding instead of closing keeps the form available for later use.
        Me.Hide()
    End Sub
End Class
