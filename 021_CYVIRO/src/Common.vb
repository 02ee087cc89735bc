' CYVIRO's shared module: button image colours, menu arrows, rounded corners, the licence text, RTL layout and message formatting.
Public Module Common

    Public Enum DefaultImageColor
        Auto
        Black
        Archetype
        Arrow
        Blue
        Bright
        Color
        CornflowerBlue
        Dark
        DarkGray
        DefaultColor
        DraleZa
        Gray
        Green
        Grey
        Midnight
        None
        Normal
        OnAllButtons
        Orange
        Plus
        Red
        Standard
        TimelineButtonIcon
        ULCorner
    End Enum

    Public Enum MenuArrow
        None
        Right
        Always
        Disabled
        Large
        MenuArrow
    End Enum

    <Flags()> Public Enum Corners
        None = 0
        TopLeft = 1
        TopRight = 2
        BottomLeft = 4
        BottomRight = 8
        All = TopLeft Or TopRight Or BottomLeft Or BottomRight
        RoundAll = All
    End Enum

    ''' <summary>The licence agreement page (the same EULA.html that EvraTro shows).</summary>
    Public ReadOnly Property EULAHTML As String
        Get
            Using reader As New IO.StreamReader(GetType(Common).Assembly.GetManifestResourceStream("CYVIRO.EULA.html"))
                Return reader.ReadToEnd()
            End Using
        End Get
    End Property

    ''' <summary>Mirrors the form when the user interface language reads right to left.</summary>
    Public Sub RTLAlignForm(ByVal oForm As Form)
        If Not Globalization.CultureInfo.CurrentUICulture.TextInfo.IsRightToLeft Then Exit Sub
        oForm.RightToLeft = RightToLeft.Yes
        oForm.RightToLeftLayout = True
    End Sub

    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String) As String
        Return Message.Replace("{1}", Param1)
    End Function

End Module
