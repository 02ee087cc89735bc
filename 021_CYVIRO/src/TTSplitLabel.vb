' Paints a label's text as two parts meeting at a split point BalanceWidth percent across the
' control. The first part is right-aligned before that point and the second left-aligned after it.
' DisplayString fills the two parts from a pattern. When both parts are empty, the Paint handler
' splits Text at its first " of " instead, and text without one is drawn whole.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D


Public Class TTSplitLabel
    Inherits Label

#Region " Properties "
    ''' <summary>
    ''' Both are Nothing until DisplayString runs, and joining two Nothing strings gives "", so
    ''' Paint starts out on the fallback path.
    ''' </summary>
    Private _first, _second As String

    <Category("Appearance")> _
    <Description("Defines the width the text will be split at.")> _
    <Localizable(True)> _
    <DefaultValue(50)> _
    Public Property BalanceWidth() As Integer
        Get
            Return _BalanceWidth
        End Get
        Set(ByVal Value As Integer)
            _BalanceWidth = Value
        End Set
    End Property
#End Region

#Region " Constructor "
    Public Sub New()
        BalanceWidth = 50
        ' UserPaint leaves all drawing of the text to the Paint handler below.
        Me.SetStyle(ControlStyles.UserPaint, True)
    End Sub
#End Region

    Public Sub DisplayString(ByVal pattern As String, ByVal first As String, ByVal second As String)
        ' Pattern "{1} of {2}" with "3" and "10" gives "3" and " of 10". {1} is removed rather
        ' than filled, so any pattern text before it ends up in the second part.
        If pattern.Contains("{1}") AndAlso pattern.Contains("{2}") Then
            _first = first
            _second = Replace(Replace(pattern, "{1}", ""), "{2}", second)
            Me.Text = _first & _second
        Else
            _first = ""
            ' Text is left unchanged, so Paint falls back to splitting it.
            _second = ""
        End If
        Me.Refresh()
    End Sub


    Private Sub TTSplitLabel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        e.Graphics.Clear(Me.BackColor)
        Dim SplitWidth As Double

        ' A 200-pixel label with BalanceWidth 50 splits at 100.
        SplitWidth = (Me.Width * BalanceWidth) / 100

        If Not String.IsNullOrEmpty(_first & _second) Then
            Using FirstPartFmt As New StringFormat, TextBrush As New SolidBrush(Me.ForeColor)
                FirstPartFmt.Alignment = StringAlignment.Far
                FirstPartFmt.Trimming = StringTrimming.Character
                e.Graphics.DrawString(_first, Me.Font, TextBrush, New Rectangle(0, 0, CInt(SplitWidth), Me.Height), FirstPartFmt)

                FirstPartFmt.Alignment = StringAlignment.Near
                ' The second part starts 5 pixels left of the split, slightly overlapping the
                ' first part's area.
                e.Graphics.DrawString(_second, Me.Font, TextBrush, New Rectangle(CInt(SplitWidth - 5), 0, Me.Width - CInt(SplitWidth - 5), Me.Height), FirstPartFmt)
            End Using
        Else
            ' Everything after the first " of " becomes the second part.
            If Me.Text.Contains(" of ") Then
                ' A limit of 2 keeps later occurrences in the second part; "1 of 2 of 3" gives "1"
                ' and " of 2 of 3".
                Dim FirstPart As String = Split(Me.Text, " of ", 2)(0)
                Dim SecondPart As String = " of " & Split(Me.Text, " of ", 2)(1)
                Using FirstPartFmt As New StringFormat, TextBrush As New SolidBrush(Me.ForeColor)
                    FirstPartFmt.Alignment = StringAlignment.Far
                    FirstPartFmt.Trimming = StringTrimming.Character
                    e.Graphics.DrawString(FirstPart, Me.Font, TextBrush, New Rectangle(0, 0, CInt(SplitWidth), Me.Height), FirstPartFmt)

                    FirstPartFmt.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(SecondPart, Me.Font, TextBrush, New Rectangle(CInt(SplitWidth - 5), 0, Me.Width - CInt(SplitWidth - 5), Me.Height), FirstPartFmt)
                End Using
            Else
                Using TextBrush As New SolidBrush(Me.ForeColor)
                    e.Graphics.DrawString(Me.Text, Me.Font, TextBrush, New Rectangle(0, 0, Me.Width, Me.Height))
                End Using
            End If

        End If


    End Sub


#Region " Fields "
    Private _BalanceWidth As Integer
#End Region

End Class
