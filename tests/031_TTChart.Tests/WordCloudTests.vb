Imports System.Drawing
Imports TTChart

''' <summary>The word cloud as the results window (023) and the add-in (024) draw it.</summary>
Public Class WordCloudTests

    Private Shared Function InkOf(bmp As Bitmap, c As Color) As Integer
        Dim n As Integer = 0
        For x = 0 To bmp.Width - 1
            For y = 0 To bmp.Height - 1
                Dim p = bmp.GetPixel(x, y)
                If p.A > 128 AndAlso Math.Abs(CInt(p.R) - c.R) < 60 AndAlso Math.Abs(CInt(p.G) - c.G) < 60 AndAlso Math.Abs(CInt(p.B) - c.B) < 60 Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub WordsGivenMoreOftenAreDrawnLarger()
        ' Essay responses counted as 023 and 003 count them: "paris" given three times, "rome" once.
        Dim counts = TTWordCloud.GenerateWordCounts(New List(Of String) From {"Paris", "paris, of course", "Rome or PARIS"})
        Assert.Equal({"paris", "course", "rome"}, counts.Select(Function(w) w.Word).ToArray())
        Assert.Equal({3, 1, 1}, counts.Select(Function(w) w.Count).ToArray())

        ' First colour goes to the most frequent word.
        Dim cloud As New TTWordCloud(400, 300, New List(Of Color) From {Color.Red, Color.Blue, Color.Blue})
        Dim bmp = DirectCast(cloud.GenerateWordCloud(counts), Bitmap)
        Dim red = InkOf(bmp, Color.Red), blue = InkOf(bmp, Color.Blue)
        Assert.True(blue > 0, "the rarer words are drawn")
        ' "paris" alone against "course" and "rome" together, whose letters outnumber it.
        Assert.True(red > 2 * blue, $"paris {red} px, others {blue} px")
    End Sub

End Class
