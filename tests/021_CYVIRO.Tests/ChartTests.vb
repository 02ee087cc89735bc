Imports CYVIRO
Imports Lorvonia.TTSessionLibrary

''' <summary>The results chart control drawing a polled question.</summary>
Public Class ChartTests

    <Fact>
    Public Sub ThreeAnswerQuestion_DrawsOneBarAnAnswerAsHighAsItsCount()
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        q.Text = "Capital?"
        q.AddAnswer("London", TTValueType.Incorrect)
        q.AddAnswer("Paris", TTValueType.Correct)
        q.AddAnswer("Rome", TTValueType.Incorrect)
        Dim t0 As New Date(2024, 3, 1, 9, 0, 0)
        q.StartTime = t0 : q.EndTime = t0.AddSeconds(30)
        ' Each "device:answer" pair is split at the colon. Answer 1 (London) gets one response, 2
        ' (Paris) gets three and 3 (Rome) gets two, all 3 seconds into the 30-second window.
        For Each r In {"1A:1", "2B:2", "3C:2", "4D:2", "5E:3", "6F:3"}
            q.AddResponse(r.Split(":"c)(0), r.Split(":"c)(1), t0.AddSeconds(3))
        Next
        ' Score is called before drawing so the chart has tallies to show.
        q.Score()

        Using chart As New TTChart(), bmp = chart.GetChartBitmap(q, 300, 200)
            ' Each run of columns holding bar colour is one bar; its height is the most bar pixels in one of its columns.
            Dim bars As New List(Of (Colour As Integer, Height As Integer))
            ' Only pixels exactly in the correct or incorrect colour count as bar. Axis, text and
            ' anti-aliased edge pixels are ignored.
            Dim barColours = {chart.CorrectColor.ToArgb(), chart.IncorrectColor.ToArgb()}
            Dim inBar = False
            For x = 0 To bmp.Width - 1
                Dim column = Enumerable.Range(0, bmp.Height).Select(Function(y) bmp.GetPixel(x, y).ToArgb()).Where(Function(c) barColours.Contains(c)).ToList()
                If column.Count = 0 Then
                    inBar = False
                ElseIf Not inBar Then
                    ' A new bar starts at the first column holding bar colour. Its colour comes
                    ' from the topmost bar pixel in that column.
                    bars.Add((column(0), column.Count))
                    inBar = True
                Else
                    ' The height is the maximum over the bar's columns, so a thinner edge column
                    ' cannot lower it.
                    bars(bars.Count - 1) = (column(0), Math.Max(bars(bars.Count - 1).Height, column.Count))
                End If
            Next

            ' From left to right the bars are London (incorrect), Paris (correct) and Rome
            ' (incorrect), following answer order.
            Assert.Equal({chart.IncorrectColor.ToArgb(), chart.CorrectColor.ToArgb(), chart.IncorrectColor.ToArgb()}, bars.Select(Function(b) b.Colour))
            ' Paris has three times London's responses, so its bar is three times as tall within 3
            ' pixels. For example, a 20-pixel London bar allows 57 to 63.
            Assert.InRange(bars(1).Height, 3 * bars(0).Height - 3, 3 * bars(0).Height + 3)
            ' Rome has two responses, so its bar is twice London's height within the same
            ' tolerance.
            Assert.InRange(bars(2).Height, 2 * bars(0).Height - 3, 2 * bars(0).Height + 3)
        End Using
    End Sub

    <Fact>
    Public Sub PairedPercentChart_LinkedQuestionWithNoResponsesStillDraws()
        Dim s As New TTSession(TTSessionType.DraleZa)
        Dim t0 As New Date(2024, 3, 1, 9, 0, 0)
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        q.AddAnswer("Yes", TTValueType.Correct)
        q.AddAnswer("No", TTValueType.Incorrect)
        q.StartTime = t0 : q.EndTime = t0.AddSeconds(30)
        q.AddResponse("1A", "1", t0.AddSeconds(3))
        q.Score()
        ' The linked question has answers but no responses and is never scored.
        Dim linked = DirectCast(s.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        linked.AddAnswer("Yes", TTValueType.Correct)
        linked.AddAnswer("No", TTValueType.Incorrect)

        ' The two-question overload draws both questions into one bitmap. It must return a bitmap
        ' even though the linked question has no data.
        Using chart As New TTChart(), bmp = chart.GetChartBitmap(q, linked, 300, 200)
            Assert.NotNull(bmp)
        End Using
    End Sub
End Class
