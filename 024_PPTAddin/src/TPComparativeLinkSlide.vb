' Maintains a PowerPoint chart slide that compares the answers of two polling slides, identified
' by a primary and a secondary GUID plus a value format, all kept in the slide's tags. LoadSlide
' reads those tags and SaveSlide writes them back, so SetData must be followed by SaveSlide for a
' new link to be stored. The chart shape named TPChart is redrawn through
' VariableCustomImageChart. PopulateSlide and ResetSlide draw placeholder data from GetBlankData,
' ShowResults draws live data fetched over the named pipe by GetLiveData, and
' HandleColorSchemeChanged prefers live data and falls back to placeholders. ToggleChartValue
' flips the format between counts and percentages and redraws.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Turning
Imports Turning.TTNamedPipe

Friend Class TPComparativeLinkSlide
    Inherits TPChartSlide

    ''' <summary>
    ''' Slide GUIDs of the two linked polling slides; Guid.Empty until LoadSlide, SetData or
    ''' Convert2008Slide fills them.
    ''' </summary>
    Private _Primary As Guid = Guid.Empty
    Private _Secondary As Guid = Guid.Empty
    ''' <summary>
    ''' Set while ToggleChartValue is redrawing, so a second toggle arriving during the redraw is
    ''' ignored.
    ''' </summary>
    Protected _IsTogglingChartValue As Boolean = False
    ''' <summary>
    ''' Format of the chart values; starts from the global setting and is replaced by the slide's
    ''' tag, by SetData or by ToggleChartValue.
    ''' </summary>
    Protected _NumberFormat As TTTPSettings.DataValueFormat = g_oSettings.TPChartValueFormat
    Private Shared bFirstTime As Boolean = True

    Public Overrides Sub LoadSlide(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        MyBase.LoadSlide(oSlide)
        ' A missing or malformed GUID tag makes the Guid constructor throw here, before the number
        ' format is read.
        _Primary = New Guid(oSlide.Tags("PrimaryGUID"))
        _Secondary = New Guid(oSlide.Tags("SecondaryGUID"))
        Try
            ' If the tag cannot be converted to the enum, for example when it is empty, the global
            ' chart format is used instead.
            _NumberFormat = CType(oSlide.Tags("NumberFormat"), TTTPSettings.DataValueFormat)
        Catch
            _NumberFormat = g_oSettings.TPChartValueFormat
        End Try

    End Sub

    Public Overrides Sub SaveSlide()
        MyBase.SaveSlide()
        ' Written through ShowGUID so that LoadSlide can parse them back with New Guid.
        _slide.Tags.Add("PrimaryGUID", PublicMethods.ShowGUID(_Primary))
        _slide.Tags.Add("SecondaryGUID", PublicMethods.ShowGUID(_Secondary))
        _slide.Tags.Add("NumberFormat", CStr(_NumberFormat))
    End Sub

    '3.9 to 4.0+ update
    Public Overrides Sub Convert2008Slide(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        ' Converts a slide from the older tag scheme: CompLinkToGUID names the primary slide and
        ' CompSlideGUID the secondary, and both are matched against each slide's SlideGUID tag.
        _slide = oSlide
        ' The new type tag is written first, so the slide gets it even when the old link tags are
        ' missing.
        oSlide.Tags.Add("Type", CStr(CLng(ITPSlide.TPSlideType.ComparativeLinkSlide)))
        ' When either old tag is empty the scan is skipped and SaveSlide stores whatever GUIDs the
        ' object already holds, Guid.Empty for a fresh object.
        If oSlide.Tags("CompSlideGUID") <> "" AndAlso oSlide.Tags("CompLinkToGUID") <> "" Then
            Dim oPresentation As Presentation = oSlide.Parent
            Dim i As Integer
            For i = 1 To oPresentation.Slides.Count
                Dim oSlide2 As Slide
                If oPresentation.Slides.Item(i).Tags("SlideGUID") = oSlide.Tags("CompSlideGUID") Then
                    oSlide2 = oPresentation.Slides.Item(i)
                    ' The matching slide is loaded only to read its GUID; a Nothing result leaves
                    ' the GUID unchanged.
                    Dim secondarySlide As TPMultichoiceSlide = CType(TPSlides.LoadSlide(oSlide2, False), TPMultichoiceSlide)
                    If Not secondarySlide Is Nothing Then
                        _Secondary = secondarySlide.SlideGUID
                    End If
                ElseIf oPresentation.Slides.Item(i).Tags("SlideGUID") = oSlide.Tags("CompLinkToGUID") Then
                    oSlide2 = oPresentation.Slides.Item(i)
                    Dim primarySlide As TPMultichoiceSlide = CType(TPSlides.LoadSlide(oSlide2, False), TPMultichoiceSlide)
                    If Not primarySlide Is Nothing Then
                        _Primary = primarySlide.SlideGUID
                    End If
                End If
            Next
        End If
        ' Writes PrimaryGUID, SecondaryGUID and NumberFormat in the new scheme.
        SaveSlide()
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Comparative Link"
        End Get
    End Property

    Public Overrides ReadOnly Property SlideType() As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.ComparativeLinkSlide
        End Get
    End Property

    Public ReadOnly Property NumberFormat() As TTTPSettings.DataValueFormat
        Get
            Return _NumberFormat
        End Get
    End Property

    ''' <summary>
    ''' Returns a boxed Boolean that is True only when both linked GUIDs are keys of ids.
    ''' </summary>
    Public Overrides Function HasDependants(ids As System.Collections.Generic.SortedList(Of Guid, Guid)) As Object
        Return ids.ContainsKey(_Primary) AndAlso ids.ContainsKey(_Secondary)
    End Function

    Public Overrides Sub ToggleChartValue()
        If Not _IsTogglingChartValue Then
            _IsTogglingChartValue = True
            ' This is what toggles the chart
            ' If we want the number, then set it to 1
            If _NumberFormat = TTTPSettings.DataValueFormat.ABS_COUNT Then
                If g_oSettings.TPChartValueFormat = TTTPSettings.DataValueFormat.ABS_COUNT Then
                    ' If it's already ABS_COUNT then default back to Percentage (0 Decimal Places)
                    _NumberFormat = TTTPSettings.DataValueFormat.PER_0_DEC
                Else
                    _NumberFormat = g_oSettings.TPChartValueFormat
                End If
            Else
                _NumberFormat = TTTPSettings.DataValueFormat.ABS_COUNT
            End If
            ' Finally clears the guard even if the redraw throws, so later toggles still run.
            Try
                ShowResults()
            Finally
                _IsTogglingChartValue = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Asks the polling host, through the shared pipe client, for comparison data on both slides in
    ''' the current format. GetData is given 2000 as its wait limit, and when it returns no reply
    ''' the result is an empty string.
    ''' </summary>
    Private Function GetLiveData() As String
        Dim oQueryMsg As TTMessage = g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.msgGetComparisonData)
        oQueryMsg.Value("PrimaryGUID") = PublicMethods.ShowGUID(_Primary)
        oQueryMsg.Value("SecondaryGUID") = PublicMethods.ShowGUID(_Secondary)
        oQueryMsg.Value("NumberFormat") = CStr(_NumberFormat)
        Dim oDataMsg As TTMessage = g_oPipeClient.GetData(oQueryMsg, 2000)

        If Not oDataMsg Is Nothing Then
            Return oDataMsg.Value("ComparisonData")
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Builds placeholder chart data as tab-separated text. It holds a header row of answer labels
    ''' led by a tab, then a row for the first slide and a row for the second, with every answer
    ''' column set to one in the current format.
    ''' </summary>
    Private Function GetBlankData() As String
        Dim data As String = ""

        'Load the two slides
        Dim oPrimary As TPPollingSlide = Nothing
        Dim oSecondary As TPPollingSlide = Nothing
        Dim oPrimaryQuestion As TTSessionLibrary.MultiChoiceQuestion = Nothing

        ' Either GUID may match no slide, in which case the result is Nothing and the checks below
        ' decide what is used.
        oPrimary = CType(TPSlides.FindSlideBySlideGUID(_Primary), TPPollingSlide)
        oSecondary = CType(TPSlides.FindSlideBySlideGUID(_Secondary), TPPollingSlide)

        If Not oPrimary Is Nothing Then
            If oPrimary.SlideType = PPTAddin.ITPSlide.TPSlideType.MultiChoiceSlide _
                OrElse oPrimary.SlideType = PPTAddin.ITPSlide.TPSlideType.TrueFalse Then
                oPrimaryQuestion = CType(oPrimary.Question, TTSessionLibrary.MultiChoiceQuestion)
            End If
        End If

        ' Without a multiple-choice or true/false primary question there is nothing to size the
        ' columns from, so no data is produced.
        If oPrimaryQuestion Is Nothing Then Return ""

        ' The column count comes from the primary question's answer count; entries start empty.
        Dim strAnswers(oPrimaryQuestion.AnswerCount - 1) As String, i As Integer
        For i = 0 To oPrimaryQuestion.AnswerCount - 1
            strAnswers(i) = ""
        Next
        If Not oSecondary Is Nothing Then
            If oSecondary.SlideType = PPTAddin.ITPSlide.TPSlideType.MultiChoiceSlide _
                OrElse oSecondary.SlideType = PPTAddin.ITPSlide.TPSlideType.TrueFalse Then
                ' The same variable now holds the secondary question when that slide qualifies, so
                ' the labels come from the secondary slide; otherwise the primary's labels are
                ' used.
                oPrimaryQuestion = CType(oSecondary.Question, TTSessionLibrary.MultiChoiceQuestion)
            End If
        End If

        If oPrimaryQuestion Is Nothing Then Return ""

        ' Example: a primary with 4 answers and a secondary with 3 gives 4 columns, with labels 0
        ' to 2 from the secondary and the last label empty. A primary with 2 and a secondary with
        ' 3 grows the array to 3.
        If oPrimaryQuestion.AnswerCount > strAnswers.Length Then
            ReDim Preserve strAnswers(oPrimaryQuestion.AnswerCount - 1)
        End If

        'Gather the answers
        For i = 0 To oPrimaryQuestion.AnswerCount - 1
            strAnswers(i) = oPrimaryQuestion.Answers(i).Text
        Next

        'Write the answers as the first line of the string:
        data = vbTab & Join(strAnswers, vbTab)

        Dim sOne As String

        ' Percentage formats show each placeholder as 100%; counts and any other format show 1.
        Select Case NumberFormat
            Case TTTPSettings.DataValueFormat.ABS_COUNT
                sOne = "1"
            Case TTTPSettings.DataValueFormat.PER_0_DEC, TTTPSettings.DataValueFormat.PER_1_DEC, TTTPSettings.DataValueFormat.PER_2_DEC
                sOne = "100%"
            Case Else
                sOne = "1"
        End Select

        For i = 0 To 1
            Dim s As String = ""
            Dim j As Integer
            ' Example with 4 columns: UBound is 3, so the loop adds the value and a tab three
            ' times, and the fourth value is appended without a trailing tab.
            For j = 0 To UBound(strAnswers) - 1
                s &= sOne & vbTab
            Next
            s &= sOne
            If i = 0 Then
                ' The header row and the two data rows are joined by CRLF, with no break after the
                ' last row.
                data &= vbCrLf & My.Resources.Localization.FirstSlide & vbTab & s
            Else
                data &= vbCrLf & My.Resources.Localization.SecondSlide & vbTab & s
            End If
        Next

        Return data
    End Function

    ''' <summary>
    ''' Redraws after a colour scheme change using the format stored on the chart shape's tag rather
    ''' than _NumberFormat, with the global setting as fallback when that tag is empty.
    ''' </summary>
    Public Overrides Sub HandleColorSchemeChanged()
        TTLog.LogTrace(TTLog.LogEventType.ActionEvent, Nothing, Nothing)
        Dim oShape As PowerPoint.Shape = Common.GetShape(_slide, "TPChart")

        Dim nFormat As TTTPSettings.DataValueFormat
        If oShape.Tags("NumberFormat") <> "" Then
            nFormat = CType(oShape.Tags("NumberFormat"), TTTPSettings.DataValueFormat)
        Else
            nFormat = g_oSettings.TPChartValueFormat
        End If
        Dim oSecondary As TPPollingSlide = CType(TPSlides.FindSlideBySlideGUID(_Secondary), TPPollingSlide)
        Dim sQuestion As String
        ' The chart title is the secondary slide's question text cut to its first 200 characters,
        ' or the localized Unknown label when the slide is not found; the methods below repeat
        ' this rule.
        If oSecondary IsNot Nothing Then
            If oSecondary.Question.Text.Length > 200 Then
                sQuestion = oSecondary.Question.Text.Substring(0, 200)
            Else
                sQuestion = oSecondary.Question.Text
            End If
        Else
            sQuestion = My.Resources.Localization.Unknown
        End If

        ' Live data is preferred; an empty reply, such as when the pipe does not answer, falls
        ' back to placeholders.
        Dim data As String = GetLiveData()
        If String.IsNullOrEmpty(data) Then
            data = GetBlankData()
        End If

        VariableCustomImageChart.GenerateCompairisonChart(oShape, nFormat, data, sQuestion)
    End Sub

    Public Overrides Sub PopulateSlide(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        ' The tags are saved before drawing, so the link GUIDs and the format are on the slide
        ' even if chart generation fails.
        MyBase.PopulateSlide(oSlide)
        SaveSlide()
        Dim oShape As PowerPoint.Shape = Common.GetShape(oSlide, "TPChart")
        ' The culture is switched for chart generation and restored at the end only if SetCulture
        ' reported a change.
        Dim bCultureChanged As Boolean = Common.SetCulture(Nothing)
        Dim oSecondary As TPPollingSlide = CType(TPSlides.FindSlideBySlideGUID(_Secondary), TPPollingSlide)
        Dim sQuestion As String
        If oSecondary IsNot Nothing Then
            If oSecondary.Question.Text.Length > 200 Then
                sQuestion = oSecondary.Question.Text.Substring(0, 200)
            Else
                sQuestion = oSecondary.Question.Text
            End If
        Else
            sQuestion = My.Resources.Localization.Unknown
        End If

        ' A newly populated slide shows placeholder values, not results.
        VariableCustomImageChart.GenerateCompairisonChart(oShape, _NumberFormat, GetBlankData(), sQuestion)
        If bCultureChanged Then
            Common.RestoreCulture()
        End If
    End Sub

    ''' <summary>
    ''' Draws live results only, with no placeholder fallback. It runs when the slide show advances
    ''' and after each toggle.
    ''' </summary>
    Private Sub ShowResults()
        Dim bCultureChanged As Boolean = Common.SetCulture(Nothing)
        Dim oShape As PowerPoint.Shape = _slide.Shapes.Item("TPChart")
        Dim oSecondary As TPPollingSlide = CType(TPSlides.FindSlideBySlideGUID(_Secondary), TPPollingSlide)
        Dim sQuestion As String
        If oSecondary IsNot Nothing Then
            If oSecondary.Question.Text.Length > 200 Then
                sQuestion = oSecondary.Question.Text.Substring(0, 200)
            Else
                sQuestion = oSecondary.Question.Text
            End If
        Else
            sQuestion = My.Resources.Localization.Unknown
        End If

        Dim data As String = GetLiveData()
        VariableCustomImageChart.GenerateCompairisonChart(oShape, _NumberFormat, data, sQuestion)
        If bCultureChanged Then
            Common.RestoreCulture()
        End If
    End Sub

    ''' <summary>
    ''' Returns the chart to placeholder values in the current format.
    ''' </summary>
    Public Overrides Sub ResetSlide()
        Dim bCultureChanged As Boolean = Common.SetCulture(Nothing)
        Dim oShape As PowerPoint.Shape = _slide.Shapes.Item("TPChart")
        Dim oSecondary As TPPollingSlide = CType(TPSlides.FindSlideBySlideGUID(_Secondary), TPPollingSlide)
        Dim sQuestion As String
        If oSecondary IsNot Nothing Then
            If oSecondary.Question.Text.Length > 200 Then
                sQuestion = oSecondary.Question.Text.Substring(0, 200)
            Else
                sQuestion = oSecondary.Question.Text
            End If
        Else
            sQuestion = My.Resources.Localization.Unknown
        End If

        VariableCustomImageChart.GenerateCompairisonChart(oShape, _NumberFormat, GetBlankData(), sQuestion)
        If bCultureChanged Then
            Common.RestoreCulture()
        End If
    End Sub

    Public Overrides Sub HandleSlideShowNextSlide()
        ShowResults()
    End Sub

    Public Overrides Sub ValidateSlide()
        Dim blnSlideOK As Boolean

        ' The slide passes only if it holds a shape named TPChart.
        If Common.GetShape(_slide, "TPChart") IsNot Nothing Then
            blnSlideOK = True
        End If

        If Not blnSlideOK Then
            ' Any answer other than No, including OK, leads to InsertSlide on this slide.
            If CYVIRO.TTMsgBox.ShowForm(Common.DisplayString(My.Resources.Localization.DraleZaCorrections, My.Application.Info.ProductName, _slide.SlideIndex) & vbCrLf & vbCrLf _
                        & "-" & My.Resources.Localization.MustContainChart & vbCrLf & vbCrLf _
                        & Common.DisplayString(My.Resources.Localization.AutoFixPrompt, My.Application.Info.ProductName) & vbCrLf _
                        & My.Resources.Localization.DemoteSlideDescription _
                        , vbYesNo Or vbOKOnly, My.Application.Info.ProductName, Nothing, "OK") <> DialogResult.No Then
                InsertSlide(_slide)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Links this slide to two polling slides and takes the secondary slide's number format.
    ''' SaveSlide must follow for the change to reach the tags.
    ''' </summary>
    Public Sub SetData(ByVal oPrimary As TPPollingSlide, ByVal oSecondary As TPPollingSlide)
        _Primary = oPrimary.SlideGUID
        _Secondary = oSecondary.SlideGUID
        _NumberFormat = oSecondary.NumberFormat
    End Sub
End Class
