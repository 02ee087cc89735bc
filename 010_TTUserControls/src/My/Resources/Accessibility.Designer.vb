Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  Strongly typed access to the part's Accessibility strings (Accessibility.resx beside this file).
    '''</summary>
    Friend Class Accessibility

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("TTUserControls.Accessibility", GetType(Accessibility).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property SecondsRemaining() As String
            Get
                Return ResourceManager.GetString("SecondsRemaining", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StartTimer() As String
            Get
                Return ResourceManager.GetString("StartTimer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StopTimer() As String
            Get
                Return ResourceManager.GetString("StopTimer", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
