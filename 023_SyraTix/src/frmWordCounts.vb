' The word counts behind a word cloud, listed most frequent first (the chart window's debug button opens it).
Public Class frmWordCounts
    Inherits Form

    Private ReadOnly lvCounts As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}

    Public Sub New()
        Text = "Word Counts"
        Size = New Size(320, 400)
        lvCounts.Columns.Add("Word", 200)
        lvCounts.Columns.Add("Count", 80)
        Controls.Add(lvCounts)
    End Sub

    Public Sub ShowWordCounts(ByVal counts As List(Of TTChart.TTWordCloud.WordCount))
        lvCounts.Items.Clear()
        For Each oCount In counts.OrderByDescending(Function(c) c.Count)
            lvCounts.Items.Add(New ListViewItem({oCount.Word, CStr(oCount.Count)}))
        Next
    End Sub

End Class
