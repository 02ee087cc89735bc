''' <summary>The program's own controls, shown in real windows under Xvfb.</summary>
Public Class ControlsTests

    <Fact>
    Public Sub DialogButtonClosesDialogWithItsResult()
        Using f As New Form, btn As New StandardButton With {.Text = "OK", .DialogResult = DialogResult.OK, .ButtonStyle = TurningButtonStyle.PrimaryDialogButton}
            f.Controls.Add(btn)
            ' ShowDialog blocks until the form closes, so the click is made from Shown. A button
            ' with DialogResult OK closes the dialog with that result.
            AddHandler f.Shown, Sub() btn.PerformClick()
            Assert.Equal(DialogResult.OK, f.ShowDialog())
        End Using
    End Sub

    <Fact>
    Public Sub RoundedRectangleFillsAllButTheRoundedCorners()
        Using bmp As New Bitmap(40, 30), g = Graphics.FromImage(bmp)
            ' The rectangle is 39 by 29 inside a 40 by 30 bitmap, with radius 10. The centre (20,
            ' 15) is filled, while (1, 1) and (38, 1) lie outside the rounded corners and keep
            ' alpha 0.
            DrawingCommon.FillRoundedRectangle(g, New Rectangle(0, 0, 39, 29), 10, Brushes.Red, Corners.All)
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(20, 15).ToArgb())
            Assert.Equal(0, bmp.GetPixel(1, 1).A)
            Assert.Equal(0, bmp.GetPixel(38, 1).A)
            ' Cleared so the second drawing is not mixed with the first. With only TopLeft
            ' rounded, (38, 1) at the top right is now filled.
            g.Clear(Color.Transparent)
            DrawingCommon.FillRoundedRectangle(g, New Rectangle(0, 0, 39, 29), 10, Brushes.Red, Corners.TopLeft)
            Assert.Equal(0, bmp.GetPixel(1, 1).A)
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(38, 1).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub SwitchKnobMovesWhenToggled()
        Using chk As New StandardCheckBox With {.Text = "Remember", .CheckBoxStyle = TurningCheckBoxStyle.Switch, .AutoSize = False, .Size = New Size(150, 24)}
            Dim h = chk.Font.Height
            ' Computed from the font height h with integer division. With h = 15, X = 1 + 30 - 7 =
            ' 24, and Y = 12 is half of the 24-pixel height.
            Dim rightKnob As New Point(1 + 2 * h - h \ 2, 12)
            Assert.NotEqual(Color.White.ToArgb(), Render(chk).GetPixel(rightKnob.X, rightKnob.Y).ToArgb())
            chk.Checked = True
            ' The point is not white while unchecked and white once checked, so the knob has moved
            ' there.
            Assert.Equal(Color.White.ToArgb(), Render(chk).GetPixel(rightKnob.X, rightKnob.Y).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub CueShowsOnlyWhileTheBoxIsEmpty()
        Using f As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0), .ClientSize = New Size(300, 80)},
              other As New Button With {.Location = New Point(200, 40)},
              txt As New CueTextBox With {.Cue = "Search text", .Location = New Point(10, 10), .Size = New Size(180, 24), .Font = New Font(FontFamily.GenericSansSerif, 12)}
            f.Controls.Add(txt)
            f.Controls.Add(other)
            f.Show()
            ' Focus goes to the other button, so the empty box is unfocused and draws its cue.
            other.Focus()
            Dim shown = DarkPixels(txt)
            Assert.True(shown > 100)
            txt.Text = "x"
            ' Real text gives under a quarter of the dark pixels the cue gave. Clearing the text
            ' brings the cue back, and focusing the empty box hides it again.
            Assert.True(DarkPixels(txt) < shown \ 4)
            txt.Text = ""
            Assert.True(DarkPixels(txt) > 100)
            txt.Focus()
            Assert.True(DarkPixels(txt) < shown \ 4)
        End Using
    End Sub

    <Fact>
    Public Sub TabOrderFollowsPositionsWithAPanelGoingAcross()
        Using f As New Form, panel As New Panel With {.Location = New Point(200, 0), .Size = New Size(200, 200)}
            Dim a As New TextBox With {.Location = New Point(0, 50)}, b As New TextBox With {.Location = New Point(0, 0)}
            Dim p1 As New TextBox With {.Location = New Point(0, 100)}, p2 As New TextBox With {.Location = New Point(100, 100)}, p3 As New TextBox With {.Location = New Point(100, 0)}
            f.Controls.AddRange({a, b, panel})
            panel.Controls.AddRange({p1, p2, p3})
            Dim manager As New TabOrderManager(f)
            manager.SetSchemeForControl(panel, TabOrderManager.TabScheme.AcrossFirst)
            manager.SetTabOrder(TabOrderManager.TabScheme.DownFirst)
            ' DownFirst takes the form's column at X = 0 top to bottom (b at Y = 0, then a at Y =
            ' 50), then the panel at X = 200. AcrossFirst inside the panel takes the row at Y = 0
            ' (p3) before the row at Y = 100, left to right (p1, p2).
            Assert.Equal({0, 1, 2}, {b.TabIndex, a.TabIndex, panel.TabIndex})
            Assert.Equal({0, 1, 2}, {p3.TabIndex, p1.TabIndex, p2.TabIndex})
        End Using
    End Sub

    Private Shared Function Render(ByVal c As Control) As Bitmap
        ' Draws the control into a bitmap of its own size, without reading the screen as
        ' DarkPixels does.
        Dim bmp As New Bitmap(c.Width, c.Height)
        c.DrawToBitmap(bmp, New Rectangle(0, 0, c.Width, c.Height))
        Return bmp
    End Function

    ''' <summary>Counts the clearly darker-than-background pixels of the box as it is on screen.</summary>
    Private Shared Function DarkPixels(ByVal c As Control) As Integer
        ' Lets pending paint messages run for about 200 ms, so the screen copy shows the box's
        ' current state.
        For i = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
        Dim r = c.RectangleToScreen(c.ClientRectangle)
        Using bmp As New Bitmap(r.Width, r.Height), g = Graphics.FromImage(bmp)
            g.CopyFromScreen(r.Location, Point.Empty, r.Size)
            Dim n = 0
            For x = 0 To r.Width - 1
                For y = 0 To r.Height - 1
                    If bmp.GetPixel(x, y).GetBrightness() < 0.75F Then n += 1
                Next
            Next
            Return n
        End Using
    End Function
End Class
