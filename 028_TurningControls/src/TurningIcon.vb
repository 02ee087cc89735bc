''' <summary>Icons of the program's controls, drawn as line glyphs in the control's text colour.</summary>
Public NotInheritable Class TurningIcon
    Public Enum TurningIconEnum
        None
        NoIcon
        Empty
        OK
        Okay
        X_Reject
        Arrow_Left_Outline_50
        Arrow_Right_Outline_50
    End Enum

    Friend Shared Function HasGlyph(ByVal icon As TurningIconEnum) As Boolean
        ' This relies on declaration order: None, NoIcon and Empty draw nothing, and every member
        ' declared after Empty is treated as having a glyph. A glyph-less member added later must
        ' go before Empty.
        Return icon > TurningIconEnum.Empty
    End Function

    ''' <summary>Draws the glyph of icon inside r (a square) in colour c.</summary>
    Friend Shared Sub Draw(ByVal g As Graphics, ByVal icon As TurningIconEnum, ByVal r As Rectangle, ByVal c As Color)
        ' Maps fractions of r (0 to 1) to points, so every glyph scales with r. For r at (10,10)
        ' with size 16, pt(0.5, 0.3) is (18, 14.8).
        Dim pt = Function(x As Single, y As Single) New PointF(r.X + x * r.Width, r.Y + y * r.Height)
        ' The stroke is one eighth of the width but never thinner than 1.5; a 16 px square gives
        ' 2.
        Using p As New Pen(c, Math.Max(1.5F, r.Width / 8.0F)) With {.StartCap = LineCap.Round, .EndCap = LineCap.Round, .LineJoin = LineJoin.Round}
            Select Case icon
                Case TurningIconEnum.OK, TurningIconEnum.Okay
                    g.DrawLines(p, {pt(0.2F, 0.55F), pt(0.42F, 0.75F), pt(0.8F, 0.28F)})
                Case TurningIconEnum.X_Reject
                    g.DrawLine(p, pt(0.25F, 0.25F), pt(0.75F, 0.75F))
                    g.DrawLine(p, pt(0.75F, 0.25F), pt(0.25F, 0.75F))
                Case TurningIconEnum.Arrow_Left_Outline_50, TurningIconEnum.Arrow_Right_Outline_50
                    ' d sets the chevron's direction: +0.1 puts its tip at x 0.6 (pointing right),
                    ' -0.1 at x 0.4 (pointing left).
                    Dim d = If(icon = TurningIconEnum.Arrow_Right_Outline_50, 0.1F, -0.1F)
                    g.DrawEllipse(p, r.X + 1, r.Y + 1, r.Width - 2, r.Height - 2)
                    g.DrawLines(p, {pt(0.5F - d, 0.3F), pt(0.5F + d, 0.5F), pt(0.5F - d, 0.7F)})
            End Select
        End Using
    End Sub
End Class
