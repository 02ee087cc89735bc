' Draws one results-chart bar at a time and handles the form's mouse, paint, menu and close
' events. DrawBarChart draws either a flat front face or a shaded prism, using TranslatePoint to
' offset the back face by an angle and depth, and returns a rectangle running from the top of the
' panel down to the bar's origin. The panel Paint handlers hand drawing to DrawRect or
' DrawDualCharts. A click on the chart hit-tests oSeriesPaths and stores a 1-based answer number
' in iAnswerCorrect, which ToggleCorIncor later reads, so the click must come before the
' context-menu toggle. bFlip and Common.m_bRightToLeft steer geometry throughout, and the
' value-format menu items write m_Settings and keep exactly one item checked.
Option Explicit On
Option Strict On

Imports System.Drawing.Drawing2D
Imports Lorvonia.TTSessionLibrary
Imports TTChart
Imports Turning.TPControls
Partial Public Class frmResults
    Inherits System.Windows.Forms.Form
    Implements TTPollingController.ITTPollingViewer
    Implements TTPollingController.ITTSessionViewer
    'WARNING! DO NOT PUT COLLECTION LEVELS INTO THIS CONTROL
    'WARNING! POPUPS SHOULD CALL COLLECTION FORMS OUT OF THIS CONTROL
    'WARNING! USE MODERATE CAUTION WHEN OPENING NEW POPUPS.

    'WARNING! DO NOT PUT QUESTION LEVELS INTO THIS CONTROL

