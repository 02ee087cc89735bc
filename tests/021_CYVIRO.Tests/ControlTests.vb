Imports CYVIRO

Public Class ControlTests

    <Fact>
    Public Sub Button_ToggleFlipsSelectedBeforeClickHandlers()
        Dim seen As New List(Of Boolean)
        Using b As New TTButton With {.Toggleable = True}
            ' The handler records Selected as seen inside Click.
            AddHandler b.Click, Sub() seen.Add(b.Selected)
            b.PerformClick()
            b.PerformClick()
        End Using
        ' The first click sees True and the second sees False, so the toggle happens before the
        ' Click handlers run.
        Assert.Equal({True, False}, seen)
    End Sub

    <Fact>
    Public Sub NumericBox_ClampsToRangeAndRefusesLetters()
        Using box As New TTNumericBox With {.Minimum = 1, .Maximum = 10, .ValidateOnTextChange = True}
            ' With ValidateOnTextChange on, 25 is clamped to Maximum at once, in both Text and
            ' Value.
            box.Text = "25"
            Assert.Equal("10", box.Text)
            Assert.Equal(10.0, box.Value)
            ' NumbersOnly returns True for a key to be refused: "x" is refused and "7" passes.
            Assert.True(TTNumericBox.NumbersOnly(box, "x"c, 1, 10, False))
            Assert.False(TTNumericBox.NumbersOnly(box, "7"c, 1, 10, False))
        End Using
    End Sub

    <Fact>
    Public Sub NumericBox_ReadsBackANumberSetWhileThePlaceholderShows()
        Using box As New TTNumericBox With {.PlaceHolderText = "Auto"}
            ' With the placeholder showing, Text must read back the number that was set, not the
            ' placeholder text.
            box.Text = "5"
            Assert.Equal("5", box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub NumericBox_StillClampsAfterStampingTheSameText()
        Using box As New TTNumericBox With {.Maximum = 10, .Text = "5"}
            ' Stamping the text the box already holds must leave range checking on, so 50 still
            ' clamps to 10.
            box.StampText("5")
            box.Text = "50"
            Assert.Equal("10", box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub NumericCombo_LetsTheUserTypeUpToTheMinimumAndClampsOnLeaving()
        Using f As New Form, combo As New TTNumericCombo With {.Minimum = 10, .Maximum = 100}, other As New TextBox
            f.Controls.Add(combo)
            f.Controls.Add(other)
            ' The form is shown so that Focus and the later focus change really move focus, since
            ' clamping waits for the combo to lose focus.
            f.Show()
            combo.Focus()
            ' "1" is below Minimum but stays while the combo has focus, so a user can go on to
            ' type 15.
            combo.Text = "1"
            combo.Text &= "5"
            Assert.Equal("15", combo.Text)
            combo.Text = "5"
            ' Moving focus away clamps the leftover 5 up to Minimum 10.
            other.Focus()
            Assert.Equal("10", combo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub NumericCombo_KeepsTheFractionInACommaCulture()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' In de-DE the comma is the decimal separator. Text typed with a dot must still give 12.5,
        ' not 125 or 12.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Using f As New Form, combo As New TTNumericCombo With {.AllowDecimal = True}, other As New TextBox
                f.Controls.Add(combo)
                f.Controls.Add(other)
                f.Show()
                combo.Focus()
                combo.Text = "12.5"
                other.Focus()
                Assert.Equal(12.5, combo.Value)
            End Using
        Finally
            ' The original culture is restored in Finally so later tests run in it whether or not
            ' this one fails.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    Private Class PercentBoxUnderTest
        Inherits TTPercentBox
        ''' <summary>
        ''' Press calls the protected OnKeyDown and returns the event args so a test can read
        ''' SuppressKeyPress.
        ''' </summary>
        Public Function Press(key As Keys) As KeyEventArgs
            Press = New KeyEventArgs(key)
            OnKeyDown(Press)
        End Function
    End Class

    <Fact>
    Public Sub PercentBox_StepsWithArrowsAndFallsBackToZero()
        Using box As New PercentBoxUnderTest With {.Text = "45"}
            box.Press(Keys.Up)
            Assert.Equal("46", box.Text)
            ' Up adds 1 (45 to 46) and PageDown subtracts 10 (46 to 36).
            box.Press(Keys.PageDown)
            Assert.Equal("36", box.Text)
            ' Empty text falls back to 0.
            box.Text = ""
            Assert.Equal("0", box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PercentBox_PageUpAndLeftStepByTenAndLettersAreKeptOut()
        Using box As New PercentBoxUnderTest With {.Text = "45"}
            box.Press(Keys.PageUp)
            Assert.Equal("55", box.Text)
            ' PageUp adds 10 (45 to 55) and Left subtracts 10 (55 to 45).
            box.Press(Keys.Left)
            Assert.Equal("45", box.Text)
            ' Backspace passes through unsuppressed and does not change the text here, while a
            ' letter key is suppressed.
            Assert.False(box.Press(Keys.Back).SuppressKeyPress)
            Assert.Equal("45", box.Text)
            Assert.True(box.Press(Keys.A).SuppressKeyPress)
        End Using
    End Sub

    <Fact>
    Public Sub RestrictedTextBox_DropsCharactersNotAllowed()
        Using box As New TTRestrictedTextBox With {.ValidCharacters = "0123456789"}
            ' Characters not in ValidCharacters are dropped and the allowed ones keep their order.
            box.Text = "12ab3"
            Assert.Equal("123", box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DataGridView_MovesRowsWithinTheGrid()
        ' Turning off the new-row placeholder makes index 2 the last real row.
        Using f As New Form, grid As New TTDataGridView With {.AllowUserToAddRows = False}
            f.Controls.Add(grid)
            grid.Columns.Add("Name", "Name")
            For Each n In {"A", "B", "C"}
                grid.Rows.Add(n)
            Next
            f.Show()
            ' Moving row A from 0 to 2 shifts B and C up, and A stays selected. A target of -1 is
            ' refused with False.
            Assert.True(grid.MoveRow(grid.Rows(0), 2))
            Assert.Equal({"B", "C", "A"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
            Assert.True(grid.Rows(2).Selected)
            Assert.False(grid.MoveRow(grid.Rows(0), -1))
        End Using
    End Sub

    <Fact>
    Public Sub ColorPicker_TakesTheSwatchPickedInThePalette()
        Dim changes = 0
        Dim swatch As Color
        Using f As New Form, picker As New TTColorPicker With {.UseLimitedColors = True}
            f.Controls.Add(picker)
            AddHandler picker.ColorChanged, Sub() changes += 1
            ' The palette opens modally when the picker is clicked, so the swatch is picked from
            ' the timer once the palette shows.
            WhenShown(Of frmColors)(Sub(palette)
                                        Dim lbl = Find(Of Label)(palette, "lblPalette35")
                                        swatch = lbl.BackColor
                                        UserClick(lbl)
                                    End Sub)
            UserClick(picker)
            Assert.Equal(swatch, picker.Color)
            ' Here the label numbered 35 gives ColorIndex 36.
            Assert.Equal(36, picker.ColorIndex)
            ' ColorChanged is raised exactly once for the single pick.
            Assert.Equal(1, changes)
            ' GetColorValue(36) must return the picked swatch's ARGB.
            Assert.Equal(swatch.ToArgb(), TTColorPicker.GetColorValue(36))
        End Using
    End Sub

    Private Class ColorPickerUnderTest
        Inherits TTColorPicker
        Public Sub Press(key As Keys)
            OnKeyDown(New KeyEventArgs(key))
        End Sub
    End Class

    <Fact>
    Public Sub ColorPicker_EnterOpensThePaletteOnce()
        Dim palettes As New HashSet(Of frmColors)
        ' The HashSet counts each palette instance only once. Clicking a swatch closes each new
        ' palette so the test can move on.
        Using f As New Form, picker As New ColorPickerUnderTest With {.UseLimitedColors = True}, tm As New Timer With {.Interval = 50}
            f.Controls.Add(picker)
            AddHandler tm.Tick, Sub()
                                    Dim palette = Application.OpenForms.OfType(Of frmColors)().FirstOrDefault(Function(x) x.Visible)
                                    If palette IsNot Nothing AndAlso palettes.Add(palette) Then UserClick(Find(Of Label)(palette, "lblPalette3"))
                                End Sub
            tm.Start()
            ' Enter opens the palette. Press returns only after the palette is closed.
            picker.Press(Keys.Enter)
        End Using
        ' One distinct palette shows that a single Enter does not open a second palette.
        Assert.Equal(1, palettes.Count)
    End Sub

    <Fact>
    Public Sub ResizableLabel_PaintsWhenNoFontFits()
        ' At 2 by 1 pixels no font fits the label, yet DrawToBitmap must still paint without
        ' throwing.
        Using lbl As New TPResizableLabel With {.Size = New Size(2, 1), .LabelText = "Results"}, bmp As New Bitmap(2, 1)
            lbl.DrawToBitmap(bmp, New Rectangle(0, 0, 2, 1))
        End Using
    End Sub

    <Fact>
    Public Sub ExpandingPanelLayout_StartsARowWithAControlRightOfTheNarrowedPanel()
        Using p As New Panel With {.Width = 100}
            ' The label starts at 150, right of the 100-wide panel, and must still be placed at
            ' the top of a new row.
            Dim c As New Label With {.Left = 150, .Height = 20}
            p.Controls.Add(c)
            Call New TTExpandingPanelLayout().Layout(p, Nothing)
            Assert.Equal(0, c.Top)
        End Using
    End Sub

    <Fact>
    Public Sub ExpandingPanelLayout_CentresARowOnItsTallestControl()
        Using p As New Panel With {.Width = 400}
            ' Laid out in reverse of Controls order: a, then b, then c.
            Dim a As New Label With {.Left = 0, .Width = 50, .Height = 20}
            Dim b As New Label With {.Left = 60, .Width = 30, .Height = 10}
            Dim c As New Label With {.Left = 100, .Width = 30, .Height = 40}
            ' The controls are added as c, b, a, and layout walks them in reverse, so the row runs
            ' a, b, c.
            p.Controls.AddRange({c, b, a})
            Call New TTExpandingPanelLayout().Layout(p, Nothing)
            ' The row is 40 tall because of c. a is centred at (40 - 20) / 2 = 10, b at (40 - 10)
            ' / 2 = 15, and c at 0.
            Assert.Equal({10, 15, 0}, {a.Top, b.Top, c.Top})
        End Using
    End Sub

    <Fact>
    Public Sub GradientPanel_PaintsWhenItsHeightIsZero()
        ' With a height of zero the gradient area is empty, and painting must not throw.
        Using p As New GradientPanelUnderTest With {.UseGradient = True, .Size = New Size(100, 0)},
              bmp As New Bitmap(100, 10), g = Graphics.FromImage(bmp)
            p.PaintOn(g)
        End Using
    End Sub

    Private Class GradientPanelUnderTest
        Inherits TTGradientPanel
        Public Sub PaintOn(g As Graphics)
            ' OnPaint is called directly with the test's own Graphics, so no window handle is
            ' needed.
            OnPaint(New PaintEventArgs(g, ClientRectangle))
        End Sub
    End Class

    <Fact>
    Public Sub Style_ThemesControlsFromTheSharedInstance()
        Dim style = TTStyle.GetInstance()
        Assert.Same(style, TTStyle.GetInstance())
        Dim button As Object = New TTButton With {.CornerRadius = 7}
        ' The button is passed as Object. StyleControl resets the corner radius to 0 and sets the
        ' style's back colour.
        style.StyleControl(button)
        Assert.Equal(0, CType(button, TTButton).CornerRadius)
        Assert.Equal(style.ControlBackColor, CType(button, TTButton).BackColor)
        ' A dark background gets white text. White gets black text at alpha 240.
        Assert.Equal(Color.White, TTStyle.TextColor(Color.FromArgb(20, 20, 20)))
        Assert.Equal(Color.FromArgb(240, 0, 0, 0), TTStyle.TextColor(Color.White))
        ' Lightening by 25 moves each channel a quarter of the way to 255: 20 + 235 × 0.25 =
        ' 78.75, which rounds to 79.
        Assert.Equal(Color.FromArgb(79, 79, 79), TTStyle.LightenColor(Color.FromArgb(20, 20, 20), 25))
    End Sub

End Class
