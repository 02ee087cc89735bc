' Base of the leaderboard slides: a title (TPLeaderBoardTitle) and a table (TPLeaderBoardTable) that the show fills with
' the scores the main program sends, one page of rows at a time.
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

''' <summary>
''' Builds and runs a leaderboard slide. AddTable takes the row count from the settings or the
''' NumberToDisplay tag and lays out a header row plus one row per score under the title, and
''' RefreshTable sizes the rows to the space left. In a show, HandleSlideOpen rereads the row count
''' and returns to the first page. DisplayResults keeps the scores and fills the first page, and
''' AdvancePage steps through the rest. Each method looks up the table shape by its name,
''' TPLeaderBoardTable.
''' </summary>
Public MustInherit Class TPLeaderBoardSlide
    Inherits TPNonPollingSlide

    Public Enum ParticipantDisplay
        NAMES = 0
        DEVICE_ID = 1
        USER_ID = 2
    End Enum

    Public Enum ScoreCalculation
        CUMULATIVE_SCORE = 0
        SINGLE_SCORE = 1
    End Enum

    Public Enum Animation
        HORIZONTAL = 0
        VERTICAL = 1
    End Enum

    Public Enum AnimationSpeed
        SLOWEST = 0
        SLOW = 1
        MEDIUM = 2
        FAST = 3
        FASTEST = 4
    End Enum

    ''' <summary>How many rows of scores the slide asks for (its NumberToDisplay tag, else 10).</summary>
    Protected _dataPoints As Integer = 10
    ''' <summary>
    ''' The scores sent last. While this is Nothing, ShowPage blanks every row.
    ''' </summary>
    Private _results As TTResults
    ''' <summary>
    ''' Zero-based page number. The rows shown start at _page times the table's score rows.
    ''' </summary>
    Private _page As Integer

    Public Sub New()
    End Sub

    Public Overrides ReadOnly Property IsLeaderBoardSlide As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub LoadSlide(ByRef slide As PowerPoint.Slide)
        MyBase.LoadSlide(slide)
        ReadDataPoints()
    End Sub

    Public Overrides Sub HandleSlideOpen()
        ReadDataPoints()
        _page = 0
    End Sub

    Private Sub ReadDataPoints()
        _dataPoints = If(IsNumeric(_slide.Tags("NumberToDisplay")), CInt(_slide.Tags("NumberToDisplay")), 10)
    End Sub

    ''' <summary>A new leaderboard starts as a title-and-content slide; subclasses name the title and add the table.</summary>
    Public Overrides Sub PopulateSlide(ByRef slide As PowerPoint.Slide)
        MyBase.PopulateSlide(slide)
    End Sub

    Public Sub SetScoringCalculation(ByVal eCalculation As ScoreCalculation)
        _slide.Tags.Add("ScoreCalculation", CStr(CInt(eCalculation)))
    End Sub

    Public Sub SetParticipantDisplay(ByVal eDisplay As ParticipantDisplay)
        _slide.Tags.Add("ParticipantDisplay", CStr(CInt(eDisplay)))
    End Sub

    ''' <summary>Adds the score table below the title: a header row and one row per score shown.</summary>
    Public Sub AddTable(ByVal iSlideType As ITPSlide.TPSlideType, ByRef oSlide As PowerPoint.Slide)
        _slide = oSlide
        ' A new slide gets its count from the settings; its NumberToDisplay tag is written after the table.
        Select Case iSlideType
            Case ITPSlide.TPSlideType.TeamLeaderboardSlide
                _dataPoints = g_oSettings.TeamDisplayCount
            Case ITPSlide.TPSlideType.FastestResponderSlide
                _dataPoints = g_oSettings.ParticipantCount_FastestResponders
            Case Else
                _dataPoints = g_oSettings.ParticipantCount_ParticipantScores
        End Select
        If IsNumeric(oSlide.Tags("NumberToDisplay")) Then _dataPoints = CInt(oSlide.Tags("NumberToDisplay"))
        ' A zero or negative count from the settings or the tag falls back to 10, so the table
        ' always has score rows.
        If _dataPoints < 1 Then _dataPoints = 10
        Dim oOld As PowerPoint.Shape = GetShape(oSlide, "TPLeaderBoardTable")
        ' Any earlier table is deleted first, so the slide keeps a single shape with the name the
        ' other methods look up.
        If oOld IsNot Nothing Then oOld.Delete()
        Dim sHeaders As String()
        ' The number of headers sets the column count, which ShowPage reads back. Three columns
        ' hold team then participant, and two hold the name alone, each after the score.
        Select Case iSlideType
            Case ITPSlide.TPSlideType.TeamMVPSlide
                sHeaders = {My.Resources.Localization.Points, My.Resources.Localization.TeamLeaderboard, My.Resources.Localization.Participant}
            Case ITPSlide.TPSlideType.TeamLeaderboardSlide
                sHeaders = {My.Resources.Localization.Points, My.Resources.Localization.TeamLeaderboard}
            Case ITPSlide.TPSlideType.FastestResponderSlide
                sHeaders = {My.Resources.Localization.Milliseconds, My.Resources.Localization.Participant}
            Case Else
                sHeaders = {My.Resources.Localization.Points, My.Resources.Localization.Participant}
        End Select
        Dim oTitle As PowerPoint.Shape = GetShape(oSlide, "TPLeaderBoardTitle")
        ' Without a title the table starts 100 points down; otherwise it starts 10 points below
        ' the title.
        Dim fTop As Single = If(oTitle Is Nothing, 100, oTitle.Top + oTitle.Height + 10)
        Dim fWidth As Single = PPApp.ActivePresentation.PageSetup.SlideWidth * 0.8F
        ' There is one row per score plus the header row. The table is 80% of the slide's width
        ' with 10% margins on each side, and RefreshTable replaces its 30-point height.
        Dim oTable As PowerPoint.Shape = oSlide.Shapes.AddTable(_dataPoints + 1, sHeaders.Length, PPApp.ActivePresentation.PageSetup.SlideWidth * 0.1F, fTop, fWidth, 30)
        oTable.Name = "TPLeaderBoardTable"
        For c As Integer = 1 To sHeaders.Length
            With oTable.Table.Cell(1, c).Shape.TextFrame.TextRange
                .Text = sHeaders(c - 1)
                .Font.Bold = MsoTriState.msoTrue
            End With
        Next
        RefreshTable()
    End Sub

    ''' <summary>Keeps the scores and shows their first page.</summary>
    Public Sub DisplayResults(ByVal oResults As TTResults)
        _results = oResults
        _page = 0
        ShowPage()
    End Sub

    ''' <summary>The next page of scores, back to the first after the last.</summary>
    Public Sub AdvancePage()
        If _results Is Nothing Then Return
        _page += 1
        ' With 10 rows and 25 scores, pages 0, 1 and 2 show scores 1 to 10, 11 to 20 and 21 to 25,
        ' with the rest blank. Page 3 gives 30 >= 25 and wraps back to 0.
        If _page * RowCount() >= _results.Results.Count Then _page = 0
        ShowPage()
        RefreshTable()
    End Sub

    Private Function RowCount() As Integer
        Dim oShape As PowerPoint.Shape = GetShape(_slide, "TPLeaderBoardTable")
        If oShape Is Nothing OrElse oShape.HasTable = MsoTriState.msoFalse Then Return 0
        Return oShape.Table.Rows.Count - 1
    End Function

    Private Sub ShowPage()
        Dim oShape As PowerPoint.Shape = GetShape(_slide, "TPLeaderBoardTable")
        If oShape Is Nothing OrElse oShape.HasTable = MsoTriState.msoFalse Then Return
        Dim oTable As PowerPoint.Table = oShape.Table
        Dim iRows As Integer = oTable.Rows.Count - 1
        For r As Integer = 0 To iRows - 1
            Dim i As Integer = _page * iRows + r
            Dim bHas As Boolean = _results IsNot Nothing AndAlso i < _results.Results.Count
            ' Row 1 is the header, so score row r is table row r + 2. The score goes in column 1,
            ' rounded to two decimals.
            oTable.Cell(r + 2, 1).Shape.TextFrame.TextRange.Text = If(bHas, CStr(Math.Round(_results.Result(i).Count, 2)), "")
            If oTable.Columns.Count = 3 Then
                oTable.Cell(r + 2, 2).Shape.TextFrame.TextRange.Text = If(bHas, _results.Result(i).SecondaryName, "")
                oTable.Cell(r + 2, 3).Shape.TextFrame.TextRange.Text = If(bHas, _results.Result(i).Name, "")
            ElseIf oTable.Columns.Count > 1 Then
                oTable.Cell(r + 2, 2).Shape.TextFrame.TextRange.Text = If(bHas, _results.Result(i).Name, "")
            End If
        Next
    End Sub

    ''' <summary>Fits the rows between the table's top and the bottom of the slide.</summary>
    Public Sub RefreshTable()
        Dim oShape As PowerPoint.Shape = GetShape(_slide, "TPLeaderBoardTable")
        If oShape Is Nothing OrElse oShape.HasTable = MsoTriState.msoFalse Then Return
        Dim oTable As PowerPoint.Table = oShape.Table
        ' The rows share the height from the table's top to 10 points above the slide's bottom,
        ' capped at 40 each. A 540-point slide with the table at 100 and 11 rows gives 430 / 11 =
        ' 39.1 points per row, with text at about 23.5 points.
        Dim fRow As Single = Math.Min(40, (PPApp.ActivePresentation.PageSetup.SlideHeight - oShape.Top - 10) / oTable.Rows.Count)
        For r As Integer = 1 To oTable.Rows.Count
            oTable.Rows(r).Height = fRow
            For c As Integer = 1 To oTable.Columns.Count
                oTable.Cell(r, c).Shape.TextFrame.TextRange.Font.Size = fRow * 0.6F
            Next
        Next
        ' The shape's height is set to the total of its rows, so the table ends where its rows do.
        oShape.Height = fRow * oTable.Rows.Count
    End Sub

End Class
