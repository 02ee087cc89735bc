' A modal palette picker that returns the colour chosen from a grid of labels. Each palette label
' carries its colour in BackColor and its index in Tag. A caller may set ColorIndex to preselect a
' colour, then call ShowColorDialog, which blocks until the form closes. A click copies the
' label's colour and index into the backing fields and closes the form, while hovering swaps
' border styles as feedback. If the form is closed without a click, the result is whatever
' ColorIndex last set, or the default Color value when nothing was set.
Option Explicit On

Public Class frmColors
    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent so the localized title replaces any designer text.
        SetFormText()
    End Sub

    Private Sub SetFormText()
        Me.Text = My.Resources.Localization.SelectColor
    End Sub

    Public Function ShowColorDialog() As Color
        ' ShowDialog blocks until Close runs in the click handler or the user dismisses the form,
        ' so the field read next already holds the outcome.
        Me.ShowDialog()

        Return Me._SelectedColor
    End Function

    Private _SelectedColor As Color
    Public ReadOnly Property SelectedColor As Color
        Get
            Return Me._SelectedColor
        End Get
    End Property

    ''' <summary>
    ''' -1 stands for nothing chosen yet, before any preselection or click.
    ''' </summary>
    Private _ColorIndex As Integer = -1
    Public Property ColorIndex As Integer
        Get
            Return Me._ColorIndex
        End Get
        Set(value As Integer)
            _ColorIndex = value
            ' Recomputes the colour by scanning the labels, so the index and colour stay paired;
            ' an index no label carries yields Gray.
            _SelectedColor = GetColorFromIndex(_ColorIndex)
        End Set
    End Property

    Private Sub lblPalette1_Click(sender As Object, e As EventArgs) Handles lblPalette1.Click, lblPalette10.Click, lblPalette11.Click, lblPalette12.Click, lblPalette13.Click, lblPalette14.Click, lblPalette15.Click, lblPalette16.Click, lblPalette17.Click, lblPalette18.Click, lblPalette19.Click, lblPalette2.Click, lblPalette20.Click, lblPalette21.Click, lblPalette22.Click, lblPalette23.Click, lblPalette24.Click, lblPalette25.Click, lblPalette26.Click, lblPalette27.Click, lblPalette28.Click, lblPalette29.Click, lblPalette3.Click, lblPalette30.Click, lblPalette31.Click, lblPalette32.Click, lblPalette33.Click, lblPalette34.Click, lblPalette35.Click, lblPalette36.Click, lblPalette37.Click, lblPalette38.Click, lblPalette39.Click, lblPalette4.Click, lblPalette40.Click, lblPalette41.Click, lblPalette42.Click, lblPalette43.Click, lblPalette44.Click, lblPalette45.Click, lblPalette46.Click, lblPalette47.Click, lblPalette48.Click, lblPalette5.Click, lblPalette6.Click, lblPalette7.Click, lblPalette8.Click, lblPalette9.Click
        ' sender is typed Object, so BackColor is resolved late-bound at run time.
        Me._SelectedColor = sender.backcolor
        ' Writes the field rather than the property, so the clicked BackColor is kept instead of
        ' being recomputed by a scan. Val reads the leading number of the Tag, so a Tag of "12"
        ' gives 12 and a non-numeric Tag gives 0.
        _ColorIndex = Val(sender.tag)
        Me.Close()
    End Sub

    Private Sub color_MouseEnter(sender As Object, e As EventArgs) Handles lblPalette48.MouseEnter, lblPalette47.MouseEnter, lblPalette46.MouseEnter, lblPalette45.MouseEnter, lblPalette44.MouseEnter, lblPalette43.MouseEnter, lblPalette42.MouseEnter, lblPalette41.MouseEnter, lblPalette40.MouseEnter, lblPalette39.MouseEnter, lblPalette38.MouseEnter, lblPalette37.MouseEnter, lblPalette36.MouseEnter, lblPalette35.MouseEnter, lblPalette34.MouseEnter, lblPalette33.MouseEnter, lblPalette32.MouseEnter, lblPalette31.MouseEnter, lblPalette30.MouseEnter, lblPalette29.MouseEnter, lblPalette28.MouseEnter, lblPalette27.MouseEnter, lblPalette26.MouseEnter, lblPalette25.MouseEnter, lblPalette24.MouseEnter, lblPalette23.MouseEnter, lblPalette22.MouseEnter, lblPalette21.MouseEnter, lblPalette20.MouseEnter, lblPalette19.MouseEnter, lblPalette18.MouseEnter, lblPalette17.MouseEnter, lblPalette16.MouseEnter, lblPalette15.MouseEnter, lblPalette14.MouseEnter, lblPalette13.MouseEnter, lblPalette12.MouseEnter, lblPalette11.MouseEnter, lblPalette10.MouseEnter, lblPalette9.MouseEnter, lblPalette8.MouseEnter, lblPalette7.MouseEnter, lblPalette6.MouseEnter, lblPalette5.MouseEnter, lblPalette4.MouseEnter, lblPalette3.MouseEnter, lblPalette2.MouseEnter, lblPalette1.MouseEnter
        ' FixedSingle marks the label under the pointer; MouseLeave restores Fixed3D.
        sender.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub color_MouseLeave(sender As Object, e As EventArgs) Handles lblPalette48.MouseLeave, lblPalette47.MouseLeave, lblPalette46.MouseLeave, lblPalette45.MouseLeave, lblPalette44.MouseLeave, lblPalette43.MouseLeave, lblPalette42.MouseLeave, lblPalette41.MouseLeave, lblPalette40.MouseLeave, lblPalette39.MouseLeave, lblPalette38.MouseLeave, lblPalette37.MouseLeave, lblPalette36.MouseLeave, lblPalette35.MouseLeave, lblPalette34.MouseLeave, lblPalette33.MouseLeave, lblPalette32.MouseLeave, lblPalette31.MouseLeave, lblPalette30.MouseLeave, lblPalette29.MouseLeave, lblPalette28.MouseLeave, lblPalette27.MouseLeave, lblPalette26.MouseLeave, lblPalette25.MouseLeave, lblPalette24.MouseLeave, lblPalette23.MouseLeave, lblPalette22.MouseLeave, lblPalette21.MouseLeave, lblPalette20.MouseLeave, lblPalette19.MouseLeave, lblPalette18.MouseLeave, lblPalette17.MouseLeave, lblPalette16.MouseLeave, lblPalette15.MouseLeave, lblPalette14.MouseLeave, lblPalette13.MouseLeave, lblPalette12.MouseLeave, lblPalette11.MouseLeave, lblPalette10.MouseLeave, lblPalette9.MouseLeave, lblPalette8.MouseLeave, lblPalette7.MouseLeave, lblPalette6.MouseLeave, lblPalette5.MouseLeave, lblPalette4.MouseLeave, lblPalette3.MouseLeave, lblPalette2.MouseLeave, lblPalette1.MouseLeave
        sender.BorderStyle = BorderStyle.Fixed3D
    End Sub

    ''' <summary>
    ''' Returns the BackColor of the first control whose Tag equals index, in Controls order, or
    ''' Gray when none matches, as for the default -1.
    ''' </summary>
    Public Function GetColorFromIndex(index As Integer) As Color
        ' The loop casts each control to Label, so the form must hold only Labels or the cast
        ' throws.
        For Each ctrl As Label In Me.Controls
            ' Tag is an Object, so the comparison with the Integer is made late-bound; a Tag of
            ' "5" matches index 5.
            If ctrl.Tag = index Then
                Return ctrl.BackColor
            End If
        Next
        Return Color.Gray
    End Function
End Class