#Region " Draw Bar Chart "

    ''' <summary>
    ''' Works in panel pixels: dHeight and dWidth size the front face, oOrigin is the front
    ''' bottom-left (or mirrored right) corner, and dAngle/dDepth give the 3D offset. The return
    ''' value is the bar's column from Y=0 down to oOrigin.Y. Only flat bars and flipped 3D bars are
    ''' drawn; a non-flipped 3D bar draws nothing and returns the default empty Rectangle.
    ''' </summary>
    Public Function DrawBarChart(ByVal dHeight As Double, ByVal dWidth As Double, ByVal oColor As Color, ByVal oOrigin As Point, ByVal dAngle As Double, ByVal dDepth As Double, ByRef e As PaintEventArgs) As Rectangle
        Dim oStart As Point
        Dim oFrontBottomLeft, oFrontBottomRight, oFrontTopRight, oFrontTopLeft As Point
        Dim oDepthBottomRight, oDepthTopRight, oDepthTopLeft As Point
        Dim oBarTopRect As System.Drawing.Rectangle
        Dim oFillPath As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
        Dim oDepthColor As Color
        ' The side/top shade is 70% of each RGB channel, for example R=200 becomes 140. The
        ' three-argument FromArgb gives full alpha, so any transparency in oColor is not carried
        ' over.
        oDepthColor = Color.FromArgb(CInt(oColor.R * 0.7), CInt(oColor.G * 0.7), CInt(oColor.B * 0.7))

        'The starting corner for the Front
        oStart = oOrigin

        'Take the angle into account when checking the start points.
        If (dAngle <> 0.0 Or dDepth <> 0.0) Then oStart = TranslatePoint(oOrigin, CSng(dAngle), dDepth)

        ' A start point equal to the origin means no 3D offset, which always holds when angle and
        ' depth are both zero, so only the front face is drawn; any other start point takes the
        ' depth branch below.
        If oStart.X = oOrigin.X AndAlso oStart.Y = oOrigin.Y Then
            ' Right-to-left layout mirrors every X as pnlChart.Width - x, so the bar's left edge
            ' is Width - (X + width) and its right edge is Width - X.
            If Common.m_bRightToLeft Then
                ' With the form at zero height, only the bottom corner of a flipped bar is set
                ' (from the form's width); the other corners keep their default value.
                If Me.Height <> 0 Then
                    ' bFlip picks the growth direction: Y - height moves up the screen (bottom
                    ' bars), Y + height moves down (top bars).
                    If bFlip Then
                        'BOTTOM Bar that hangs up
                        'Front
                        oFrontBottomLeft = New Point(CInt(pnlChart.Width - (oOrigin.X + dWidth)), oOrigin.Y)
                        ' Example: panel width 500, origin X 100, width 40, height 60, origin Y
                        ' 300 gives a front face spanning X 360..400 and Y 240..300.
                        oFrontTopLeft = New Point(CInt(pnlChart.Width - (oOrigin.X + dWidth)), CInt(oOrigin.Y - dHeight))
                        oFrontTopRight = New Point(pnlChart.Width - oOrigin.X, CInt(oOrigin.Y - dHeight))
                    Else
                        'TOP Bar that hangs down
                        'Front
                        oFrontBottomLeft = New Point(CInt(pnlChart.Width - (oOrigin.X + dWidth)), oOrigin.Y)
                        oFrontTopLeft = New Point(CInt(pnlChart.Width - (oOrigin.X + dWidth)), CInt(oOrigin.Y + dHeight))
                        oFrontTopRight = New Point(pnlChart.Width - oOrigin.X, CInt(oOrigin.Y + dHeight))
                    End If
                ElseIf bFlip Then
                    oFrontBottomLeft = New Point(pnlChart.Width - (oOrigin.X + Me.Width), oOrigin.Y)
                End If
                'Z-Array (draw any outline etc...
                Dim oFrontGradient As Drawing2D.LinearGradientBrush
                ' The rectangle starts at the mirrored top-right corner, and its height is the
                ' vertical distance from the top to the bottom corner. For a non-flipped bar that
                ' distance is negative.
                Dim oFrontGradientRect As RectangleF = New RectangleF(CSng(oFrontTopRight.X), CSng(oFrontTopRight.Y), CSng(oFrontTopRight.X - oFrontTopLeft.X), CSng(oFrontBottomLeft.Y - oFrontTopLeft.Y))
                ' A zero height occurs when the bar's height rounds to zero. Such a bar is only
                ' outlined in its own colour, because GDI+ rejects a gradient brush built on an
                ' empty rectangle.
                If oFrontGradientRect.Height = 0 Then
                    Dim oZArray(4) As PointF
                    oZArray(0) = New Point(pnlChart.Width - oOrigin.X, oOrigin.Y)
                    oZArray(1) = oFrontBottomLeft
                    oZArray(2) = oFrontTopLeft
                    oZArray(3) = oFrontTopRight
                    oZArray(4) = New Point(pnlChart.Width - oOrigin.X, oOrigin.Y)
                    oFillPath.AddLines(oZArray)
                    Dim p As Pen = New Pen(oColor, 2)
                    e.Graphics.DrawPath(p, oFillPath)
                Else
                    ' Both gradient colours are oColor, so the front face is filled solid. The
                    ' fill is painted after the black outline and covers the inner half of the
                    ' 2-pixel pen.
                    oFrontGradient = New Drawing2D.LinearGradientBrush(oFrontGradientRect, oColor, oColor, Drawing2D.LinearGradientMode.Vertical)
                    Dim p As Pen = New Pen(Color.Black, 2)
                    Dim oZArray(4) As PointF
                    oZArray(0) = New Point(pnlChart.Width - oOrigin.X, oOrigin.Y)
                    oZArray(1) = oFrontBottomLeft
                    oZArray(2) = oFrontTopLeft
                    oZArray(3) = oFrontTopRight
                    oZArray(4) = New Point(pnlChart.Width - oOrigin.X, oOrigin.Y)
                    oFillPath.AddLines(oZArray)
                    e.Graphics.DrawPath(p, oFillPath)
                    e.Graphics.FillPath(oFrontGradient, oFillPath)
                End If
                ' X here is Width - origin.X, the mirrored right edge, not the left edge. The
                ' height equals origin.Y, so the rectangle covers everything above the bar's base.
                oBarTopRect = New Rectangle(pnlChart.Width - oOrigin.X, 0, CInt(dWidth), oOrigin.Y)
            Else
                If Me.Height <> 0 Then
                    If bFlip Then
                        'BOTTOM Bar that hangs up
                        'Front
                        oFrontBottomRight = New Point(CInt(oOrigin.X + dWidth), oOrigin.Y)
                        ' Left-to-right corners use raw coordinates. Example: origin (100,300),
                        ' width 40, height 60 flipped gives corners (140,300), (140,240),
                        ' (100,240).
                        oFrontTopRight = New Point(CInt(oOrigin.X + dWidth), CInt(oOrigin.Y - dHeight))
                        oFrontTopLeft = New Point(oOrigin.X, CInt(oOrigin.Y - dHeight))
                    Else
                        'TOP Bar that hangs down
                        'Front
                        oFrontBottomRight = New Point(CInt(oOrigin.X + dWidth), oOrigin.Y)
                        oFrontTopRight = New Point(CInt(oOrigin.X + dWidth), CInt(oOrigin.Y + dHeight))
                        oFrontTopLeft = New Point(oOrigin.X, CInt(oOrigin.Y + dHeight))
                    End If
                ElseIf bFlip Then
                    ' This mirrors the zero-form-height case above: only the bottom corner is set,
                    ' using the form's width.
                    oFrontBottomRight = New Point(oOrigin.X + Me.Width, oOrigin.Y)
                End If
                'Z-Array (draw any outline etc...
                Dim oFrontGradient As Drawing2D.LinearGradientBrush
                ' The width is TopLeft.X - TopRight.X, the negative of the bar width, and the
                ' height is the bottom-to-top distance. Only the height is tested before a brush
                ' is built.
                Dim oFrontGradientRect As RectangleF = New RectangleF(CSng(oFrontTopLeft.X), CSng(oFrontTopLeft.Y), CSng(oFrontTopLeft.X - oFrontTopRight.X), CSng(oFrontBottomRight.Y - oFrontTopRight.Y))
                If oFrontGradientRect.Height = 0 Then
                    Dim oZArray(4) As PointF
                    oZArray(0) = oOrigin
                    oZArray(1) = oFrontBottomRight
                    oZArray(2) = oFrontTopRight
                    oZArray(3) = oFrontTopLeft
                    oZArray(4) = oOrigin
                    oFillPath.AddLines(oZArray)
                    Dim p As Pen = New Pen(oColor, 2)
                    e.Graphics.DrawPath(p, oFillPath)
                Else
                    oFrontGradient = New Drawing2D.LinearGradientBrush(oFrontGradientRect, oColor, oColor, Drawing2D.LinearGradientMode.Vertical)
                    Dim p As Pen = New Pen(Color.Black, 2)
                    Dim oZArray(4) As PointF
                    oZArray(0) = oOrigin
                    oZArray(1) = oFrontBottomRight
                    oZArray(2) = oFrontTopRight
                    oZArray(3) = oFrontTopLeft
                    oZArray(4) = oOrigin
                    oFillPath.AddLines(oZArray)
                    e.Graphics.DrawPath(p, oFillPath)
                    e.Graphics.FillPath(oFrontGradient, oFillPath)
                End If
                ' The left-to-right column starts at origin.X, with the same width and height as
                ' the mirrored case.
                oBarTopRect = New Rectangle(oOrigin.X, 0, CInt(dWidth), oOrigin.Y)
            End If
        Else
            ' The depth shape is drawn only for flipped (upward) bars. The back face is the front
            ' face shifted to oStart, the point TranslatePoint produced from dAngle and dDepth.
            If bFlip Then

                If Common.m_bRightToLeft Then
                    'Front Bar
                    oFrontBottomLeft = New Point(CInt(pnlChart.Width - (oOrigin.X + dWidth)), oOrigin.Y)

                    'Depth Bar
                    oDepthBottomRight = New Point(CInt(pnlChart.Width - (oStart.X + dWidth)), oStart.Y)
                    ' The back face uses the same width and height as the front, offset by oStart.
                    ' In right-to-left layout the offset moves it left, because X is mirrored.
                    oDepthTopRight = New Point(CInt(pnlChart.Width - (oStart.X + dWidth)), CInt(oStart.Y - dHeight))
                    oDepthTopLeft = New Point(pnlChart.Width - oStart.X, CInt(oStart.Y - dHeight))

                    ' In right-to-left layout "TopLeft" holds the mirrored right edge and
                    ' "TopRight" the mirrored left edge, so the outline order below still runs
                    ' around the shape.
                    oFrontTopLeft = New Point(pnlChart.Width - oOrigin.X, CInt(oOrigin.Y - dHeight))
                    oFrontTopRight = New Point(CInt(pnlChart.Width - (oOrigin.X + dWidth)), CInt(oOrigin.Y - dHeight))

                Else
                    'Front Bar
                    oFrontBottomLeft = New Point(CInt(oOrigin.X + dWidth), oOrigin.Y)

                    'Depth Bar
                    oDepthBottomRight = New Point(CInt(oStart.X + dWidth), oStart.Y)
                    oDepthTopRight = New Point(CInt(oStart.X + dWidth), CInt(oStart.Y - dHeight))
                    oDepthTopLeft = New Point(oStart.X, CInt(oStart.Y - dHeight))

                    oFrontTopLeft = New Point(oOrigin.X, CInt(oOrigin.Y - dHeight))
                    oFrontTopRight = New Point(CInt(oOrigin.X + dWidth), CInt(oOrigin.Y - dHeight))
                End If

                'Z-Array (draw any outline etc...
                Dim oDepthGradient As Drawing2D.LinearGradientBrush
                If Common.m_bRightToLeft Then
                    ' The gradient box spans the front face plus the depth offset. Example (left
                    ' to right): width 40, depth offset 9 px across and 5 px up, height 60 gives a
                    ' 49 x 65 box shaded from oColor at the top to the darker tone at the bottom.
                    Dim grdepthRect2 As RectangleF = New RectangleF(CSng(oFrontTopLeft.X), CSng(oDepthTopLeft.Y), CSng(oFrontTopLeft.X - oDepthTopRight.X), CSng(oFrontBottomLeft.Y - oDepthTopRight.Y))
                    oDepthGradient = New Drawing2D.LinearGradientBrush(grdepthRect2, oColor, oDepthColor, Drawing2D.LinearGradientMode.Vertical)
                Else
                    Dim grDepthRect As RectangleF = New RectangleF(CSng(oFrontTopLeft.X), CSng(oDepthTopLeft.Y), CSng(oDepthTopRight.X - oFrontTopLeft.X), CSng(oFrontBottomLeft.Y - oDepthTopRight.Y))
                    oDepthGradient = New Drawing2D.LinearGradientBrush(grDepthRect, oColor, oDepthColor, Drawing2D.LinearGradientMode.Vertical)
                End If
                Dim p As Pen = New Pen(Color.Black, 2)
                If Common.m_bRightToLeft Then
                    ' The seven points trace the prism's outer silhouette: front base, back base,
                    ' back top, front top and back to the origin. One fill therefore colours the
                    ' front, top and side together.
                    Dim oZArray(6) As PointF
                    oZArray(0) = New Point(pnlChart.Width - oOrigin.X, oOrigin.Y)
                    oZArray(1) = oFrontBottomLeft
                    oZArray(2) = oDepthBottomRight
                    oZArray(3) = oDepthTopRight
                    oZArray(4) = oDepthTopLeft
                    oZArray(5) = oFrontTopLeft
                    oZArray(6) = New Point(pnlChart.Width - oOrigin.X, oOrigin.Y)
                    oFillPath.AddLines(oZArray)
                Else
                    Dim oZArray(6) As PointF
                    oZArray(0) = oOrigin
                    oZArray(1) = oFrontBottomLeft
                    oZArray(2) = oDepthBottomRight
                    oZArray(3) = oDepthTopRight
                    oZArray(4) = oDepthTopLeft
                    oZArray(5) = oFrontTopLeft
                    oZArray(6) = oOrigin
                    oFillPath.AddLines(oZArray)
                End If
                ' Fill comes before the outline here so the black edge stays fully visible on top
                ' of the gradient.
                e.Graphics.FillPath(oDepthGradient, oFillPath)
                e.Graphics.DrawPath(p, oFillPath)

                'DO THE FRONT - include the path to complete connection...
                oFillPath.Reset()
                ' Reset drops the silhouette so only the inner edges are added: the front top
                ' edge, the front vertical edge and the diagonal to the back top corner.
                ' Consecutive AddLine calls join into one open figure.
                oFillPath.AddLine(oFrontTopLeft, oFrontTopRight)
                oFillPath.AddLine(oFrontBottomLeft, oFrontTopRight)
                oFillPath.AddLine(oFrontTopRight, oDepthTopRight)
                e.Graphics.DrawPath(p, oFillPath)

                If Common.m_bRightToLeft Then
                    ' The column width includes the horizontal depth offset, for example 40 + 9 =
                    ' 49, so the returned area covers the side face too.
                    oBarTopRect = New Rectangle(pnlChart.Width - oOrigin.X, 0, CInt(dWidth + (oStart.X - oOrigin.X)), oOrigin.Y)
                Else
                    oBarTopRect = New Rectangle(oOrigin.X, 0, CInt(dWidth + (oStart.X - oOrigin.X)), oOrigin.Y)
                End If
            End If
        End If
        Return oBarTopRect
    End Function

    ''' <summary>
    ''' Returns oPoint moved by dLength along dAngle degrees. dSideC is always sin(90°) = 1 because
    ''' the two angles sum to 90, so X moves by dLength·cos(angle) and Y by dLength·sin(angle).
    ''' Example: angle 30, length 10 gives about 8.66 and 5, rounded by CInt to 9 and 5.
    ''' </summary>
    Private Function TranslatePoint(ByVal oPoint As Point, ByVal dAngle As Single, ByVal dLength As Double) As Point
        Dim oSpace As Point
        Dim dAngleC As Single
        Dim dSideC As Double
        Dim dTranslatorX As Double
        Dim dTranslatorY As Double

        '1. Use Quotient rule to find the ratio of the two other sides
        dAngleC = 90 - dAngle

        'Quotient rule Denominator
        dSideC = Math.Sin(Math.PI - DegreesToRadians(dAngle) - DegreesToRadians(dAngleC))

        'Quotient rule Numerators.
        dTranslatorX = Math.Sin(DegreesToRadians(dAngleC))
        dTranslatorY = Math.Sin(DegreesToRadians(dAngle))

        'Two Quotient rules to get the translators.
        dTranslatorX = dTranslatorX / dSideC * dLength
        dTranslatorY = dTranslatorY / dSideC * dLength

        'Final Calculation for the point to move the origin by. Flip is true then go up (-), if not then go down(+), this function
        'just calculates the answer not the direction to move it and does not deal with direction.
        If bFlip Then
            ' bFlip makes the offset go up the screen, matching the upward bars that DrawBarChart
            ' draws in its depth branch.
            oSpace = New Point(CInt(oPoint.X + dTranslatorX), CInt(oPoint.Y - dTranslatorY))
        Else
            oSpace = New Point(CInt(oPoint.X + dTranslatorX), CInt(oPoint.Y + dTranslatorY))
        End If
        Return oSpace
    End Function

    ''' <summary>
    ''' The return value is the X of the translated point measured from oZeroPoint. A zero angle
    ''' short-circuits to 0 without calling TranslatePoint.
    ''' </summary>
    Private Function xTranslationForAngle(ByVal dAngle As Double, ByVal dLength As Double) As Double
        If dAngle <> 0.0 Then
            Return TranslatePoint(oZeroPoint, CSng(dAngle), dLength).X
        End If
        Return 0.0
    End Function

    ''' <summary>
    ''' This is the Y counterpart of xTranslationForAngle. Its sign follows bFlip through
    ''' TranslatePoint.
    ''' </summary>
    Private Function yTranslationForAngle(ByVal dAngle As Double, ByVal dLength As Double) As Double
        If dAngle <> 0.0 Then
            Return TranslatePoint(oZeroPoint, CSng(dAngle), dLength).Y
        End If
        Return 0.0
    End Function

    ''' <summary>
    ''' The result is Single, so callers get reduced precision; for example, 30° gives about 0.5236.
    ''' </summary>
    Private Function DegreesToRadians(ByVal siDegree As Single) As Single
        Return CSng(Math.PI / 180 * siDegree)
    End Function

