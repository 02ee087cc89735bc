' Slides a newly added child control into the page from the right, or from the left when Removal
' was set, over a screenshot of the page. TakePicture must run first to store that screenshot as
' BackgroundImage; without one, an added control is docked at once. OnControlAdded renders the
' control to a bitmap and starts a 10 ms timer. Its ticks paint the bitmap at a shrinking offset
' for 250 ms, then FinalizePosition docks the real control and clears the slide state.
Imports TurningControls.Common
Imports System.Drawing.Imaging
Public Class TTDoubleBufferedTabPage
    Inherits TabPage
    Private WithEvents _Timer As New Timer
    Private _Transition As Control
    Private _TransitionImage As Bitmap
    Private _TransitionPosition As Integer
    ''' <summary>
    ''' FinalizePosition resets this after every slide, so Removal must be set again before each
    ''' control that should enter from the left.
    ''' </summary>
    Private _Removal As Boolean = False
    Private _TransitionEndTime As DateTime = Now
    Private Const TransitionTime As Double = 250

    Private basePadding As Integer = 0

    Protected Overrides Sub ScaleControl(ByVal factor As System.Drawing.SizeF, ByVal specified As System.Windows.Forms.BoundsSpecified)
        basePadding = factor.Height * 0
        MyBase.ScaleControl(factor, specified)
    End Sub

    ''' <summary>
    ''' Copies the control's on-screen area into a bitmap, then redraws that bitmap onto itself
    ''' through the DarkenMatrix colour matrix. Any exception is swallowed, so a failed capture
    ''' still returns a bitmap of the control's size.
    ''' </summary>
    Private Function FormCapture(ByVal ctrl As Control) As Drawing.Bitmap
        ' Take what amounts to a screen-shot of the area available to this parent control
        Dim r As Rectangle = ctrl.Bounds
        Dim pt As Point = ctrl.PointToScreen(r.Location)
        Dim bm As Bitmap = New Bitmap(r.Width, r.Height)
        Dim attributes As New ImageAttributes()
        attributes.SetColorMatrix(DarkenMatrix)
        Try
            Using g As Graphics = Graphics.FromImage(bm)
                g.CopyFromScreen(pt.X - ctrl.Location.X, pt.Y - ctrl.Location.Y, 0, 0, r.Size)
                g.DrawImage(bm, New Rectangle(0, 0, bm.Width, bm.Height), 0, 0, bm.Width, bm.Height, GraphicsUnit.Pixel, attributes)
            End Using

        Catch ex As Exception
            ' we don't really care about this error.
        End Try

        Return bm
    End Function

    Public WriteOnly Property Removal() As Boolean
        Set(ByVal value As Boolean)
            _Removal = value

        End Set
    End Property

    Public Sub New()
        _Timer.Interval = 10
        ' This turns double-buffering to be on by default for all controls 
        ' that inherit from this control.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
                    ControlStyles.DoubleBuffer, True)
    End Sub

    Public Sub TakePicture()
        Dim oldImage As Image = Me.BackgroundImage
        ' The new capture is assigned before the old image is disposed, so BackgroundImage is
        ' never left pointing at a disposed image.
        Me.BackgroundImage = FormCapture(Me)
        If oldImage IsNot Nothing Then oldImage.Dispose()

    End Sub

    Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
        MyBase.OnControlAdded(e)


        ' With no screenshot in place there is nothing to slide over, so the control is docked
        ' immediately.
        If Me.BackgroundImage Is Nothing Then
            _Transition = e.Control
            FinalizePosition()
        Else
            ' A slide still running would finalize this one on its next tick, dropping its snapshot.
            _Timer.Stop()
            e.Control.Dock = DockStyle.None
            e.Control.Padding = New Padding(0, basePadding, 0, 0)
            e.Control.Size = Me.ClientSize
            _Transition = e.Control
            _TransitionImage = Nothing
            _Transition.Left = 0
            _Transition.Top = 0
            ' The real control waits one page width to the right, or one width to the left with
            ' Removal, while only its bitmap is drawn moving.
            If _Removal = False Then
                _Transition.Left = Me.Width
            Else
                _Transition.Left = 0 - Me.Width
            End If


            ' A Bitmap cannot have a zero width or height, so such a control gets no snapshot; the
            ' timer still runs, draws nothing and finalizes on schedule.
            If _Transition.Width >= 1 AndAlso _Transition.Height >= 1 Then
                _TransitionImage = New Bitmap(_Transition.Width, _Transition.Height)
                ' Panels whose names end in _pnlBlackout are shown only while the snapshot is
                ' taken, so they appear in the sliding image and are hidden again afterwards.
                SetBlackout(True)
                _Transition.Show()
                _Transition.DrawToBitmap(_TransitionImage, New Rectangle(0, 0, _Transition.Width, _Transition.Height))

                SetBlackout(False)
            End If
            _TransitionEndTime = Now.AddMilliseconds(TransitionTime)
            _TransitionPosition = _Transition.Left
            _Timer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Ends a slide by docking the real control to Fill at the origin, where it paints over the
    ''' last drawn frame, then disposes the snapshot and resets Removal.
    ''' </summary>
    Private Sub FinalizePosition()
        _Transition.Size = Me.Size
        _Transition.Location = New Point(0, 0)
        _Transition.Padding = New Padding(0, basePadding, 0, 0)
        _Transition.Dock = DockStyle.Fill
        _Transition.Invalidate(True)
        If _TransitionImage IsNot Nothing Then _TransitionImage.Dispose()
        _TransitionImage = Nothing
        _Removal = False
    End Sub

    Private Sub SetBlackout(ByVal Blackout As Boolean)
        Dim Panels() As Control
        Dim Panel As System.Windows.Forms.Panel
        Panels = FindBlackoutPanels(_Transition)
        For idx As Integer = 0 To Panels.Length - 1
            Panel = TryCast(Panels(idx), System.Windows.Forms.Panel)
            If Panel IsNot Nothing Then
                Panel.Visible = Blackout
            End If
        Next
    End Sub

    ''' <summary>
    ''' Depth-first walk of every descendant, matching names case-insensitively; it also recurses
    ''' into matched controls, so nested matches are returned too.
    ''' </summary>
    Private Function FindBlackoutPanels(ByVal parent As Control) As Control()
        Dim found As New System.Collections.Generic.List(Of Control)
        For Each child As Control In parent.Controls
            If child.Name.EndsWith("_pnlBlackout", StringComparison.OrdinalIgnoreCase) Then found.Add(child)
            found.AddRange(FindBlackoutPanels(child))
        Next
        Return found.ToArray()
    End Function

    Private Sub _Timer_Tick(sender As Object, e As EventArgs) Handles _Timer.Tick

        If Not _Removal Then
            ' The offset is the page width scaled by the time left: a width of 800 with 125 of 250
            ' ms left gives 400, so the bitmap's left 400 columns are drawn at x 400.
            _TransitionPosition = (Me.ClientSize.Width * (_TransitionEndTime - Now).TotalMilliseconds) / TransitionTime
            If _TransitionPosition <= 0 Then
                FinalizePosition()
                _Timer.Stop()
            Else
                If _TransitionImage IsNot Nothing Then
                    ' Frames are drawn straight onto the page through CreateGraphics, so each one
                    ' lasts only until the page next repaints or the next tick draws over it.
                    Using g As Graphics = Me.CreateGraphics
                        g.DrawImage(_TransitionImage, New Rectangle(_TransitionPosition, 0, Me.ClientSize.Width - _TransitionPosition, Me.ClientSize.Height), New RectangleF(0, 0, Me.ClientSize.Width - _TransitionPosition, Me.ClientSize.Height), GraphicsUnit.Pixel)

                    End Using

                End If
            End If
        Else
            ' The same scaling is negated here: a width of 800 with 125 ms left gives -400, and
            ' the slide ends once the value reaches 0 or above.
            _TransitionPosition = (Me.ClientSize.Width * -1 * (_TransitionEndTime - Now).TotalMilliseconds) / TransitionTime
            If _TransitionPosition >= 0 Then
                FinalizePosition()
                _Timer.Stop()
            Else
                If _TransitionImage IsNot Nothing Then
                    Using g As Graphics = Me.CreateGraphics
                        g.DrawImage(_TransitionImage, New Rectangle(_TransitionPosition, 0, Me.ClientSize.Width - _TransitionPosition, Me.ClientSize.Height), New RectangleF(0, 0, Me.ClientSize.Width - _TransitionPosition, Me.ClientSize.Height), GraphicsUnit.Pixel)
                    End Using
                End If
            End If

        End If

    End Sub

End Class
