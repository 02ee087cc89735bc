' Implements the "Fastest Responder" leaderboard slide as a subclass of TPLeaderBoardSlide,
' keeping its options in slide tags (NumberToDisplay, CorrectOnly and, through
' SetParticipantDisplay, ParticipantDisplay). PopulateSlide builds a new slide and
' Convert2008Slide rebuilds an older one, and both then write those tags from the global settings.
' ApplySetting can overwrite the tags later. During a show, HandleSlideShowNextSlide reads the
' CorrectOnly and ParticipantDisplay tags into a pipe request and draws the reply into the
' leaderboard table. ValidateSlide checks that the table exists.
Imports Microsoft.Office.Interop
Imports Turning
Imports CYVIRO

Public Class TPFastestResponderSlide
    Inherits TPLeaderBoardSlide

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Fastest Responder"
        End Get
    End Property

    Public Overrides ReadOnly Property SlideType() As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.FastestResponderSlide
        End Get
    End Property

    ''' <summary>
    ''' Setting keys are lowercased before matching, so case does not matter. Only the three
    ''' fastest-responder keys are handled here, and every other key goes to the base class. The
    ''' value text is converted with CInt, CBool or CType, so text that does not convert throws
    ''' instead of being stored.
    ''' </summary>
    Public Overrides Sub ApplySetting(ByVal setting As String, ByVal value As String)
        Select Case LCase(setting)
            Case "tpparticipantcount_fastestresponders"
                _slide.Tags.Add("NumberToDisplay", CInt(value))
            Case "tpparticipantinfo_fastestresponders"
                SetParticipantDisplay(CType(value, TTTPSettings.ParticipantInfo))
            Case "tpdisplaycorrectrespondersonly"
                _slide.Tags.Add("CorrectOnly", CBool(value))
            Case Else
                MyBase.ApplySetting(setting, value)
        End Select
    End Sub

    Public Overrides Sub HandleSlideOpen()
        MyBase.HandleSlideOpen()

    End Sub

    ''' <summary>
    ''' Sends a RequestRespondersToSlide message with the count and the slide's CorrectOnly and
    ''' ParticipantDisplay tags, waits for the reply, and then draws the returned results and
    ''' refreshes the table.
    ''' </summary>
    Public Overrides Sub HandleSlideShowNextSlide()
        Dim oDataMessage As TTNamedPipe.TTMessage
        oDataMessage = g_oPipeClient.CreateMessage(TTNamedPipe.Messages.ClientMessages.RequestRespondersToSlide)

        oDataMessage.Value("Count") = _dataPoints
        oDataMessage.Value("CorrectOnly") = _slide.Tags("CorrectOnly")
        oDataMessage.Value("ParticipantDisplay") = _slide.Tags("ParticipantDisplay")

        ' The reply replaces the request variable, so "Results" is read from the returned message
        ' and not from the request.
        oDataMessage = g_oPipeClient.GetData(oDataMessage, 2000)

        Dim oResults = GetResults(oDataMessage.Value("Results"))

        DisplayResults(oResults)

        RefreshTable()
    End Sub

    ''' <summary>
    ''' Rebuilds a slide in the older layout. Its title shape is renamed to the name the leaderboard
    ''' code looks for, and shapes tagged IsScores are removed so the new table can take their
    ''' place.
    ''' </summary>
    Public Overrides Sub Convert2008Slide(ByRef slide As PowerPoint.Slide)
        _slide = slide
        slide.Tags.Add("Type", ITPSlide.TPSlideType.FastestResponderSlide)
        ' Counts down because deleting a shape shifts the indexes of the shapes after it, and a
        ' forward loop would skip one.
        For counter = slide.Shapes.Count To 1 Step -1
            Dim oShape = slide.Shapes(counter)
            If oShape.Name = "TPBoardTitle" Then
                oShape.Name = "TPLeaderBoardTitle"
            ElseIf oShape.Tags("IsScores") <> "" Then
                oShape.Delete()
            End If
        Next

        AddTable(ITPSlide.TPSlideType.FastestResponderSlide, slide)


        ' Same defaults as PopulateSlide, so converted slides and new slides start with identical
        ' options.
        slide.Tags.Add("CorrectOnly", ControlModule.g_oSettings.DisplayCorrectRespondersOnly)
        SetParticipantDisplay(ControlModule.g_oSettings.ParticipantInfo_FastestResponders)
        slide.Tags.Add("NumberToDisplay", ControlModule.g_oSettings.ParticipantCount_FastestResponders)
    End Sub

    ''' <summary>
    ''' After the base layout is built, shape 1 is taken to be the title and renamed
    ''' TPLeaderBoardTitle. Shape 2 is deleted so the table added next takes its place.
    ''' </summary>
    Public Overrides Sub PopulateSlide(ByRef slide As PowerPoint.Slide)
        MyBase.PopulateSlide(slide)

        'edit the title
        Dim oShape = slide.Shapes(1)
        oShape.TextFrame.TextRange.Text = My.Resources.Localization.FastestResponders
        oShape.Name = "TPLeaderBoardTitle"
        slide.Shapes(2).Delete()

        AddTable(ITPSlide.TPSlideType.FastestResponderSlide, slide)

        slide.Tags.Add("CorrectOnly", ControlModule.g_oSettings.DisplayCorrectRespondersOnly)
        SetParticipantDisplay(ControlModule.g_oSettings.ParticipantInfo_FastestResponders)
        slide.Tags.Add("NumberToDisplay", ControlModule.g_oSettings.ParticipantCount_FastestResponders)
    End Sub

    Public Overrides Sub ResetSlide()
        MyBase.ResetSlide()
    End Sub

    ''' <summary>
    ''' A slide without a shape named TPLeaderBoardTable cannot show results.
    ''' </summary>
    Public Overrides Sub ValidateSlide()
        Dim blnHasTable As Boolean

        If GetShape(_slide, "TPLeaderBoardTable") IsNot Nothing Then
            blnHasTable = True
        End If

        If Not blnHasTable Then
            If TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.DraleZaCorrections, My.Application.Info.ProductName, CStr(_slide.SlideIndex)) & vbCrLf & vbCrLf & _
                        "-" & My.Resources.Localization.MustContainTable & vbCrLf & vbCrLf & _
                        DisplayString(My.Resources.Localization.AutoFixPrompt, My.Application.Info.ProductName) & vbCrLf & My.Resources.Localization.DemoteSlideDescription, _
                        MsgBoxStyle.YesNo, My.Application.Info.ProductName, Nothing, "OK") = Windows.Forms.DialogResult.No Then
                ' Answering No demotes the slide, and any other answer inserts the missing table.
                DemoteSlide()
            Else
                'add table
                AddTable(ITPSlide.TPSlideType.FastestResponderSlide, _slide)
            End If
        End If
    End Sub
End Class
