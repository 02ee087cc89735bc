' Applies named settings to a polling slide, keeps question text in step with the slide, and
' searches and edits the slide's main animation sequence. Chart and countdown settings are stored
' as tags on shapes and slides or as properties of the question, and most chart settings end with
' RefreshResults. The Find helpers walk _slide.TimeLine.MainSequence in play order and share one
' matching scheme: "IsCAI" matches shapes tagged IsCAI=True, "IsStat" matches names starting with
' TPStat, and any other value must equal the shape name. The Add helpers create an effect, set its
' trigger, and then pass the effect and this slide to the object's PositionAnimationEffect for
' placement.
Imports Turning.DraleZaSolutionsCOMLibrary
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text.RegularExpressions
Imports GdiPlus = System.Drawing
Imports PPT = Microsoft.Office.Interop.PowerPoint
Imports TTUserControls
Imports Lorvonia.TTSessionLibrary


Partial Public MustInherit Class TPPollingSlide
    Implements ITPSlide
    Implements ITPResultSlide

#Region "Settings"

    '''<summary>Apply the given setting to the polling slide</summary>
    Public Overridable Sub ApplySetting(setting As String, value As String) Implements ITPSlide.ApplySetting
        Dim shape As Microsoft.Office.Interop.PowerPoint.Shape
        ' Setting names are lower-cased first, so keys match in any case. A name that no branch
        ' handles changes nothing.
        Select Case LCase(setting)
            Case "tpchartcolors"
                shape = GetShape(_slide, "TPChart")
                Try
                    ' The culture is switched before parsing and restored in Finally, so a parse
                    ' failure that lands in the Catch still leaves the original culture in place.
                    Common.SetCulture(Nothing)

                    ' When the slide has no TPChart shape, nothing is stored and the chart is not
                    ' refreshed.
                    If shape IsNot Nothing Then
                        Dim OriginalChartColorType As TTTPSettings.TPChartColorType = Nothing
                        ' The value holds lines split on CRLF. The first line is the integer of
                        ' the colour type, and for DEFINED the second line is the colour list,
                        ' stored as it stands.
                        Dim newColors() As String = Split(value, vbCrLf, , CompareMethod.Binary)
                        OriginalChartColorType = CType(CInt(newColors(0)), TTTPSettings.TPChartColorType)

                        Select Case OriginalChartColorType
                            Case TTTPSettings.TPChartColorType.POWERPOINT_SCHEME
                                shape.Tags.Add("ColorType", "SCHEME")
                            Case TTTPSettings.TPChartColorType.DEFINED
                                ' The DEFINED case reads newColors(1), so a value with only one
                                ' line throws and is logged by the Catch.
                                shape.Tags.Add("DefinedColors", newColors(1))
                                shape.Tags.Add("ColorType", "DEFINED")
                            Case TTTPSettings.TPChartColorType.CORRECT_INCORRECT
                                shape.Tags.Add("ColorType", "CORRECTINCORRECT")
                        End Select
                        ' The chart is redrawn only after the new tags are stored, so it picks up
                        ' the new colour type.
                        RefreshResults()
                    End If
                Catch ex As Exception
                    TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Exception: " & ex.Message, ex.StackTrace)
                Finally
                    Common.RestoreCulture()
                End Try
            Case "tpchartlabelformat"
                shape = GetShape(_slide, "TPChart")
                Try
                    Common.SetCulture(Nothing)
                    If shape IsNot Nothing Then
                        ' A value that is not an integer ends up in the Catch, where it is
                        ' logged, and no refresh happens.
                        _labelFormat = CType(CType(value, Integer), TTTPSettings.LabelFormat)
                        ' Only TEXT and BULLETS write a tag. Any other enum value still updates
                        ' _labelFormat and still triggers the refresh.
                        Select Case _labelFormat
                            Case TTTPSettings.LabelFormat.TEXT
                                shape.Tags.Add("LabelFormat", "0")
                            Case TTTPSettings.LabelFormat.BULLETS
                                shape.Tags.Add("LabelFormat", "1")
                        End Select

                        RefreshResults()
                    End If
                Catch ex As Exception
                    TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Exception: " & ex.Message, ex.StackTrace)

                Finally
                    Common.RestoreCulture()
                End Try

            Case "tpchartvalueformat"
                shape = GetShape(_slide, "TPChart")
                Try
                    Common.SetCulture(Nothing)
                    If shape IsNot Nothing Then
                        ' The tag codes do not follow the enum order. An absolute count is stored
                        ' as "3", and percentages with 0, 1 or 2 decimals are stored as "0", "1"
                        ' or "2".
                        _numberFormat = CType(CType(value, Integer), TTTPSettings.DataValueFormat)
                        Select Case _numberFormat
                            Case TTTPSettings.DataValueFormat.ABS_COUNT
                                shape.Tags.Add("NumberFormat", "3")
                            Case TTTPSettings.DataValueFormat.PER_0_DEC
                                shape.Tags.Add("NumberFormat", "0")
                            Case TTTPSettings.DataValueFormat.PER_1_DEC
                                shape.Tags.Add("NumberFormat", "1")
                            Case TTTPSettings.DataValueFormat.PER_2_DEC
                                shape.Tags.Add("NumberFormat", "2")
                        End Select
                        RefreshResults()
                    End If
                Catch ex As Exception
                    TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Exception: " & ex.Message, ex.StackTrace)

                Finally
                    Common.RestoreCulture()
                End Try

            Case "autoopenpolling"
                ' CBool sits outside any Try here, so a value that is not a boolean throws to the
                ' caller. The flag is written both to the slide tag and to the question property.
                If Not CBool(value) Then
                    _slide.Tags.Add("AutoOpenPoll", "False")
                    _question.TTProperty("AutoOpenPoll") = "False"

                    ' This looks up the first entry effect of the TPPolling shape. With auto-open
                    ' off, polling waits for a page click.
                    Dim effect = FindEffect("TPPolling", MsoTriState.msoFalse)
                    If effect IsNot Nothing Then
                        effect.Timing.TriggerType = MsoAnimTriggerType.msoAnimTriggerOnPageClick
                    End If
                Else
                    _slide.Tags.Add("AutoOpenPoll", "True")
                    _question.TTProperty("AutoOpenPoll") = "True"

                    Dim effect = FindEffect("TPPolling", MsoTriState.msoFalse)
                    If effect IsNot Nothing Then
                        ' With auto-open on, the polling effect starts together with the effect
                        ' before it instead of waiting for a click.
                        effect.Timing.TriggerType = MsoAnimTriggerType.msoAnimTriggerWithPrevious
                    End If
                End If
            Case "tpdefaultcountdowntime"
                shape = GetShape(_slide, "TPCountdown")
                Dim timers = GetSlideObject(iTPSlideObject.TpSlideObjectType.COUNTDOWN_TIMER)
                ' The time is applied only when the slide has exactly one countdown timer. With
                ' none or several, the whole Sub returns.
                If timers.Count <> 1 Then Exit Sub

                DirectCast(timers(0), TPCountdownTimer).SetTime(_slide, CInt(value))
                Exit Select

            Case "countdownsound"
                shape = GetShape(_slide, "TPCountdown")
                If shape Is Nothing Then Exit Select
                shape.Tags.Add("TPCountdownSound", value)

            Case "promptmessage"
                shape = GetShape(_slide, "TPPrompt")
                If shape Is Nothing Then Exit Select
                ' The prompt shape's entire text is replaced with the value.
                shape.TextFrame.TextRange.Text = value

            Case "tpautoformatchart"
                If Not CBool(value) Then
                    _slide.Tags.Add("AutoFormatChart", "False")
                Else
                    _slide.Tags.Add("AutoFormatChart", "True")
                End If

            Case "tpshowresults"
                ' The value is ignored. This setting only rebuilds the chart animations.
                Call Me.SetChartAnimations(Nothing)

            Case "tpacceptfirstresponseonly"
                ' Question types that take several answers (M2M, MultiResponse, Matching,
                ' PriorityRanking, M2MLegacy) always get False whatever the value. Every other
                ' type takes CBool(value).
                Select Case _question.TPQuestionType
                    Case TTQuestionType.M2M
                        _question.FirstResponseOnly = False
                    Case TTQuestionType.MultiResponse
                        _question.FirstResponseOnly = False
                    Case TTQuestionType.Matching
                        _question.FirstResponseOnly = False
                    Case TTQuestionType.PriorityRanking
                        _question.FirstResponseOnly = False
                    Case TTQuestionType.M2MLegacy
                        _question.FirstResponseOnly = False

                    Case Else
                        _question.FirstResponseOnly = CBool(value)
                End Select

            Case "tpdefaultcorrectpointvalue"
                ' CDbl parses with the current culture, because no SetCulture call wraps this
                ' branch.
                _question.ScoringInfo.Correct = CDbl(value)

            Case "tpdefaultincorrectpointvalue"
                _question.ScoringInfo.Incorrect = CDbl(value)
        End Select
    End Sub

#End Region

#Region "Question Slide"
    Friend Overridable Sub UpdateQuestion()
        ' This syncs in both directions. A read-only question pushes its text into the TPQuestion
        ' shape, and otherwise the shape's text is copied into the question.
        Dim shape = GetShape(_slide, "TPQuestion")
        If shape IsNot Nothing Then
            If _question.IsReadOnly Then
                ' The shape text is written only when it differs, so an unchanged slide is not
                ' edited.
                If shape.TextFrame.TextRange.[Text] <> _question.Text Then
                    shape.TextFrame.TextRange.[Text] = _question.Text
                End If
            Else
                ' Carriage returns and vertical tabs are removed, and tabs become spaces. For
                ' example, the shape text "Pick\ra colour" is stored as "Picka colour".
                Dim text As String = shape.TextFrame.TextRange.[Text].Replace(vbCr, "").Replace(vbCrLf, "").Replace(vbVerticalTab, "").Replace(vbTab, " ")
                _question.Text = text
            End If
        End If
    End Sub

#End Region

#Region "Animations for polling slide"

    '''<summary>Find the animation for the opening of the polling</summary>
    Friend Function FindPollingOpenAfterEffect() As PPT.Effect
        Dim before As PPT.Effect = Nothing
        ' This returns the last effect in the leading run of transparency effects on TPChart or
        ' TWHSIShape_ shapes. The scan stops at the first effect that does not fit, and when the
        ' very first effect does not fit it returns Nothing.
        For Each e As PPT.Effect In _slide.TimeLine.MainSequence

            If e.Shape IsNot Nothing Then
                If e.EffectType = PPT.MsoAnimEffect.msoAnimEffectTransparency Then
                    If e.Shape.Name.StartsWith("TPChart") OrElse e.Shape.Name.StartsWith("TWHSIShape_") Then
                        before = e
                        Continue For
                    End If
                End If
            End If
            Return before
        Next
        Return before
    End Function

    '''<summary>
    ''' Find the a list of leads
    ''' And a different list of lags
    ''' 
    ''' Which comes first
    ''' </summary>
    Friend Function FindFirstEffectOf(ByVal appearList As List(Of String), ByVal disappearList As List(Of String)) As PPT.Effect
        Dim firstEffect As PPT.Effect = Nothing
        ' This returns the first effect in sequence order that matches either list, so it answers
        ' whether an appear or a disappear comes first.
        For Each e As PPT.Effect In _slide.TimeLine.MainSequence

            If e.Shape Is Nothing Then

                Continue For
            End If

            Dim findShapeNames As List(Of String)
            ' Transparency effects are never matched. Entry effects are checked against appearList
            ' and exit effects against disappearList.
            If e.EffectType = PPT.MsoAnimEffect.msoAnimEffectTransparency Then
                findShapeNames = Nothing
            ElseIf e.Exit = Microsoft.Office.Core.MsoTriState.msoFalse Then
                findShapeNames = appearList
            Else
                findShapeNames = disappearList
            End If

            If findShapeNames Is Nothing Then
                Continue For
            End If

            ' Besides the shared keys, "TWHSIShape_" matches by name prefix. Example: with
            ' appearList {"TPChart"} and disappearList {"IsStat"}, an exit effect on TPStat1 that
            ' plays before TPChart's entry is the one returned.
            For Each findShapeName As String In findShapeNames

                If findShapeName = "IsCAI" Then
                    If e.Shape.Tags("IsCAI") = "True" Then
                        firstEffect = e
                    End If
                ElseIf findShapeName = "IsStat" Then
                    If e.Shape.Name.StartsWith("TPStat") Then
                        firstEffect = e
                    End If
                ElseIf findShapeName = "TWHSIShape_" Then
                    If e.Shape.Name.StartsWith("TWHSIShape_") Then
                        firstEffect = e
                    End If
                Else
                    If e.Shape.Name = findShapeName Then
                        firstEffect = e
                    End If
                End If

            Next findShapeName

            ' The scan stops at the first effect whose shape matched any entry in its list.
            If firstEffect IsNot Nothing Then Exit For
        Next

        Return firstEffect
    End Function

    ''' <summary>
    ''' This returns the first effect of the given type whose shape matches findShapeName, or
    ''' Nothing if there is none.
    ''' </summary>
    Friend Function FindSpecificEffect(ByVal findShapeName As String, ByRef effectType As MsoAnimEffect) As PPT.Effect
        Dim before As PPT.Effect = Nothing
        For Each e As PPT.Effect In _slide.TimeLine.MainSequence

            If e.EffectType = effectType AndAlso e.Shape IsNot Nothing Then
                If findShapeName = "IsCAI" Then
                    If e.Shape.Tags("IsCAI") = "True" Then
                        before = e
                    End If
                ElseIf findShapeName = "IsStat" Then
                    If e.Shape.Name.StartsWith("TPStat") Then
                        before = e
                    End If
                Else
                    If e.Shape.Name = findShapeName Then
                        before = e
                    End If
                End If
            End If
            If before IsNot Nothing Then Exit For
        Next

        Return before
    End Function

    '''<summary>Find the next appear or disappear effect with the given name that comes after a given effect.</summary>
    ''' <param name="findShapeName">Name of the shape to find</param>
    ''' <param name="afterEffect">Effect after which we are searching.</param>
    ''' <param name="isExit">Flag indicating whether we are looking for add or delete effects</param>
    Friend Function FindEffectAfterEffect(ByVal findShapeName As String, ByVal afterEffect As PPT.Effect, ByVal isExit As MsoTriState, Optional ByVal last As Boolean = False) As Object
        Dim before As PPT.Effect = Nothing
        Dim pastAfter As Boolean = False

        ' Effects are skipped until one whose Index equals afterEffect's is reached, so
        ' afterEffect must not be Nothing. If afterEffect is not in the main sequence, the result
        ' is Nothing.
        For Each e As PPT.Effect In _slide.TimeLine.MainSequence
            If Not pastAfter Then
                If afterEffect.Index = e.Index Then
                    pastAfter = True
                End If
            Else
                If e.Shape IsNot Nothing Then
                    If findShapeName = "IsCAI" Then
                        If e.Shape.Tags("IsCAI") = "True" AndAlso e.Exit = isExit Then
                            before = e
                        End If
                    ElseIf findShapeName = "IsStat" Then
                        If e.Shape.Name.StartsWith("TPStat") AndAlso e.Exit = isExit Then
                            before = e
                        End If
                    Else
                        If e.Shape.Name = findShapeName AndAlso e.Exit = isExit Then
                            before = e
                        End If
                    End If
                End If
                ' With last=False, the first match after afterEffect is returned. With last=True,
                ' the scan goes on and returns the final match.
                If before IsNot Nothing AndAlso Not last Then Exit For
            End If
        Next

        Return before
    End Function

    Friend Function ClearEffects(ByVal findShapeName As String) As Object
        Dim ret As Object

        Dim i As Integer = 1
        Dim before As PPT.Effect = Nothing
        ' An index loop is used because Delete shifts later effects down. The index advances only
        ' when nothing was deleted, so the next effect moves into the same slot.
        While i <= _slide.TimeLine.MainSequence.Count

            Dim e As PPT.Effect = _slide.TimeLine.MainSequence(i)
            If findShapeName = "IsCAI" Then
                ' Every effect must have a shape here, since e.Shape is read without a check.
                If e.Shape.Tags("IsCAI") = "True" Then
                    before = e
                End If
            ElseIf findShapeName = "IsStat" Then
                If e.Shape.Name.StartsWith("TPStat") Then
                    before = e
                End If
            Else
                If e.Shape.Name = findShapeName Then
                    before = e
                End If
            End If

            If before IsNot Nothing Then
                e.Delete()
                before = Nothing
            Else
                i += 1
            End If
        End While

        Return ret
    End Function

    '''<summary>Find the next effect with the given name</summary>
    ''' <param name="findShapeName">Name of the shape to find</param>
    ''' <param name="isExit">Flag indicating whether we are looking for add or delete effects</param>
    Friend Function FindEffect(ByVal findShapeName As String, ByVal isExit As MsoTriState, Optional ByVal last As Boolean = False) As PPT.Effect
        Dim before As PPT.Effect = Nothing

        ' A match must also have the requested Exit state. The result is the first match, or the
        ' last one when last=True.
        For Each e As PPT.Effect In _slide.TimeLine.MainSequence
            If e.Shape IsNot Nothing Then
                If findShapeName = "IsCAI" Then
                    If e.Shape.Tags("IsCAI") = "True" AndAlso e.Exit = isExit Then
                        before = e
                    End If
                ElseIf findShapeName = "IsStat" Then
                    If e.Shape.Name.StartsWith("TPStat") AndAlso e.Exit = isExit Then
                        before = e
                    End If
                Else
                    If e.Shape.Name = findShapeName AndAlso e.Exit = isExit Then
                        before = e
                    End If
                End If
            End If
            If before IsNot Nothing AndAlso Not last Then Exit For
        Next

        Return before
    End Function

    '''<summary>Find the next effect for the given shape</summary>
    ''' <param name="findShape">Shape to search</param>
    ''' <param name="isExit">Flag indicating whether we are looking for add or delete effects</param>
    Friend Function FindEffectForShape(ByVal findShape As PPT.Shape, ByVal isExit As MsoTriState, Optional ByVal last As Boolean = False) As PPT.Effect
        Dim before As PPT.Effect = Nothing

        ' Effects are matched by object identity of their shape, so the same Shape reference must
        ' be passed.
        For Each e As PPT.Effect In _slide.TimeLine.MainSequence
            If e.Shape IsNot Nothing Then
                If findShape Is e.Shape Then
                    before = e
                End If
            End If
            If before IsNot Nothing AndAlso Not last Then Exit For
        Next

        Return before
    End Function

    Friend Function FindLastEffectWith(ByVal findShapeName As String, ByVal isExit As MsoTriState) As PPT.Effect
        Dim before As PPT.Effect = Nothing
        ' This finds the first matching effect and then extends through the After Previous chain
        ' that follows it. Example: A (match, on click), B (after previous), C (after previous), D
        ' (on click) returns C.
        For Each e As PPT.Effect In _slide.TimeLine.MainSequence
            If before Is Nothing Then
                If e.Shape IsNot Nothing AndAlso e.Shape.Name = findShapeName AndAlso e.Exit = isExit Then
                    before = e
                End If
            Else
                If e.Timing.TriggerType = MsoAnimTriggerType.msoAnimTriggerAfterPrevious Then
                    before = e
                Else
                    Exit For
                End If
            End If
        Next

        Return before
    End Function

    Friend Sub MoveAfter(ByVal newEffect As Microsoft.Office.Interop.PowerPoint.Effect, ByVal beforeEffect As Microsoft.Office.Interop.PowerPoint.Effect)
        ' With no anchor effect, nothing is moved and the effect keeps its current place in the
        ' sequence.
        If beforeEffect IsNot Nothing Then
            newEffect.MoveAfter(beforeEffect)
        End If
    End Sub

    Friend Sub MoveBefore(ByVal newEffect As Microsoft.Office.Interop.PowerPoint.Effect, ByVal afterEffect As Microsoft.Office.Interop.PowerPoint.Effect)
        ' With no anchor effect, the effect is not moved.
        If afterEffect IsNot Nothing Then
            newEffect.MoveBefore(afterEffect)
        End If
    End Sub

    '''<summary>Add an effect on the given shape that makes the shape appear.</summary>
    ''' <param name="shape">The shape to show.</param>
    ''' <param name="requireClick">Indicates whether the animation should start on click or after the previous effect.</param>
    Friend Sub AddAppearAnimation(ByVal slideObject As iTPSlideObject, ByVal shape As PPT.Shape, ByVal requireClick As Boolean)
        Dim mainSequence As PPT.Sequence = _slide.TimeLine.MainSequence
        Dim thisEffect As Microsoft.Office.Interop.PowerPoint.Effect = Nothing

        ' Correct-answer indicators and stats fly in, and the other handled types simply appear.
        ' Types not listed get no effect and are not positioned.
        Select Case slideObject.SlideObjectType
            Case iTPSlideObject.TpSlideObjectType.CORRECT_ANSWER_INDICATOR, iTPSlideObject.TpSlideObjectType.STATS
                thisEffect = mainSequence.AddEffect(shape, MsoAnimEffect.msoAnimEffectFly, MsoAnimateByLevel.msoAnimateLevelNone, MsoAnimTriggerType.msoAnimTriggerOnPageClick)
            Case iTPSlideObject.TpSlideObjectType.PROMPT, iTPSlideObject.TpSlideObjectType.RESPONSE_COUNTER, iTPSlideObject.TpSlideObjectType.PROMPT
                thisEffect = mainSequence.AddEffect(shape, MsoAnimEffect.msoAnimEffectAppear, MsoAnimateByLevel.msoAnimateLevelNone, MsoAnimTriggerType.msoAnimTriggerOnPageClick)
            Case iTPSlideObject.TpSlideObjectType.RESPONSE_GRID
                thisEffect = mainSequence.AddEffect(shape, MsoAnimEffect.msoAnimEffectAppear, MsoAnimateByLevel.msoAnimateLevelNone, MsoAnimTriggerType.msoAnimTriggerOnPageClick)
            Case iTPSlideObject.TpSlideObjectType.HOTSPOT_IMAGE
                thisEffect = mainSequence.AddEffect(shape, MsoAnimEffect.msoAnimEffectAppear, MsoAnimateByLevel.msoAnimateLevelNone, MsoAnimTriggerType.msoAnimTriggerOnPageClick)
            Case iTPSlideObject.TpSlideObjectType.POLLING
                thisEffect = mainSequence.AddEffect(shape, MsoAnimEffect.msoAnimEffectAppear, MsoAnimateByLevel.msoAnimateLevelNone, MsoAnimTriggerType.msoAnimTriggerOnPageClick)
            Case iTPSlideObject.TpSlideObjectType.HOTSPOT_INDICATOR
                ' A hotspot indicator animates its enclosing TWHotSpotResultShape group instead of
                ' the shape itself.
                Dim group As PPT.Shape = GetGroupShape(shape, "TWHotSpotResultShape")
                thisEffect = mainSequence.AddEffect(group, MsoAnimEffect.msoAnimEffectAppear, MsoAnimateByLevel.msoAnimateLevelNone, MsoAnimTriggerType.msoAnimTriggerOnPageClick)
            Case iTPSlideObject.TpSlideObjectType.COUNTDOWN_TIMER
                thisEffect = mainSequence.AddEffect(shape, MsoAnimEffect.msoAnimEffectAppear, MsoAnimateByLevel.msoAnimateLevelNone, MsoAnimTriggerType.msoAnimTriggerOnPageClick)
            Case Else
        End Select

        If thisEffect IsNot Nothing Then
            ' Every effect is created as on-click and switched to After Previous only when no
            ' click is wanted.
            If Not requireClick Then
                thisEffect.Timing.TriggerType = MsoAnimTriggerType.msoAnimTriggerAfterPrevious
            End If

            ' The new effect starts at the end of the sequence. The slide object then moves it
            ' into place through PositionAnimationEffect.
            slideObject.PositionAnimationEffect(Me, thisEffect)
        End If
    End Sub

    '''<summary>Add an effect on the given shape that fades the shape out.</summary>
    ''' <param name="shape">The shape to fade out.</param>
    ''' <param name="requireClick">Indicates whether the animation should start on click or after the previous effect.</param>
    Friend Sub AddTransparencyAnimation(ByVal slideObject As iTPSlideObject, ByVal shape As PPT.Shape, ByVal requireClick As Boolean)
        Dim mainSequence As PPT.Sequence = _slide.TimeLine.MainSequence
        Dim thisEffect As Microsoft.Office.Interop.PowerPoint.Effect = Nothing

        ' Only countdown timers, hotspot images and hotspot indicators are faded. Here the image
        ' uses its result group, while the indicator uses its own shape.
        Select Case slideObject.SlideObjectType
            Case iTPSlideObject.TpSlideObjectType.COUNTDOWN_TIMER
                thisEffect = mainSequence.AddEffect(shape, MsoAnimEffect.msoAnimEffectTransparency, MsoAnimateByLevel.msoAnimateLevelNone, MsoAnimTriggerType.msoAnimTriggerOnPageClick)
            Case iTPSlideObject.TpSlideObjectType.HOTSPOT_IMAGE
                Dim group As PPT.Shape = GetGroupShape(shape, "TWHotSpotResultShape")
                thisEffect = mainSequence.AddEffect(group, MsoAnimEffect.msoAnimEffectTransparency, MsoAnimateByLevel.msoAnimateLevelNone, MsoAnimTriggerType.msoAnimTriggerOnPageClick)
            Case iTPSlideObject.TpSlideObjectType.HOTSPOT_INDICATOR
                thisEffect = mainSequence.AddEffect(shape, MsoAnimEffect.msoAnimEffectTransparency, MsoAnimateByLevel.msoAnimateLevelNone, MsoAnimTriggerType.msoAnimTriggerOnPageClick)
            Case Else
        End Select

        If thisEffect IsNot Nothing Then
            ' Behaviors is indexed from 1. Setting the opacity Set behaviour's To value to "0"
            ' makes the fade end fully transparent.
            For i As Integer = 1 To thisEffect.Behaviors.Count
                If thisEffect.Behaviors.Item(i).Type = MsoAnimType.msoAnimTypeSet Then
                    If thisEffect.Behaviors.Item(i).SetEffect.Property = MsoAnimProperty.msoAnimOpacity Then
                        thisEffect.Behaviors.Item(i).SetEffect.To = "0"
                    End If
                End If
            Next
            If Not requireClick Then
                thisEffect.Timing.TriggerType = MsoAnimTriggerType.msoAnimTriggerAfterPrevious
            End If

            ' Placement is left to the slide object, just as for appear effects.
            slideObject.PositionAnimationEffect(Me, thisEffect)
        End If
    End Sub
#End Region

End Class
