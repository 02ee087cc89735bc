''' <summary>
''' Tab control that briefly parks the selected page's content off-screen on selection. OnSelected
''' requires the new SelectedTab to be a TTDoubleBufferedTabPage whose first control, if any, is a
''' Form. That form is undocked, sized to the page's client area and placed below it, and an end
''' time 10 ms ahead is set. The timer also ticks every 10 ms, and once that time has passed it
''' docks the form to Fill at the top, invalidates it with its children and stops. ScaleControl sets
''' the tab height to 53 times the vertical scale, so a factor of 2 gives 106.
''' </summary>
Public Class TTDoubleBufferedTabControl
    Inherits TabControl
    Private WithEvents _Timer As New Timer
    Private _Transition As Form
    Private _TransitionImage, _BaseImage As Image
    Private _TransitionEndTime As DateTime
    Private Const TransitionTime As Double = 10

    Protected Overrides Sub ScaleControl(ByVal factor As System.Drawing.SizeF, ByVal specified As System.Windows.Forms.BoundsSpecified)
        ItemSize = New Size(ItemSize.Width, factor.Height * 53)
        MyBase.ScaleControl(factor, specified)
    End Sub

    Private Sub _Timer_Tick(sender As Object, e As EventArgs) Handles _Timer.Tick
        If _TransitionEndTime <= Now Then
            _Transition.Top = 0
            _Transition.Dock = DockStyle.Fill
            _Transition.Invalidate(True)
            _Timer.Stop()
        End If
    End Sub

    Public Sub New()
        _Timer.Interval = TransitionTime
        ' This turns double-buffering to be on by default for all controls 
        ' that inherit from this control.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
                    ControlStyles.DoubleBuffer Or _
                    ControlStyles.UserPaint, True)
    End Sub

    ' This turns double-buffering to be off when the OnPaint method is called
    Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
        Me.SetStyle(ControlStyles.UserPaint, False)
        MyBase.OnPaint(pevent)
    End Sub

    Private Function FormCapture() As Drawing.Bitmap
        ' Take what amounts to a screen-shot of the area available to this parent control
        Dim r As Rectangle = Me.ClientRectangle
        Dim pt As Point = Me.PointToScreen(r.Location)
        Dim bm As System.Drawing.Bitmap
        bm = New Drawing.Bitmap(r.Width, r.Height)

        Try
            Using g As Graphics = Graphics.FromImage(bm)
                g.CopyFromScreen(pt.X - Me.Location.X, pt.Y - Me.Location.Y, 0, 0, r.Size)

            End Using

        Catch ex As Exception
            ' we don't really care about this error.
        End Try

        Return bm
    End Function


    Protected Overrides Sub OnSelecting(e As TabControlCancelEventArgs)
        MyBase.OnSelecting(e)

    End Sub

    Protected Overrides Sub OnSelected(e As System.Windows.Forms.TabControlEventArgs)

        Dim oLastTab As TTDoubleBufferedTabPage = CType(Me.SelectedTab, TTDoubleBufferedTabPage)
        If oLastTab IsNot Nothing Then

            If Not oLastTab.Controls.Count = 0 Then
                _Transition = oLastTab.Controls(0)
                _Transition.Dock = DockStyle.None
                _Transition.Top = oLastTab.ClientSize.Height
                _Transition.Left = 0
                _Transition.Size = oLastTab.ClientSize
                _TransitionImage = New Bitmap(_Transition.Width, _Transition.Height)
                _Transition.DrawToBitmap(CType(_TransitionImage, Bitmap), New Rectangle(0, 0, _Transition.Width, _Transition.Height))
                _TransitionEndTime = Now.AddMilliseconds(TransitionTime)
                _Timer.Start()
            End If
        End If

        MyBase.OnSelected(e)
    End Sub



End Class
