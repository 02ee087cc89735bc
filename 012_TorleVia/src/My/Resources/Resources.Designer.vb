' Strongly typed access to the part's images (Resources.resx beside this file; blank placeholders).
Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("TorleVia.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AddTime() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AddTime", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BlankTest() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BlankTest", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpIcon() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpIcon", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InvBlankTest() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InvBlankTest", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InvalidButtonHover1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InvalidButtonHover1", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InvalidButtonNormal1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InvalidButtonNormal1", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InvalidTest() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InvalidTest", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Participant() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Participant", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PauseTimer() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PauseTimer", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PauseTimer2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PauseTimer2", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PauseTimerDisabled_Large() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PauseTimerDisabled_Large", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PauseTimerNormal_Large() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PauseTimerNormal_Large", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PlayTime() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PlayTime", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RemoveTime() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RemoveTime", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SetTimer_Large() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SetTimer_Large", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1_elipsis() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1_elipsis", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1_inTesting() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1_inTesting", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1_submittedCompleted() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1_submittedCompleted", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property acceptLogins_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("acceptLogins_32", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property availableMessages_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("availableMessages_32", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property groupProgress_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("groupProgress_32", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property helpButton_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("helpButton_32", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property noAvailableMessages_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("noAvailableMessages_32", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property save_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("save_32", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sessions_321() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sessions_321", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property startPoll_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("startPoll_32", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property startPoll_64() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("startPoll_64", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property stopPoll_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("stopPoll_32", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property timer_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("timer_32", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property timer_64() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("timer_64", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
