' Maintains a PowerPoint chart slide that breaks one polling question's answers down by
' demographic groups, taken either from a grouping slide or from a participant list column. The
' nested DemoData holds the grouping name, its group labels and the grouping slide's GUID. It
' serializes them to a small XML string stored in the DemoData tag beside SourceGUID and
' NumberFormat. LoadSlide and SaveSlide move this state to and from the tags, and SetData and
' Convert2008Slide fill it. The TPChart shape is drawn from placeholder rows built by GetBlankData
' or from live data requested over the named pipe by GetLiveData, and ToggleChartValue switches
' between counts and percentages.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports System.Xml
Imports Turning
Imports Turning.TTNamedPipe

Friend Class TPDemographicSlide
    Inherits TPChartSlide

    ''' <summary>
    ''' Set while ToggleChartValue is redrawing, so a nested toggle is ignored.
    ''' </summary>
    Protected _IsTogglingChartValue As Boolean = False
    ''' <summary>
    ''' Chart value format; starts from the global setting and is replaced by the slide's tag, by
    ''' SetData or by ToggleChartValue.
    ''' </summary>
    Protected _NumberFormat As TTTPSettings.DataValueFormat = g_oSettings.TPChartValueFormat

    ''' <summary>
    ''' Grouping definition; it is Nothing until LoadSlide, SetData or Convert2008Slide sets it, and
    ''' SaveSlide, GetLiveData and GetBlankData all read it.
    ''' </summary>
    Private _Demo As DemoData
    ''' <summary>
    ''' GUID of the slide whose question is broken down by group.
    ''' </summary>
    Private _Source As Guid = Guid.Empty
    Private Shared bFirstTime As Boolean = True

    ''' <summary>
    ''' A SlideGUID of Guid.Empty marks a grouping that comes from the participant list rather than
    ''' from a slide.
    ''' </summary>
    Friend Class DemoData
        Private _Name As String = ""
        Public Groups As New List(Of String)
        Public SlideGUID As Guid = System.Guid.Empty

        Public Property Name As String
            Get
                Return _Name
            End Get
            Set(value As String)
                _Name = value
            End Set
        End Property

        Public ReadOnly Property ComboDisplay() As String
            Get
                If SlideGUID = Guid.Empty Then
                    Return Name & " (Participant List)"
                Else
                    Return Name & " (Slide)"
                End If
            End Get
        End Property

        Public Sub New(ByVal sName As String)
            ' Tabs and line breaks become spaces because names and groups end up in chart data
            ' separated by tabs and line breaks. vbCrLf is replaced before vbCr and vbLf, so each
            ' CRLF yields one space, not two.
            Name = sName.Replace(vbTab, " ").Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ")
        End Sub

        Public Sub AddGroup(ByVal sGroup As String)
            Groups.Add(sGroup.Replace(vbTab, " ").Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " "))
        End Sub

        ''' <summary>
        ''' Produces a demodata element with name, slideguid and groups children, with the groups
        ''' joined by [:]. Example: name Age with groups Under 30 and 30+ stores Under 30[:]30+. A
        ''' group that itself contains [:] comes back split in two by Load.
        ''' </summary>
        Public Function Save() As String
            Dim oXML As New XmlDocument
            Dim oParent As XmlNode = oXML.CreateElement("demodata")
            Dim oNode As XmlNode
            oXML.AppendChild(oParent)
            oNode = oXML.CreateElement("name")
            oNode.InnerText = _Name
            oParent.AppendChild(oNode)
            oNode = oXML.CreateElement("slideguid")
            oNode.InnerText = PublicMethods.ShowGUID(SlideGUID)
            oParent.AppendChild(oNode)
            oNode = oXML.CreateElement("groups")
            oNode.InnerText = Join(Groups.ToArray, "[:]")
            oParent.AppendChild(oNode)

            Return oXML.InnerXml
        End Function

        ''' <summary>
        ''' Reads the children of the first node; unknown elements are ignored and missing ones
        ''' leave the current values. Stored values are taken as they are, without the replacement
        ''' done by New and AddGroup. An empty groups element splits into a list holding one empty
        ''' string. LoadXml throws on empty or malformed text.
        ''' </summary>
        Public Sub Load(ByVal sData As String)
            Dim oXML As New XmlDocument

            oXML.LoadXml(sData)

            For Each oNode As XmlNode In oXML.ChildNodes.Item(0).ChildNodes
                Select Case oNode.Name
                    Case "name"
                        _Name = oNode.InnerText
                    Case "slideguid"
                        SlideGUID = New Guid(oNode.InnerText)
                    Case "groups"
                        Groups = New List(Of String)(Split(oNode.InnerText, "[:]"))
                End Select
            Next

            oXML = Nothing
        End Sub
    End Class

    Public Overrides Sub LoadSlide(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        MyBase.LoadSlide(oSlide)
        ' The empty name is overwritten by Load; an empty or malformed DemoData tag makes LoadXml
        ' throw.
        _Demo = New DemoData("")
        _Demo.Load(oSlide.Tags("DemoData"))
        ' A missing or malformed SourceGUID tag throws here, before the format is read.
        _Source = New Guid(oSlide.Tags("SourceGUID"))
        Try
            ' If the tag cannot be converted, for example when it is empty, the global chart
            ' format is used.
            _NumberFormat = CType(oSlide.Tags("NumberFormat"), TTTPSettings.DataValueFormat)
        Catch
            _NumberFormat = g_oSettings.TPChartValueFormat
        End Try
    End Sub

    Public Overrides Sub SaveSlide()
        MyBase.SaveSlide()
        _slide.Tags.Add("SourceGUID", PublicMethods.ShowGUID(_Source))
        _slide.Tags.Add("DemoData", _Demo.Save)
        _slide.Tags.Add("NumberFormat", CStr(_NumberFormat))
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Demographic Chart"
        End Get
    End Property


    Public Overrides ReadOnly Property SlideType() As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.DemographicComparisonSlide
        End Get
    End Property

    Public ReadOnly Property NumberFormat() As TTTPSettings.DataValueFormat
        Get
            Return _NumberFormat
        End Get
    End Property

    Public Overrides Function HasDependants(ids As System.Collections.Generic.SortedList(Of Guid, Guid)) As Object
        ' The source question slide must be in ids, and so must the grouping slide unless the
        ' grouping is a participant list (Guid.Empty).
        Return ids.ContainsKey(_Source) AndAlso (_Demo.SlideGUID = Guid.Empty OrElse ids.ContainsKey(_Demo.SlideGUID))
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
            ' Finally clears the guard even when the redraw throws.
            Try
                ShowResults()
            Finally
                _IsTogglingChartValue = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Identifies the grouping by its header name when it comes from the participant list,
    ''' otherwise by the grouping slide's GUID, and the question by _Source. It returns an empty
    ''' string when GetData, given 2000 as its wait limit, yields no reply.
    ''' </summary>
    Private Function GetLiveData() As String
        Dim oQueryMsg As TTMessage = g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.msgGetDemographicData)
        If _Demo.SlideGUID = Guid.Empty Then
            oQueryMsg.Value("DemoHeader") = _Demo.Name
        Else
            oQueryMsg.Value("DemoSlideGUID") = PublicMethods.ShowGUID(_Demo.SlideGUID)
        End If
        oQueryMsg.Value("QuestionGUID") = PublicMethods.ShowGUID(_Source)
        oQueryMsg.Value("NumberFormat") = CStr(_NumberFormat)

        Dim oDataMsg As TTMessage = g_oPipeClient.GetData(oQueryMsg, 2000)
        If Not oDataMsg Is Nothing Then
            Return oDataMsg.Value("DemographicData")
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Builds placeholder data. A header row of the source question's answer labels is led by a
    ''' tab, followed by one row per group label with the value one in every answer column, and
    ''' every row ends in CRLF.
    ''' </summary>
    Private Function GetBlankData() As String
        Dim strData As String = "", i As Integer
        Dim strGroups() As String, strRow As String

        '1. Get Groups
        strGroups = _Demo.Groups.ToArray

        '2. Get Source Questions and answers
        Dim oSource As TPPollingSlide = Nothing
        Dim oMultichoiceQuestion As TTSessionLibrary.MultiChoiceQuestion = Nothing

        oSource = CType(TPSlides.FindSlideBySlideGUID(_Source), TPPollingSlide)
        If Not oSource Is Nothing Then
            If oSource.SlideType = PPTAddin.ITPSlide.TPSlideType.MultiChoiceSlide _
                OrElse oSource.SlideType = PPTAddin.ITPSlide.TPSlideType.TrueFalse Then
                oMultichoiceQuestion = CType(oSource.Question, TTSessionLibrary.MultiChoiceQuestion)
            End If
        End If

        ' Only multiple-choice or true/false source slides supply answer columns; otherwise no
        ' data is produced.
        If oMultichoiceQuestion Is Nothing Then Return ""

        Dim strAnswers(oMultichoiceQuestion.AnswerCount - 1) As String, oAnswer As TTSessionLibrary.TTAnswer
        ' i starts at 0 here. Tabs and line breaks in answer labels become spaces, so they cannot
        ' break the row and column layout.
        For Each oAnswer In oMultichoiceQuestion.Answers
            strAnswers(i) = oAnswer.Text.Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ")
            i += 1
        Next
        strData = vbTab & Join(strAnswers, vbTab) & vbCrLf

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

        ' Example: answers Yes and No, groups A and B, percentage format gives a header of tab Yes
        ' tab No, then A tab 100% tab 100%, then the same for B. With no groups UBound is -1, and
        ' only the header is returned.
        For i = 0 To UBound(strGroups)
            ' ToArray returned a copy, so removing tabs here leaves _Demo.Groups unchanged.
            strGroups(i) = Replace(strGroups(i), vbTab, "")
            strRow = ""
            Dim j As Integer
            For j = 0 To UBound(strAnswers) - 1
                strRow &= sOne & vbTab
            Next
            strRow &= sOne
            strData &= strGroups(i) & vbTab & strRow & vbCrLf
        Next

        Return strData
    End Function

    ''' <summary>
    ''' Converts from the older tag scheme. DCDemoGUID names the grouping slide, whose question's
    ''' GroupName becomes the grouping name, and DCSlideGUID names the source question slide; both
    ''' are matched against each slide's SlideGUID tag.
    ''' </summary>
    Public Overrides Sub Convert2008Slide(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        _slide = oSlide
        ' A fresh DemoData has no groups and Guid.Empty as its slide GUID, so an unmatched
        ' grouping is treated as a participant list with an empty name.
        _Demo = New DemoData("")
        oSlide.Tags.Add("Type", CStr(CLng(ITPSlide.TPSlideType.DemographicComparisonSlide)))
        If oSlide.Tags("DCDemoGUID") <> "" AndAlso oSlide.Tags("DCSlideGUID") <> "" Then
            Dim oPresentation As Presentation = oSlide.Parent
            Dim i As Integer
            For i = 1 To oPresentation.Slides.Count
                Dim oSlide2 As Slide
                Dim oQuestion As TTSessionLibrary.MultiChoiceQuestion
                If oPresentation.Slides.Item(i).Tags("SlideGUID") = oSlide.Tags("DCDemoGUID") Then
                    oSlide2 = oPresentation.Slides.Item(i)
                    ' The loaded slide is used directly, so it must load as a TPMultichoiceSlide
                    ' whose question is multiple choice.
                    Dim demoSlide As TPMultichoiceSlide = CType(TPSlides.LoadSlide(oSlide2, False), TPMultichoiceSlide)
                    oQuestion = CType(demoSlide.Question, TTSessionLibrary.MultiChoiceQuestion)
                    _Demo.Name = oQuestion.GroupName
                    _Demo.SlideGUID = demoSlide.SlideGUID
                ElseIf oPresentation.Slides.Item(i).Tags("SlideGUID") = oSlide.Tags("DCSlideGUID") Then
                    oSlide2 = oPresentation.Slides.Item(i)
                    Dim sourceSlide As TPMultichoiceSlide = CType(TPSlides.LoadSlide(oSlide2, False), TPMultichoiceSlide)
                    _Source = sourceSlide.SlideGUID
                End If
            Next
        End If
        ' Writes the converted SourceGUID, DemoData and NumberFormat tags.
        SaveSlide()
    End Sub

    ''' <summary>
    ''' Redraws after a colour scheme change. It uses the format from the chart shape's NumberFormat
    ''' tag, or the global setting when that tag is empty, and prefers live data with placeholders
    ''' as fallback.
    ''' </summary>
    Public Overrides Sub HandleColorSchemeChanged()
        TTLog.LogTrace(TTLog.LogEventType.ActionEvent, Nothing, Nothing)
        Dim oAutoshape As PowerPoint.Shape = Common.GetShape(_slide, "TPChart")

        Dim nFormat As TTTPSettings.DataValueFormat
        If oAutoshape.Tags("NumberFormat") <> "" Then
            nFormat = CType(oAutoshape.Tags("NumberFormat"), TTTPSettings.DataValueFormat)
        Else
            nFormat = g_oSettings.TPChartValueFormat
        End If
        Dim oSource As TPPollingSlide = CType(TPSlides.FindSlideBySlideGUID(_Source), TPPollingSlide)
        Dim sQuestion As String
        ' The chart title is the source question text cut to 200 characters, or the localized
        ' Unknown label when the source slide is not found; the methods below repeat this rule.
        If oSource IsNot Nothing Then
            If oSource.Question.Text.Length > 200 Then
                sQuestion = oSource.Question.Text.Substring(0, 200)
            Else
                sQuestion = oSource.Question.Text
            End If
        Else
            sQuestion = My.Resources.Localization.Unknown
        End If
        Dim data As String = GetLiveData()
        If String.IsNullOrEmpty(data) Then
            data = GetBlankData()
        End If
        VariableCustomImageChart.GenerateCompairisonChart(oAutoshape, nFormat, data, sQuestion)

    End Sub

    Public Overrides Sub PopulateSlide(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        MyBase.PopulateSlide(oSlide)
        ' Saved before drawing, so the tags exist even if the warning or the chart fails.
        SaveSlide()
        Dim oShape As PowerPoint.Shape = Common.GetShape(oSlide, "TPChart")
        Dim sCulture As Boolean = Common.SetCulture(Nothing)
        Dim oSource As TPPollingSlide = CType(TPSlides.FindSlideBySlideGUID(_Source), TPPollingSlide)
        Dim sQuestion As String
        If oSource IsNot Nothing Then
            If oSource.Question.Text.Length > 200 Then
                sQuestion = oSource.Question.Text.Substring(0, 200)
            Else
                sQuestion = oSource.Question.Text
            End If
        Else
            sQuestion = My.Resources.Localization.Unknown
        End If

        ' The warning appears on every populate until the user chooses suppression, which is then
        ' saved to the settings and stays in effect.
        If Not g_oSettings.SuppressDemographicWarning Then
            Dim bSuppression As Boolean = False
            CYVIRO.TTMsgBox.ShowFormWithSuppression(bSuppression, My.Resources.Localization.DemographicWarning, vbOKOnly Or vbOKOnly, My.Application.Info.ProductName, Nothing, "OK")
            If bSuppression = True Then
                'The user has chosen to suppress this message this and all future times
                g_oSettings.SuppressDemographicWarning = True
                g_oSettings.SaveSettings()
            End If
        End If
        ' A newly populated slide shows placeholder values, not results.
        VariableCustomImageChart.GenerateCompairisonChart(oShape, _NumberFormat, GetBlankData(), sQuestion)
        If sCulture Then
            Common.RestoreCulture()
        End If
    End Sub

    ''' <summary>
    ''' Runs when the slide show advances and after each toggle. It draws live data only, without a
    ''' placeholder fallback, and calls PPStartNewUndoEntry once the culture is restored.
    ''' </summary>
    Private Sub ShowResults()
        Dim sCulture As Boolean = Common.SetCulture(Nothing)
        Dim oShape As PowerPoint.Shape = _slide.Shapes.Item("TPChart")
        Dim oSource As TPPollingSlide = CType(TPSlides.FindSlideBySlideGUID(_Source), TPPollingSlide)
        Dim sQuestion As String
        If oSource IsNot Nothing Then
            If oSource.Question.Text.Length > 200 Then
                sQuestion = oSource.Question.Text.Substring(0, 200)
            Else
                sQuestion = oSource.Question.Text
            End If
        Else
            sQuestion = My.Resources.Localization.Unknown
        End If

        Dim data As String = GetLiveData()
        VariableCustomImageChart.GenerateCompairisonChart(oShape, NumberFormat, data, sQuestion)
        If sCulture Then
            Common.RestoreCulture()
        End If
        PowerPointConvienceMethods.PPStartNewUndoEntry()
    End Sub

    ''' <summary>
    ''' Returns the chart to placeholder values in the current format.
    ''' </summary>
    Public Overrides Sub ResetSlide()
        Dim sCulture As Boolean = Common.SetCulture(Nothing)
        Dim oShape As PowerPoint.Shape = _slide.Shapes.Item("TPChart")
        Dim oSource As TPPollingSlide = CType(TPSlides.FindSlideBySlideGUID(_Source), TPPollingSlide)
        Dim sQuestion As String
        If oSource IsNot Nothing Then
            If oSource.Question.Text.Length > 200 Then
                sQuestion = oSource.Question.Text.Substring(0, 200)
            Else
                sQuestion = oSource.Question.Text
            End If
        Else
            sQuestion = My.Resources.Localization.Unknown
        End If

        VariableCustomImageChart.GenerateCompairisonChart(oShape, NumberFormat, GetBlankData(), sQuestion)
        If sCulture Then
            Common.RestoreCulture()
        End If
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

    Public Overrides Sub HandleSlideShowNextSlide()
        ShowResults()
    End Sub

    ''' <summary>
    ''' Keeps a reference to oDemo, not a copy, so later changes to that object show here. It takes
    ''' the source slide's number format, and SaveSlide must follow for the tags to change.
    ''' </summary>
    Public Sub SetData(ByVal oDemo As DemoData, ByVal oSource As TPPollingSlide)
        _Demo = oDemo
        _Source = oSource.SlideGUID
        _NumberFormat = oSource.NumberFormat
    End Sub
End Class
