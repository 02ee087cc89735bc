' The bar's images (Resources.resx beside this file; each a blank placeholder picture).
Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("SyraTix.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Competition() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Competition", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Correct_Incorrect() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Correct_Incorrect", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CountdownAdd() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CountdownAdd", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CountdownPause() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CountdownPause", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CountdownPlay() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CountdownPlay", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CountdownSubtract() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CountdownSubtract", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Demographics() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Demographics", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpIcon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpIcon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Numeric_Percent() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Numeric_Percent", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ToggleChart() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ToggleChart", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ToggleGrid() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ToggleGrid", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property arrowleft() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrowleft", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property arrowright() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrowright", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property delete() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delete", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property poll_collapsed() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("poll_collapsed", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property poll_small4() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("poll_small4", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property polling_button_divider() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("polling_button_divider", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property presentation_max() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("presentation_max", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property presentation_min() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("presentation_min", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property quickpoll_smaller() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("quickpoll_smaller", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property rosterfull_icon_16px() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("rosterfull_icon_16px", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property showbar() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("showbar", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property showbar_chart() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("showbar_chart", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property showbar_connectionInformation() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("showbar_connectionInformation", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property showbar_contract() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("showbar_contract", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property showbar_expand() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("showbar_expand", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property showbar_messaging() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("showbar_messaging", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property showbar_messaging_exclamation() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("showbar_messaging_exclamation", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property showbar_presentation() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("showbar_presentation", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property showbar_responseGrid() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("showbar_responseGrid", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property showbar_responsedisplay() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("showbar_responsedisplay", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property showbar_settings() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("showbar_settings", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property showbar_timer() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("showbar_timer", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property stop_collapsed() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("stop_collapsed", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property stop_small() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("stop_small", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property windowShadeDown() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("windowShadeDown", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property windowShadeUp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("windowShadeUp", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property wordcloud_32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("wordcloud_32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
