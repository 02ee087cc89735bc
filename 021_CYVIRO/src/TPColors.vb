' Supplies menu and toolbar colors that are all worked out from the shared TTStyle instance's form
' background color. TPMenuRenderer hands a TPColorTable to the professional renderer, which asks
' the table for each color when it draws. Each property reads TTStyle.GetInstance() when it is
' queried and caches nothing, so the colors follow the current FormBackColor and FlatStyle
' settings.
Option Explicit On
Option Infer Off
Public Class TPMenuRenderer
    Inherits ToolStripProfessionalRenderer
    Public Sub New()
        ' The base renderer takes its separator, highlight, border and image-margin colors from
        ' this table.
        MyBase.New(New TPColorTable)
    End Sub
End Class

Friend Class TPColorTable
    Inherits ProfessionalColorTable
    Public Sub New()
    End Sub

    Public Overrides ReadOnly Property SeparatorDark() As Color
        Get
            Return TTStyle.LightenColor(TTStyle.GetInstance().FormBackColor, 50)
        End Get
    End Property

    Public Overrides ReadOnly Property SeparatorLight() As Color
        Get
            ' Built from SeparatorDark rather than from the form color, so it is lightened twice
            ' (50, then 70), and any change to SeparatorDark moves both separators.
            Return TTStyle.LightenColor(SeparatorDark, 70)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelected() As Color
        Get
            ' Only flat style gets a solid highlight fill.
            If TTStyle.GetInstance().FlatStyle Then
                Return TTStyle.LightenColor(TTStyle.GetInstance().FormBackColor, 75)
            Else
                ' Alpha 0 makes the plain fill fully transparent, so in non-flat style only the
                ' selected gradient and the item border mark the selection.
                Return Color.FromArgb(0, 0, 0, 0)
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientBegin() As Color
        Get
            Return TTStyle.LightenColor(TTStyle.GetInstance.FormBackColor, 50)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientEnd() As Color
        Get
            Return TTStyle.LightenColor(TTStyle.GetInstance.FormBackColor, 50)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientBegin() As Color
        Get
            Return TTStyle.LightenColor(TTStyle.GetInstance.FormBackColor, 50)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientMiddle() As Color
        Get
            Return TTStyle.LightenColor(TTStyle.GetInstance.FormBackColor, 50)
        End Get
    End Property


    Public Overrides ReadOnly Property MenuItemPressedGradientEnd() As Color
        Get
            Return TTStyle.LightenColor(TTStyle.GetInstance.FormBackColor, 50)
        End Get
    End Property


    Public Overrides ReadOnly Property MenuBorder() As Color
        Get
            Return TTStyle.LightenColor(TTStyle.GetInstance.FormBackColor, 25)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemBorder() As Color
        Get
            ' Flat style uses a border lighter than the form background, and other styles use a
            ' darker one.
            If TTStyle.GetInstance().FlatStyle Then
                Return TTStyle.LightenColor(TTStyle.GetInstance.FormBackColor, 50)
            Else

                Return TTStyle.DarkenColor(TTStyle.GetInstance.FormBackColor, 25)
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientBegin() As Color
        Get
            ' In flat style the image margin starts exactly at the form color, so it blends into
            ' the menu background.
            If TTStyle.GetInstance.FlatStyle Then
                Return TTStyle.GetInstance.FormBackColor
            Else
                Return TTStyle.LightenColor(TTStyle.GetInstance.FormBackColor, 60)
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientMiddle() As Color
        Get
            Return TTStyle.LightenColor(TTStyle.GetInstance.FormBackColor, 20)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientEnd() As Color
        Get
            Return TTStyle.LightenColor(TTStyle.GetInstance.FormBackColor, 30)
        End Get
    End Property
End Class
