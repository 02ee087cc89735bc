' Adds a button to PowerPoint's "Thumbnails" context command bar and keeps it in a WithEvents
' field, so its Click demotes the slide currently being edited. The button is identified by its
' localized caption. When the field is missing, the code looks the button up again on the bar by
' that caption, and when a delete is asked to remove them all, it clears every matching control.
Imports Microsoft.Office.Core

Module TPRightClick

    Public WithEvents btnDemoteSlide As CommandBarButton

    Public Sub BuildRightClickItems()
        Try
            ' Each call appends another control to the bar. If Add fails, the field is set to
            ' Nothing and the setup below is skipped.
            btnDemoteSlide = CType(Common.PPApp.CommandBars("Thumbnails").Controls.Add(MsoControlType.msoControlButton), CommandBarButton)

        Catch ex As Exception
            btnDemoteSlide = Nothing
        End Try


        If Not btnDemoteSlide Is Nothing Then
            btnDemoteSlide.Caption = My.Resources.Localization.DemoteSlide
            btnDemoteSlide.DescriptionText = My.Resources.Localization.DemoteSlide
            btnDemoteSlide.Tag = My.Resources.Localization.DemoteSlide
            btnDemoteSlide.BeginGroup = True
            btnDemoteSlide.FaceId = 4356
            btnDemoteSlide.Visible = True
        End If
    End Sub

    Public Sub DeleteRightClickItems(Optional ByVal bDeleteAll As Boolean = False)
        Try
            ' With a held reference and bDeleteAll False, only that one button is deleted.
            ' Otherwise every control on the bar whose caption matches is deleted, including ones
            ' the field does not reference.
            If btnDemoteSlide IsNot Nothing AndAlso Not bDeleteAll Then
                btnDemoteSlide.Visible = False
                btnDemoteSlide.Delete()

            Else
                ' Bar controls are 1-based. The loop walks down from Count so that deleting
                ' control i does not shift the indices still to be visited, for example deleting 3
                ' of 3 and then checking 2.
                For i As Integer = Common.PPApp.CommandBars("Thumbnails").Controls.Count To 1 Step -1
                    If Common.PPApp.CommandBars("Thumbnails").Controls.Item(i).Caption = My.Resources.Localization.DemoteSlide Then
                        Common.PPApp.CommandBars("Thumbnails").Controls(i).Visible = False
                        Common.PPApp.CommandBars("Thumbnails").Controls(i).Delete()
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub HidePollingItems()
        Try
            btnDemoteSlide.Visible = False
        Catch ex As Exception
            ' Only this HResult triggers a recovery. Because the loop runs downward, the match
            ' kept is the lowest-indexed one. Assigning it to the WithEvents field also moves the
            ' Click handler onto that control.
            If ex.HResult = -2146827864 Then
                For i As Integer = Common.PPApp.CommandBars("Thumbnails").Controls.Count To 1 Step -1
                    If Common.PPApp.CommandBars("Thumbnails").Controls.Item(i).Caption = My.Resources.Localization.DemoteSlide Then
                        btnDemoteSlide = CType(Common.PPApp.CommandBars("Thumbnails").Controls(i), CommandBarButton)
                    End If
                Next
                btnDemoteSlide.Visible = False
            End If

        End Try
    End Sub

    Public Sub ShowPollingItems()
        Try
            btnDemoteSlide.Visible = True
        Catch ex As Exception
            If ex.HResult = -2146827864 Then
                ' This uses the same caption-based recovery as HidePollingItems, but it shows the
                ' button instead of hiding it.
                For i As Integer = Common.PPApp.CommandBars("Thumbnails").Controls.Count To 1 Step -1
                    If Common.PPApp.CommandBars("Thumbnails").Controls.Item(i).Caption = My.Resources.Localization.DemoteSlide Then
                        btnDemoteSlide = CType(Common.PPApp.CommandBars("Thumbnails").Controls(i), CommandBarButton)
                    End If
                Next
                btnDemoteSlide.Visible = True
            End If
        End Try
    End Sub

    Private Sub btnDemoteSlide_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles btnDemoteSlide.Click
        ' Nothing happens when no slide is being edited or when the slide is neither a polling
        ' slide nor a leaderboard slide. The type flags decide which DirectCast runs.
        If TPSlides.g_oCurrentEditTPSlide IsNot Nothing Then
            If TPSlides.g_oCurrentEditTPSlide.IsPollingSlide Then
                DirectCast(TPSlides.g_oCurrentEditTPSlide, TPPollingSlide).DemoteSlide()
            ElseIf TPSlides.g_oCurrentEditTPSlide.IsLeaderBoardSlide Then
                DirectCast(TPSlides.g_oCurrentEditTPSlide, TPLeaderBoardSlide).DemoteSlide()
            End If
        End If
    End Sub
End Module
