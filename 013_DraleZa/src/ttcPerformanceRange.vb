''' <summary>
''' Edits one numbered range row: a lower bound, a caption for its upper bound, and a text. The last
''' committed minimum and text are cached in _range and _text. An edit is committed by pressing
''' Enter or leaving the field, and MinimumChanged or TextChanged is raised only when the committed
''' value differs from the cache. SetData and the Miniumum setter update the cache together with the
''' boxes, so setting values from code raises no event.
''' </summary>
Friend Class ttcPerformanceRange

    Public Event MinimumChanged(ByVal sender As ttcPerformanceRange)
    Public Event TextChanged(ByVal sender As ttcPerformanceRange)

    Private _index As Integer
    Private _range As Double
    Private _text As String
    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
            ' Only the row at index 20 gets a read-only minimum box.
            If _index = 20 Then
                txtRange.Enabled = False
            Else
                txtRange.Enabled = True
            End If

            ' The label shows the index one-based: index 0 is displayed as 1.
            lblRange1.Text = Common.DisplayString(My.Resources.Localization.RangeX, Index + 1)
        End Set
    End Property

    Public Sub SetData(ByVal newIndex As Integer, ByVal dMinValue As Double, ByVal dMax As Double, ByVal sText As String)
        _index = newIndex
        lblRange1.Text = Common.DisplayString(My.Resources.Localization.RangeX, newIndex + 1)
        ' The upper bound is display-only; it is never stored.
        Maxiumum = dMax
        ' The cache is filled before the boxes, so a later LostFocus sees no difference and raises
        ' nothing.
        _range = dMinValue
        _text = sText
        txtRange.Text = dMinValue
        txtText.Text = sText

        If _index = 20 Then
            txtRange.Enabled = False
        Else
            txtRange.Enabled = True
        End If
    End Sub

    Public WriteOnly Property Maxiumum() As Double
        Set(ByVal Value As Double)
            ' A zero upper bound means the range is open-ended; any other value is formatted as a
            ' percent inside the "to" pattern.
            If Value = 0 Then
                lblTo.Text = My.Resources.Localization.PerformanceRangeAndUp
            Else
                lblTo.Text = Common.DisplayString(My.Resources.Localization.PerformanceRangeToX, Common.DisplayString(My.Resources.Localization.XPercent, Value))
            End If
        End Set

    End Property

    Public Property Miniumum() As Double
        Get
            Return _range
        End Get
        Set(ByVal Value As Double)
            _range = Value
            txtRange.Text = Value
        End Set
    End Property

    Public ReadOnly Property Text() As String
        Get
            Return _text
        End Get
    End Property

    Private Sub txtRange_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtRange.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            ' Enter commits at once by reusing the LostFocus handler, which never reads its event
            ' args, so passing Nothing works.
            txtRange_LostFocus(sender, Nothing)
        End If

    End Sub

    Private Sub txtRange_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRange.LostFocus
        ' With 10 cached, leaving the box at 10 does nothing; changing it to 15 stores 15 before
        ' the event, so handlers reading Miniumum already get 15.
        If txtRange.Value <> _range Then
            _range = txtRange.Value
            RaiseEvent MinimumChanged(Me)
        End If
    End Sub

    Private Sub txtText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtText.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            txtText_LostFocus(sender, Nothing)
        End If

    End Sub

    Private Sub txtText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtText.LostFocus
        ' Same commit rule as the minimum: the cache is updated before TextChanged is raised, so
        ' handlers reading Text get the new value.
        If Me.txtText.Text <> _text Then
            _text = txtText.Text
            RaiseEvent TextChanged(Me)
        End If
    End Sub
End Class
