''' <summary>
''' Wraps the WebBrowser control so that a plain white panel sits behind it in its parent, hiding
''' blinking while a slow page loads. The panel is created the first time the browser gets a parent,
''' and it is placed at the browser's location and size. Dock, move, resize and size-change events
''' all call SetBlackoutSizePosition, so the panel keeps matching the browser's bounds. A tick of
''' _BlackoutTimer shows the browser, stops the timer and hides the panel, ending the blackout.
''' </summary>
Public Class TTBrowser
    Inherits WebBrowser


    'Used to overcome blinking problems with flush (caused by slow loading of new page).
    Private pnlBlackout As Panel

    Private WithEvents _BlackoutTimer As New Timer

    Private BlackoutList As New List(Of Panel)


    Private Sub TTBrowser_DockChanged(sender As Object, e As EventArgs) Handles Me.DockChanged
        SetBlackoutSizePosition()
    End Sub

    ''' <summary>
    ''' Every dock case assigns the same bounds, so the panel always covers exactly the browser's
    ''' rectangle in the parent's coordinates. Before the panel exists, the call does nothing.
    ''' </summary>
    Private Sub SetBlackoutSizePosition()
        If pnlBlackout IsNot Nothing Then

            Select Case Me.Dock
                Case DockStyle.Fill
                    pnlBlackout.Location = Me.Location
                    pnlBlackout.Size = Me.Size
                Case DockStyle.Top
                    pnlBlackout.Location = Me.Location
                    pnlBlackout.Size = Me.Size
                Case DockStyle.Bottom
                    pnlBlackout.Location = Me.Location
                    pnlBlackout.Size = Me.Size
                Case Else
                    pnlBlackout.Location = Me.Location
                    pnlBlackout.Size = Me.Size
            End Select

        End If
    End Sub

    Private Sub TTBrowser_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles Me.DocumentCompleted

    End Sub

    Private Sub TTBrowser_Invalidated(sender As Object, e As InvalidateEventArgs) Handles Me.Invalidated

    End Sub

    Private Sub TTBrowser_Move(sender As Object, e As EventArgs) Handles Me.Move
        SetBlackoutSizePosition()
    End Sub

    Private Sub TTBrowser_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs) Handles Me.Navigating

    End Sub

    ''' <summary>
    ''' The panel is built only once. Later parent changes reuse it, and it stays in the first
    ''' parent's control collection. Sending it to the back keeps it beneath the browser.
    ''' </summary>
    Private Sub TTBrowser_ParentChanged(sender As Object, e As EventArgs) Handles Me.ParentChanged
        If pnlBlackout Is Nothing Then
            pnlBlackout = New Panel
            pnlBlackout.Name = "pnlBlackout"
            Me.Parent.Controls.Add(pnlBlackout)
            pnlBlackout.SendToBack()
            pnlBlackout.BackColor = Color.White


            SetBlackoutSizePosition()
            pnlBlackout.Visible = True
        End If

    End Sub

    Private Sub TTBrowser_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        SetBlackoutSizePosition()
    End Sub

    Private Sub TTBrowser_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        SetBlackoutSizePosition()
    End Sub

    ''' <summary>
    ''' Stopping the timer inside the tick means one Start gives exactly one reveal. The browser is
    ''' made visible before the panel is hidden.
    ''' </summary>
    Private Sub _BlackoutTimer_Tick(sender As Object, e As EventArgs) Handles _BlackoutTimer.Tick
        'The timer needed to allow .net to fire these events (handler first, movie 2nd)
        Me.Visible = True
        _BlackoutTimer.Stop()

        If pnlBlackout IsNot Nothing Then
            pnlBlackout.Visible = False
        End If
    End Sub

End Class
