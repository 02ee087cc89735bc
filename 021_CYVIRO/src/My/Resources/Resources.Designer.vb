Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  Strongly typed access to the part's images (Resources.resx beside this file).
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("CYVIRO.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Phoenix_down_arrow_b_icon9x6() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Phoenix_down_arrow_b_icon9x6"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property resize_grip() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("resize_grip"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