#End Region

    Private Sub frmResults_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    ''' <summary>
    ''' While the main form exists and is visible, closing only hides this chart. It clears the
    ''' Charts button's selection and KeepChartOpen, and cancels the close so the form instance
    ''' survives to be shown again. Otherwise the close proceeds normally.
    ''' </summary>
    Private Sub frmResults_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not IsNothing(AnyWhereControllerModule.AnywhereObject) AndAlso AnyWhereControllerModule.AnywhereObject.MainForm.Visible Then
            AnyWhereControllerModule.AnywhereObject.MainForm.btnCharts.Selected = False
            KeepChartOpen = False
            Me.Visible = False
            e.Cancel = True
        End If
    End Sub

    Private Sub frmResults_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Double buffering with user painting avoids flicker when the chart panels are redrawn
        ' through Refresh.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        SetFormDimensions()

        DrawText()

        'this is to work with the move action code
        If Not m_oQuestion Is Nothing AndAlso m_oQuestion.TPQuestionType = TTQuestionType.ShortAnswer Then
            UpdateText()
        End If
        ' The default position puts the form's bottom-right corner at the bottom-right of the
        ' primary screen's working area. For example, width 1920 and form width 400 gives X 1520.
        ' It is assigned before LoadFormLocation is called.
        Dim xStart As Integer = Screen.PrimaryScreen.WorkingArea.Width - Me.Width
        Dim yStart As Integer = Screen.PrimaryScreen.WorkingArea.Height - Me.Height
        Me.Location = New Point(xStart, yStart)
        m_Settings.LoadFormLocation(Me)
        m_bCaptureChartSize = True


        ' The chart menu strip is shown or hidden according to the stored DisplayChartMenu
        ' setting, after sizing and placement are done.
        ToggleMenu(m_Settings.DisplayChartMenu)
    End Sub

    Private Sub frmResults_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
    End Sub

    ''' <summary>
    ''' Refresh repaints immediately instead of waiting, so the chart is redrawn to the new size
    ''' during the drag.
    ''' </summary>
    Private Sub frmResults_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub

    Private Sub frmResults_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
    End Sub


    ''' <summary>
    ''' Hit-tests a click against the series rectangles. In edit mode a left or right click toggles
    ''' the answer directly. In live mode a right click opens the mark-correct menu. Dual (linked)
    ''' charts and the session editor ignore clicks.
    ''' </summary>
    Private Sub pnlChart_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlChart.MouseDown
        Dim i As Integer
        Dim flag As Boolean = False

        If m_oLinkedQuestion IsNot Nothing Then Exit Sub
        If m_IsSessionEditor Then Exit Sub
        If m_bEditMode Then
            'THIS IS EDIT MODE
            If e.Button <> Windows.Forms.MouseButtons.Right AndAlso e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
            ' Exit For leaves i at the hit series. Without it, i would end at oSeriesPaths.Count
            ' and iAnswerCorrect would point past the last answer.
            For i = 0 To oSeriesPaths.Count - 1

                ' In right-to-left layout the stored Left is treated as the rectangle's right
                ' edge, so a hit spans Left - Width to Left. For example, Left 400 and Width 40
                ' accept X 360..400.
                If Not Common.m_bRightToLeft Then
                    If oSeriesPaths(i).Contains(e.X, e.Y) Then
                        flag = True
                        Exit For
                    End If
                ElseIf e.X <= oSeriesPaths(i).Left And e.X >= oSeriesPaths(i).Left - oSeriesPaths(i).Width And (e.Y >= oSeriesPaths(i).Top And e.Y <= oSeriesPaths(i).Bottom) Then
                    flag = True
                    Exit For
                End If
            Next

            If flag Then
                ' iAnswerCorrect is 1-based. ToggleCorIncor subtracts 1 to index the answers.
                iAnswerCorrect = i + 1
                ToggleCorIncor()
            End If
        Else
            'THIS IS LIVE MODE 
            If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub
            ' Read-only questions get no marking menu in live mode.
            If (AnyWhereControllerModule.AnywhereObject IsNot Nothing) AndAlso (AnyWhereControllerModule.AnywhereObject.IsCurrentQuestionReadOnly) Then Exit Sub

            ' Priority ranking and group assignment questions offer no
            ' correct/incorrect marking.
            If m_oQuestion.TPQuestionType = TTQuestionType.PriorityRanking OrElse m_oQuestion.Base.GroupAssignment Then Exit Sub

            ' This is the same first-hit search as in edit mode, with the same mirrored test for
            ' right-to-left layout.
            For i = 0 To oSeriesPaths.Count - 1

                If Not Common.m_bRightToLeft Then
                    If oSeriesPaths(i).Contains(e.X, e.Y) Then
                        flag = True
                        Exit For
                    End If
                ElseIf e.X <= oSeriesPaths(i).Left And e.X >= oSeriesPaths(i).Left - oSeriesPaths(i).Width And (e.Y >= oSeriesPaths(i).Top And e.Y <= oSeriesPaths(i).Bottom) Then
                    flag = True
                    Exit For
                End If
            Next

            If flag Then
                iAnswerCorrect = i + 1
                If m_oQuestion IsNot Nothing Then
                    If TTQuestionExtensions.Answers(m_oQuestion, i).IsCorrect Then
                        ' The first menu item's label offers the opposite of the answer's current
                        ' state, numbered 1-based, for example "answer 3" for i = 2. The
                        ' SetAsCorrect item then runs ToggleCorIncor on that same iAnswerCorrect.
                        cmsRightClick.Items(0).Text = Common.DisplayString(My.Resources.Localization.MarkIncorrect, CStr(i + 1))
                    Else
                        cmsRightClick.Items(0).Text = Common.DisplayString(My.Resources.Localization.MarkCorrect, CStr(i + 1))
                    End If
                Else
                    cmsRightClick.Items(0).Text = Common.DisplayString(My.Resources.Localization.MarkCorrect, CStr(i + 1))
                End If
                If Not Common.m_bRightToLeft Then
                    ' The menu opens at the click point; in right-to-left layout the X is mirrored
                    ' across the form's width.
                    cmsRightClick.Show(Me, New Point(e.X, e.Y))
                Else
                    cmsRightClick.Show(Me, New Point(Me.Width - e.X, e.Y))
                End If
            End If
        End If
    End Sub


    Private Sub pnlChart_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlChart.Paint
        If m_oQuestion IsNot Nothing Then
            ' Short answer questions and a missing question clear it and draw nothing.
            If m_oQuestion.TPQuestionType = TTQuestionType.ShortAnswer Then
                Me.pnlChart.BackgroundImage = Nothing
                Exit Sub
            End If
        Else
            Me.pnlChart.BackgroundImage = Nothing
            Exit Sub
        End If

        ' The background image is cleared on every paint so only the freshly drawn chart shows. A
        ' linked question switches to the side-by-side dual chart.
        Me.pnlChart.BackgroundImage = Nothing
        If m_oLinkedQuestion Is Nothing Then
            DrawRect(e, Nothing)
        Else
            DrawDualCharts(e)
        End If
    End Sub

    ''' <summary>
    ''' This panel is passed to DrawRect as the drawing target, unlike the main panel, which passes
    ''' Nothing.
    ''' </summary>
    Private Sub pnlFIBChart_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlFIBNumericChart.Paint
        If m_oQuestion Is Nothing Then Return
        ' This panel paints only for short answer and numeric questions.
        If m_oQuestion.TPQuestionType <> TTQuestionType.ShortAnswer AndAlso m_oQuestion.TPQuestionType <> TTQuestionType.Numeric Then Return
        DrawRect(e, pnlFIBNumericChart)
    End Sub

    ''' <summary>
    ''' The demographics panel draws for any question type once a question is loaded.
    ''' </summary>
    Private Sub pnlDemographicsChart_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlDemographicsChart.Paint
        If m_oQuestion Is Nothing Then Return
        DrawRect(e, pnlDemographicsChart)
    End Sub

    ''' <summary>
    ''' The drop-down anchors under the button. In right-to-left layout the X is mirrored, Width - X
    ''' - button width (for example 500 - 20 - 30 = 450), and the menu opens toward the left.
    ''' </summary>
    Private Sub btnToggle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToggle.Click
        If Common.m_bRightToLeft Then
            cmsToggle.Show(pnlMenu, New Point(pnlChart.Width - btnToggle.Location.X - btnToggle.Width, btnToggle.Location.Y + btnToggle.Height), ToolStripDropDownDirection.BelowLeft)
        Else
            cmsToggle.Show(pnlMenu, New Point(btnToggle.Location.X, btnToggle.Location.Y + btnToggle.Height), ToolStripDropDownDirection.BelowRight)
        End If
    End Sub
    Private Sub btnChangeDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeDisplay.Click
        If Common.m_bRightToLeft Then
            cmsChangeDisplay.Show(pnlMenu, New Point(pnlChart.Width - btnChangeDisplay.Location.X - btnChangeDisplay.Width, btnChangeDisplay.Location.Y + btnChangeDisplay.Height), ToolStripDropDownDirection.BelowLeft)
        Else
            cmsChangeDisplay.Show(pnlMenu, New Point(btnChangeDisplay.Location.X, btnChangeDisplay.Location.Y + btnChangeDisplay.Height), ToolStripDropDownDirection.BelowRight)
        End If
    End Sub

    Private Sub btnEditMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditMode.Click
        ToggleEditMode()
    End Sub

    ''' <summary>
    ''' Flips between edit and live mode. Entering edit mode disables the result-type and display
    ''' menus and sets m_CanToggleResultType to False, which blocks TogglePercentCount. Leaving edit
    ''' mode restores them and hides the word-count button.
    ''' </summary>
    Public Overloads Sub ToggleEditMode()
        If m_bEditMode Then
            btnShowWordCount.Visible = False
            btnToggle.Enabled = True
            m_CanToggleResultType = True
            btnChangeDisplay.Enabled = True
            btnEditMode.Selected = False
            m_bEditMode = False

        Else
            btnToggle.Enabled = False
            m_CanToggleResultType = False
            btnChangeDisplay.Enabled = False
            btnEditMode.Selected = True
            m_bEditMode = True
        End If
        ' The chart data is rebuilt for the current question so the new mode's drawing and click
        ' handling take effect.
        If (m_oQuestion IsNot Nothing) Then
            UpdateData(m_oQuestion, Nothing, True)
        End If
    End Sub

    Private Sub SetAsCorrectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetAsCorrectToolStripMenuItem.Click
        ToggleCorIncor()
    End Sub

    ''' <summary>
    ''' Relies on iAnswerCorrect set by a prior chart click. The guard skips the toggle when no
    ''' question is loaded or the answer at that index is Nothing. Any value type other than Correct
    ''' becomes Correct.
    ''' </summary>
    Private Sub ToggleCorIncor()
        Dim j As Integer
        If m_oQuestion IsNot Nothing AndAlso TTQuestionExtensions.Answers(m_oQuestion, iAnswerCorrect - 1) IsNot Nothing Then
            ' Toggles between Correct and Incorrect.
            If TTQuestionExtensions.Answers(m_oQuestion, iAnswerCorrect - 1).ValueType = Lorvonia.TTSessionLibrary.TTValueType.Correct Then
                TTQuestionExtensions.Answers(m_oQuestion, iAnswerCorrect - 1).ValueType = Lorvonia.TTSessionLibrary.TTValueType.Incorrect
            Else
                TTQuestionExtensions.Answers(m_oQuestion, iAnswerCorrect - 1).ValueType = Lorvonia.TTSessionLibrary.TTValueType.Correct
            End If
            ' After the toggle, every answer marked Incorrect is set to Incorrect (-1) again,
            ' which leaves it as it was. The question is then rescored and the chart repainted
            ' with the new scores.
            For j = 0 To TTQuestionExtensions.AnswerCount(m_oQuestion.Base) - 1
                If TTQuestionExtensions.Answers(m_oQuestion, j).ValueType = Lorvonia.TTSessionLibrary.TTValueType.Incorrect Then
                    TTQuestionExtensions.Answers(m_oQuestion, j).ValueType = Lorvonia.TTSessionLibrary.TTValueType.Incorrect
                End If
            Next
            ' Rescoring recomputes results from the changed value types before the repaint shows
            ' them.
            m_oQuestion.Score()
            Me.Refresh()
        End If
    End Sub


    Private Sub PercentageNoDecimalPlacesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PercentageNoDecimalPlacesToolStripMenuItem.Click
        CheckPercentageNoDecimalPlacesToolStripMenuItem()
    End Sub

    ''' <summary>
    ''' Each Check routine stores the format in m_Settings, checks only its own item so the four
    ''' formats stay mutually exclusive, and repaints with the new labels.
    ''' </summary>
    Private Sub CheckPercentageNoDecimalPlacesToolStripMenuItem()
        m_Settings.AWChartValueFormat = ITTChartSettings.DataValueFormat.Percentage0
        PercentageNoDecimalPlacesToolStripMenuItem.Checked = True
        PercentageOneDecimalPlaceToolStripMenuItem.Checked = False
        PercentageTwoDecimalPlacesToolStripMenuItem.Checked = False
        AbsoluteCountToolStripMenuItem.Checked = False
        Me.Refresh()
    End Sub

    Private Sub PercentageOneDecimalPlaceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PercentageOneDecimalPlaceToolStripMenuItem.Click
        CheckPercentageOneDecimalPlaceToolStripMenuItem()
    End Sub

    Private Sub CheckPercentageOneDecimalPlaceToolStripMenuItem()
        m_Settings.AWChartValueFormat = ITTChartSettings.DataValueFormat.Percentage1
        PercentageNoDecimalPlacesToolStripMenuItem.Checked = False
        PercentageOneDecimalPlaceToolStripMenuItem.Checked = True
        PercentageTwoDecimalPlacesToolStripMenuItem.Checked = False
        AbsoluteCountToolStripMenuItem.Checked = False
        Me.Refresh()
    End Sub

    Private Sub PercentageTwoDecimalPlacesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PercentageTwoDecimalPlacesToolStripMenuItem.Click
        CheckPercentageTwoDecimalPlacesToolStripMenuItem()
    End Sub

    Private Sub CheckPercentageTwoDecimalPlacesToolStripMenuItem()
        m_Settings.AWChartValueFormat = ITTChartSettings.DataValueFormat.Percentage2
        PercentageNoDecimalPlacesToolStripMenuItem.Checked = False
        PercentageOneDecimalPlaceToolStripMenuItem.Checked = False
        PercentageTwoDecimalPlacesToolStripMenuItem.Checked = True
        AbsoluteCountToolStripMenuItem.Checked = False
        Me.Refresh()
    End Sub

    Private Sub AbsoluteCountToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AbsoluteCountToolStripMenuItem.Click
        CheckAbsoluteCountToolStripMenuItem()
    End Sub

    Private Sub CheckAbsoluteCountToolStripMenuItem()
        m_Settings.AWChartValueFormat = ITTChartSettings.DataValueFormat.AbsoluteCount
        PercentageNoDecimalPlacesToolStripMenuItem.Checked = False
        PercentageOneDecimalPlaceToolStripMenuItem.Checked = False
        PercentageTwoDecimalPlacesToolStripMenuItem.Checked = False
        AbsoluteCountToolStripMenuItem.Checked = True
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Cycles absolute count → 0 → 1 → 2 decimal places → absolute count, and does nothing in edit
    ''' mode.
    ''' </summary>
    Public Sub TogglePercentCount()
        If Not m_CanToggleResultType Then Return
        If AbsoluteCountToolStripMenuItem.Checked Then
            CheckPercentageNoDecimalPlacesToolStripMenuItem()
        ElseIf PercentageNoDecimalPlacesToolStripMenuItem.Checked Then
            CheckPercentageOneDecimalPlaceToolStripMenuItem()
        ElseIf PercentageOneDecimalPlaceToolStripMenuItem.Checked Then
            CheckPercentageTwoDecimalPlacesToolStripMenuItem()
        Else
            ' This Else also catches the case where no item is checked, so the cycle restarts at
            ' absolute count.
            CheckAbsoluteCountToolStripMenuItem()
        End If
    End Sub

End Class
