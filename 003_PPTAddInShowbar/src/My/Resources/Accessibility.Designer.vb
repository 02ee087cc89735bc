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
                    resourceMan = New Global.System.Resources.ResourceManager("PPTAddInShowbar.Accessibility", GetType(Accessibility).Assembly)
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

        Friend Shared ReadOnly Property MeanIs() As String
            Get
                Return ResourceManager.GetString("MeanIs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MedianIs() As String
            Get
                Return ResourceManager.GetString("MedianIs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoStatus() As String
            Get
                Return ResourceManager.GetString("NoStatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StandardDeviationIs() As String
            Get
                Return ResourceManager.GetString("StandardDeviationIs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VarianceIs() As String
            Get
                Return ResourceManager.GetString("VarianceIs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property XofYResponses() As String
            Get
                Return ResourceManager.GetString("XofYResponses", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property XResponses() As String
            Get
                Return ResourceManager.GetString("XResponses", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property XSecondsRemaining() As String
            Get
                Return ResourceManager.GetString("XSecondsRemaining", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
