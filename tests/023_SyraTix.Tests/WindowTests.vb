' The windows the bar opens: the chart, the response grid and display, the countdown and the connection information.
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports SyraTix

''' <summary>
''' Shares the "bar" collection, so no other bar test runs alongside it.
''' </summary>
<Collection("bar")>
Public Class WindowTests
    Inherits BarTestBase

    Public Sub New(fx As BarFixture)
        MyBase.New(fx)
    End Sub

    ''' <summary>The window drawn into a bitmap, so its paint code runs.</summary>
    Private Shared Sub Draw(form As Form)
        ' Bitmap needs a positive size, so a zero width or height is raised to 1.
        Using bmp As New Bitmap(Math.Max(form.Width, 1), Math.Max(form.Height, 1))
            form.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
        End Using
    End Sub

    ''' <summary>True when the container's visible controls lie inside it and none covers another.</summary>
    Private Shared Function LaidOut(container As Control) As Boolean
        Dim shown = container.Controls.Cast(Of Control)().Where(Function(c) c.Visible).Select(Function(c) c.Bounds).ToArray()
        ' A rectangle intersects itself, so a count of exactly 1 means no other visible control
        ' overlaps it; controls that only share an edge do not count as intersecting.
        Return shown.All(Function(b) container.ClientRectangle.Contains(b) AndAlso shown.Count(Function(o) o.IntersectsWith(b)) = 1)
    End Function

    <Fact>
    Public Sub ChartOpensWithTheBarChartAfterAPollAndTheChartButtonHidesIt()
        ' Shows the results window when a poll ends, which the next step waits for.
        Settings.AWShowResults = True
        Dim seen As New List(Of String)
        RunBar("", Repository.Auto,
            [Do](Sub() Bar.mnu3Answer.PerformClick()),
            Once(Function() AnywhereObject.IsPolling,
                 Sub()
                     Press("1A2B3C", "1")
                     Press("4D5E6F", "1")
                     ' Two responses on 1 and one on 2 give the chart data to draw.
                     Press("7A8B9C", "2")
                     Bar.btnPoll.PerformClick()
                 End Sub),
            Once(Function() AnywhereObject.ResultsForm.Visible,
                 Sub()
                     Dim chart = AnywhereObject.ResultsForm
                     Draw(chart)
                     ' Expected "True Results for Question 1 True": the chart panel is shown, the
                     ' title names the question, and the bar's chart button is selected.
                     seen.Add(chart.pnlChart.Visible & " " & chart.Text & " " & Bar.btnCharts.Selected)
                     ' The chart fills the window above its menu; the menu's buttons stand side by side.
                     seen.Add((chart.pnlChart.Bounds = New Rectangle(0, 0, chart.ClientSize.Width, chart.pnlMenu.Top)) & " " &
                              (chart.pnlMenu.Bottom = chart.ClientSize.Height) & " " & LaidOut(chart.pnlMenu) & " " & LaidOut(chart.pnlMenuContent))
                     ' The chart button toggles the results window, so clicking it while shown
                     ' hides it and deselects the button.
                     Bar.btnCharts.PerformClick()
                     seen.Add(chart.Visible & " " & Bar.btnCharts.Selected)
                 End Sub))
        Assert.Equal({"True Results for Question 1 True", "True True True True", "False False"}, seen)
    End Sub

    <Fact>
    Public Sub ShortAnswerChartShowsTheTableAndTheWordCloud()
        Settings.AWShowResults = True
        ' The table is set as the default, and choosing the cloud below is expected to change this
        ' setting.
        Settings.DefaultResultsDisplay = iTTTPAWSettings.TTResultsDisplay.TABLE
        Dim seen As New List(Of String)
        RunBar("", Repository.Auto,
            [Do](Sub() Bar.mnuShortAnswer.PerformClick()),
            Once(Function() AnywhereObject.IsPolling,
                 Sub()
                     For Each r In {"BLUE", "BLUE", "RED"}
                         ' Every id is distinct only in its last parts: seen.Count (still 0 here),
                         ' the word's length and two digits of Rnd, e.g. "1A2B3" & 0 & 4 & "70"
                         ' gives "1A2B30470" for BLUE.
                         Fx.Receiver.Send(LorvoniaHID.HIDData.AlphaData, "1A2B3" & seen.Count & r.Length & Rnd().ToString().Substring(2, 2), r)
                     Next
                     Bar.btnPoll.PerformClick()
                 End Sub),
            Once(Function() AnywhereObject.ResultsForm.Visible,
                 Sub()
                     Dim chart = AnywhereObject.ResultsForm
                     ' With the table default, the main panel and table show, and the cloud button
                     ' is offered.
                     seen.Add(chart.pnlFIBNumericMain.Visible & " " & chart.pnlFIBNumericTable.Visible & " " & chart.btnFIBNumericCloud.Visible)
                     ' Checking the cloud button switches the view; drawing afterwards makes the
                     ' cloud's paint code run.
                     chart.btnFIBNumericCloud.Checked = True
                     Draw(chart)
                     ' The cloud panel is given a background image, and the default display
                     ' becomes WORDCLOUD.
                     seen.Add(chart.pnlFIBNumericWordCloud.Visible & " " & (chart.pnlFIBNumericWordCloud.BackgroundImage IsNot Nothing) & " " & Settings.DefaultResultsDisplay.ToString())
                 End Sub))
        Assert.Equal({"True True True", "True True WORDCLOUD"}, seen)
    End Sub

    <Fact>
    Public Sub ResponseGridAndResponseDisplayShowWhoHasResponded()
        ' The grid opens with each quick poll.
        Settings.AWResponseGrid = True
        Dim seen As New List(Of String)
        ' Three named participants give the grid its "of 3" and the display its three rows.
        RunBar("", Course("Ann", "Bob", "Cy"),
            [Do](Sub() Bar.mnu4Answer.PerformClick()),
            Once(Function() AnywhereObject.IsPolling,
                 Sub()
                     Bar.btnResponseDisplay.PerformClick()
                     ' This keypad's response shows against Bob in the display, while Ann and Cy
                     ' stay blank.
                     Press("1A0002", "3")
                     seen.Add(AnywhereObject.ResponseGrid.Visible & " " & AnywhereObject.ResponseGrid.Text)
                     ' The display form's first control is the list, whose third column holds each
                     ' participant's response.
                     Dim rows = CType(AnywhereObject.ResponseDisplayForm.Controls(0), ListView).Items
                     seen.Add(AnywhereObject.ResponseDisplayForm.Visible & " " & String.Join(",", rows.Cast(Of ListViewItem)().Select(Function(r) r.Text & "=" & r.SubItems(2).Text)))
                     ' The grid button toggles the grid, so clicking it while shown hides it and
                     ' deselects the button.
                     Bar.btnResponseGrid.PerformClick()
                     seen.Add(AnywhereObject.ResponseGrid.Visible & " " & Bar.btnResponseGrid.Selected)
                     ' Ends the poll so the bar is left idle.
                     Bar.btnPoll.PerformClick()
                 End Sub))
        Assert.Equal({"True Response Grid - 1 of 3 responded", "True Ann=,Bob=3,Cy=", "False False"}, seen)
    End Sub

    <Fact>
    Public Sub CountdownOpensWithThePollAndEndsItWhenTheTimeRunsOut()
        Settings.CountdownTimer = True
        ' A one-second countdown lets the second step see the poll end without any click.
        Settings.DefaultCountdownTime = 1
        Dim seen As New List(Of String)
        RunBar("", Repository.Auto,
            [Do](Sub() Bar.mnu2Answer.PerformClick()),
            Once(Function() AnywhereObject.IsPolling,
                 Sub() seen.Add(AnywhereObject.CountDownForm.Visible & " " & Bar.btnTimer.Selected & " " & Bar.btnTimer.Enabled & " " & LaidOut(AnywhereObject.CountDownForm))),
            Once(Function() Not AnywhereObject.IsPolling,
                 Sub() seen.Add(Bar.btnTimer.Selected & " " & Application.OpenForms.OfType(Of frmCountdown)().Any(Function(f) f.Visible))))
        Assert.Equal({"True True True True", "False False"}, seen)
    End Sub

    <Fact>
    Public Sub TimerButtonShowsAndHidesTheCountdown()
        Dim seen As New List(Of String)
        RunBar("", Repository.Auto,
            [Do](Sub() Bar.mnu2Answer.PerformClick()),
            Once(Function() AnywhereObject.IsPolling,
                 Sub()
                     ' With the countdown setting off, the timer button opens the countdown during
                     ' a poll.
                     Bar.btnTimer.PerformClick()
                     seen.Add(AnywhereObject.CountDownForm.Visible & " " & Bar.btnTimer.Selected)
                     Bar.btnTimer.PerformClick()
                     ' Checks every open countdown form, not just AnywhereObject's, so a hidden
                     ' form that is still open also passes.
                     seen.Add(Application.OpenForms.OfType(Of frmCountdown)().Any(Function(f) f.Visible) & " " & Bar.btnTimer.Selected)
                     Bar.btnPoll.PerformClick()
                 End Sub))
        Assert.Equal({"True True", "False False"}, seen)
    End Sub

    <Fact>
    Public Sub ConnectionInformationShowsTheReceiverChannel()
        Dim seen As New List(Of String)
        RunBar("", Repository.Auto,
            [Do](Sub()
                     ' The first click opens the information window and turns the
                     ' DisplayConnectionInfo setting on.
                     Bar.btnConnInfo.PerformClick()
                     Dim info = Visible(Of SoldaLin.frmLoginInfo)()
                     seen.Add((info IsNot Nothing) & " " & Settings.DisplayConnectionInfo & " " & AnywhereObject.ConnectionInfo.Contains("41"))
                     ' The second click closes the window and turns the setting off again, giving
                     ' "True False".
                     Bar.btnConnInfo.PerformClick()
                     seen.Add((Visible(Of SoldaLin.frmLoginInfo)() Is Nothing) & " " & Settings.DisplayConnectionInfo)
                 End Sub))
        Assert.Equal({"True True True", "True False"}, seen)
    End Sub

End Class
