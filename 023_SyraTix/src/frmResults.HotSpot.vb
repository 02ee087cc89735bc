' Renders a hot-spot question's results onto a panel as its background picture. DrawHotSpot
' gathers every response point and passes them to a chart generator in correct, incorrect and
' other lists. While AnywhereObject reports polling, correct areas are left out and all points go
' to the other list, so none are drawn as correct or incorrect. The generated overlay is sized to
' the question's image and merged onto it.
Imports System.Drawing
Imports System.Windows.Forms
Imports Turning.TTReporting
Imports Lorvonia.TTSessionLibrary
Imports TTSessionLibrary
Imports TTUserControls
Imports TTResponseGrids
Imports Turning.TTSessions
Imports Turning.TTUtils
Imports System.Collections.Generic

Partial Public Class frmResults
    Inherits System.Windows.Forms.Form
    Implements TTPollingController.ITTPollingViewer
    Implements TTPollingController.ITTSessionViewer

    ''' <summary>
    ''' owner gets the merged picture as its BackgroundImage; if the question has no image, the
    ''' panel is left unchanged.
    ''' </summary>
    Public Sub DrawHotSpot(ByVal owner As Panel)

        ' DirectCast throws if the current question's base is not a HotSpotQuestion, so this must
        ' only be called for hot-spot questions.
        Dim hotSpot = DirectCast(m_oQuestion.Base, HotSpotQuestion)
        Dim results = hotSpot.GetResults
        Dim hotSpotGen As New TTChartEngine.TTChartGenerator
        hotSpotGen.UsingScale = False
        hotSpotGen.correctAreas = New List(Of RectangleF)
        'Sort each response into the appropriate area
        If AnywhereObject Is Nothing OrElse AnywhereObject.IsPolling = False Then
            For Each area In hotSpot.Areas
                For Each shape In area.Shapes
                    ' Only rectangle shapes become correct areas; any other shape type is skipped
                    ' and not outlined.
                    If TypeOf shape Is HotSpotRectangle Then
                        Dim r = DirectCast(shape, HotSpotRectangle)
                        hotSpotGen.correctAreas.Add(r.rectangle)
                    End If
                Next
            Next
        End If

        Dim allPoints As New List(Of PointF)
        For Each result In results.Results
            For Each response In result.PointResponses
                allPoints.Add(response.InnerPoint)
            Next
        Next
        hotSpotGen.correctPoints = New List(Of PointF)
        hotSpotGen.incorrectPoints = New List(Of PointF)
        hotSpotGen.otherPoints = New List(Of PointF)
        ' This test is the exact opposite of the one guarding the area loop, so correct areas and
        ' correct/incorrect sorting always appear together or not at all.
        If AnywhereObject IsNot Nothing AndAlso AnywhereObject.IsPolling Then
            For Each res In results.Results
                For Each pointResponse In res.PointResponses
                    hotSpotGen.otherPoints.Add(pointResponse.InnerPoint)
                Next
            Next
        Else
            For Each result In results.Results
                'If it is an incorrect answer, They are put into the incorrect columns
                If result.ValueType = TTValueType.Correct Then
                    For Each p In result.PointResponses
                        hotSpotGen.correctPoints.Add(p.InnerPoint)
                    Next
                ElseIf result.ValueType = TTValueType.Incorrect Then
                    For Each p In result.PointResponses
                        hotSpotGen.incorrectPoints.Add(p.InnerPoint)
                    Next
                Else
                    For Each p In result.PointResponses
                        ' If it is not sort properly, the results throw into a list item that will be drawn mid-order
                        hotSpotGen.otherPoints.Add(p.InnerPoint)

                    Next
                End If
            Next
        End If


        Dim hotSpotImage = hotSpot.LoadHotSpotImage
        ' A question without a picture has nothing to draw the points on.
        If hotSpotImage Is Nothing Then Return
        ' Sizing the overlay to the picture's own width and height keeps point coordinates aligned
        ' when the two images are merged.
        Dim resultImage = hotSpotGen.GenerateImage(Nothing, New Size(hotSpotImage.Width, hotSpotImage.Height),
                                                   TTChartEngine.TTChartGenerator.TTChartEngineType.TTChartHotSpot)
        ' Zoom keeps the merged image's aspect ratio as the panel resizes, so the points stay over
        ' their spots.
        owner.BackgroundImageLayout = ImageLayout.Zoom
        owner.BackgroundImage = hotSpotGen.MergeImages(hotSpotImage, resultImage)

    End Sub


End Class
