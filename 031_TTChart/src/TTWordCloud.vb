Imports System.Text.RegularExpressions

''' <summary>Draws a word cloud: each word sized by how often it was given, laid out on a spiral from the centre.</summary>
Public Class TTWordCloud

    ''' <summary>One word and the number of times it was given.</summary>
    Public Class WordCount
        Public Property Word As String
        Public Property Count As Integer

        Public Sub New(ByVal sWord As String, ByVal iCount As Integer)
            Word = sWord
            Count = iCount
        End Sub

        Public Overrides Function ToString() As String
            Return Word & vbTab & Count
        End Function
    End Class

    Private Const MaxWords As Integer = 100
    Private Shared ReadOnly StopWords As New HashSet(Of String)(Split("a an and are as at be but by for from has have he her his i in is it its of on or she so that the their there they this to was we were with you", " "))

    Private ReadOnly _width As Integer
    Private ReadOnly _height As Integer
    Private ReadOnly _colors As List(Of Color)

    Public Sub New(ByVal width As Integer, ByVal height As Integer, ByVal colors As List(Of Color))
        _width = Math.Max(1, width)
        _height = Math.Max(1, height)
        _colors = If(colors, New List(Of Color))
    End Sub

    ''' <summary>Counts the words of free-text responses (case ignored, common short words left out), most frequent first.</summary>
    Public Shared Function GenerateWordCounts(ByVal responses As List(Of String)) As List(Of WordCount)
        Dim counts As New Dictionary(Of String, WordCount)(StringComparer.CurrentCultureIgnoreCase)
        For Each sResponse As String In responses
            If String.IsNullOrEmpty(sResponse) Then Continue For
            For Each m As Match In Regex.Matches(sResponse, "[\w']+")
                Dim sWord As String = m.Value.Trim("'"c)
                If sWord = "" OrElse StopWords.Contains(sWord.ToLowerInvariant) Then Continue For
                If counts.ContainsKey(sWord) Then
                    counts(sWord).Count += 1
                Else
                    counts.Add(sWord, New WordCount(sWord.ToLower, 1))
                End If
            Next
        Next
        Return Sorted(counts.Values)
    End Function

    ''' <summary>The cloud of a question's results: each result's answer text weighted by its count.</summary>
    Public Function GenerateWordCloudFromResults(ByVal results As TTResults) As Image
        Dim counts As New List(Of WordCount)
        If results IsNot Nothing Then
            For Each r As TTResult In results.Results
                If Not String.IsNullOrEmpty(r.Name) AndAlso r.Count > 0 Then counts.Add(New WordCount(r.Name, CInt(Math.Ceiling(r.Count))))
            Next
        End If
        Return GenerateWordCloud(counts)
    End Function

    ''' <summary>Draws the words on a transparent bitmap of the size given to New; words that find no free place are left out.</summary>
    Public Function GenerateWordCloud(ByVal counts As List(Of WordCount)) As Image
        Dim bmp As New Bitmap(_width, _height)
        Dim words As List(Of WordCount) = Sorted(counts)
        If words.Count > MaxWords Then words.RemoveRange(MaxWords, words.Count - MaxWords)
        If words.Count = 0 Then Return bmp

        Dim family As FontFamily = FontFamily.GenericSansSerif
        If Common.Settings IsNot Nothing AndAlso Common.Settings.TableFont IsNot Nothing Then family = Common.Settings.TableFont.FontFamily
        Dim maxCount As Integer = words(0).Count
        Dim minCount As Integer = words(words.Count - 1).Count
        Dim maxSize As Single = Math.Max(8.0F, _height / 4.0F)
        Dim minSize As Single = Math.Max(6.0F, maxSize / 6.0F)
        Dim placed As New List(Of RectangleF)

        Using g As Graphics = Graphics.FromImage(bmp)
            g.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
            g.Clear(Color.Transparent)
            For i As Integer = 0 To words.Count - 1
                ' Font size grows linearly with the count, from minSize for the rarest word to maxSize for the most frequent.
                Dim size As Single = If(maxCount = minCount, (maxSize + minSize) / 2, minSize + (maxSize - minSize) * (words(i).Count - minCount) / (maxCount - minCount))
                Dim oColor As Color = If(_colors.Count > 0, _colors(i Mod _colors.Count), Color.Black)
                ' A word that finds no place is tried again smaller, down to the smallest size.
                Do
                    Using oFont As New Font(family, size, FontStyle.Bold, GraphicsUnit.Pixel)
                        Dim textSize As SizeF = g.MeasureString(words(i).Word, oFont)
                        Dim rect As RectangleF
                        If FindPlace(textSize, placed, rect) Then
                            Using oBrush As New SolidBrush(oColor)
                                g.DrawString(words(i).Word, oFont, oBrush, rect.Location)
                            End Using
                            placed.Add(rect)
                            Exit Do
                        End If
                    End Using
                    If size <= minSize Then Exit Do
                    size = Math.Max(minSize, size * 0.8F)
                Loop
            Next
        End Using
        Return bmp
    End Function

    ' Walks an outward spiral from the centre and takes the first spot inside the bitmap that overlaps no placed word.
    Private Function FindPlace(ByVal textSize As SizeF, ByVal placed As List(Of RectangleF), ByRef result As RectangleF) As Boolean
        If textSize.Width > _width OrElse textSize.Height > _height Then Return False
        Dim bounds As New RectangleF(0, 0, _width, _height)
        Dim aspect As Double = _height / _width
        Dim t As Double = 0
        Do While t < 200 * Math.PI
            Dim radius As Double = 2 * t
            Dim cx As Single = CSng(_width / 2 + radius * Math.Cos(t))
            Dim cy As Single = CSng(_height / 2 + radius * aspect * Math.Sin(t))
            Dim rect As New RectangleF(cx - textSize.Width / 2, cy - textSize.Height / 2, textSize.Width, textSize.Height)
            If bounds.Contains(rect) AndAlso Not placed.Exists(Function(p) p.IntersectsWith(rect)) Then
                result = rect
                Return True
            End If
            If radius > _width AndAlso radius * aspect > _height Then Exit Do
            t += 0.1
        Loop
        Return False
    End Function

    Private Shared Function Sorted(ByVal counts As IEnumerable(Of WordCount)) As List(Of WordCount)
        Dim list As New List(Of WordCount)(counts)
        list.Sort(Function(x, y) If(x.Count <> y.Count, y.Count.CompareTo(x.Count), String.Compare(x.Word, y.Word, StringComparison.CurrentCultureIgnoreCase)))
        Return list
    End Function

End Class
