' Integer-typed AnimatedProperty: setValue converts with CInt, which rounds fractional values and
' throws outside Integer range, then invokes the reflected setter.
Namespace Animation.Property
    Public Class IntegerProperty
        Inherits AnimatedProperty

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overrides Sub setValue(ByVal newValue)
            Dim param = CInt(newValue)
            Dim x() As Object = {param}
            setMethod.Invoke(targetObject, x) 'invoke
        End Sub

        Public Overrides Function getValue()
            Return getMethod.Invoke(targetObject, Nothing)
        End Function

    End Class
End Namespace
