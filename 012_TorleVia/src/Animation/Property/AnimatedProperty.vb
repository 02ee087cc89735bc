' Base for the values the Animator reads and writes on another object's property by reflection.
' Subclasses implement getValue and setValue with the getter and setter MethodInfo that this class
' looks up when targetObject is assigned.
Imports System.Reflection

Namespace Animation.Property
    Public MustInherit Class AnimatedProperty
        Public MustOverride Function getValue()
        Public MustOverride Sub setValue(ByVal newValue)

        Private _targetObject
        Private _propertyName As String
        Private _type As Type
        Private _setMethod As MethodInfo
        Private _getMethod As MethodInfo

        Public Sub New()

        End Sub

        Public Sub New(ByVal newTargetObject As Object, ByVal newPropertyName As String)
            propertyName = newPropertyName
            targetObject = newTargetObject
        End Sub

        ''' <summary>
        ''' The lookup uses the current propertyName, so propertyName must be set before
        ''' targetObject, as the two-argument constructor does; if the type has no such property,
        ''' GetProperty returns Nothing and the next call throws.
        ''' </summary>
        Public Property targetObject
            Get
                Return _targetObject
            End Get
            Set(ByVal value)
                _targetObject = value
                _type = _targetObject.GetType()
                _setMethod = _type.GetProperty(propertyName).GetSetMethod()
                _getMethod = _type.GetProperty(propertyName).GetGetMethod()
            End Set
        End Property

        Protected ReadOnly Property setMethod As MethodInfo
            Get
                Return _setMethod
            End Get
        End Property

        Protected ReadOnly Property getMethod As MethodInfo
            Get
                Return _getMethod
            End Get
        End Property

        Public Property propertyName As String
            Get
                Return _propertyName
            End Get
            Set(ByVal value As String)
                _propertyName = value
            End Set
        End Property
    End Class
End Namespace
