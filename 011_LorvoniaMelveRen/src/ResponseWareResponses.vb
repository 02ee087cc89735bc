' Defines plain result types for chart values, participant events and result sets.
' RWChartDataValue holds either a count or a percent, with a color and a label. The constructor
' used sets PercentBased to say which value is meaningful. RWResults collects these values.
' RWParticipantEventInfo pairs an event type string with the device that raised it.
Imports System.Collections.Generic

Public Class RWChartDataValue
    ''' <summary>
    ''' Only one of _count and _percent is set by any constructor. The other keeps its default of 0,
    ''' and _percentBased tells them apart.
    ''' </summary>
    Private _count As Integer
    Private _percent As Double
    ''' <summary>
    ''' The color is a list of integers, which the RGB constructors fill as [R,G,B].
    ''' </summary>
    Private _color As List(Of Integer)
    Private _label As String
    Private _percentBased As Boolean


    Public ReadOnly Property Count As Integer
        Get
            Return Me._count
        End Get
    End Property

    Public ReadOnly Property Percent As Double
        Get
            Return Me._percent
        End Get
    End Property

    Public ReadOnly Property PercentBased As Boolean
        Get
            Return Me._percentBased
        End Get
    End Property

    Public ReadOnly Property Color As List(Of Integer)
        Get
            Return Me._color
        End Get
    End Property

    Public ReadOnly Property Label As String
        Get
            Return Me._label
        End Get
    End Property

    ''' <summary>
    ''' Outside code cannot call this constructor. It leaves count, percent, label and the
    ''' PercentBased flag at their defaults and starts an empty color list.
    ''' </summary>
    Private Sub New()
        Me._color = New List(Of Integer)
    End Sub

    ''' <summary>
    ''' The caller's list is stored by reference, so later changes to it show through Color.
    ''' </summary>
    Public Sub New(count As Integer, color As List(Of Integer), label As String)
        Me._count = count
        Me._color = color
        Me._label = label
        _percentBased = False
    End Sub

    ''' <summary>
    ''' For example, New(5, 255, 0, 0, "A") gives Count 5, Color [255,0,0], Percent 0 and
    ''' PercentBased False.
    ''' </summary>
    Public Sub New(count As Integer, colorR As Integer, colorG As Integer, colorB As Integer, label As String)
        Me._count = count
        Me._color = New List(Of Integer)
        Me._color.Add(colorR)
        Me._color.Add(colorG)
        Me._color.Add(colorB)
        Me._label = label
        _percentBased = False
    End Sub

    ''' <summary>
    ''' Overloads are picked by the type of the first argument. New(5, list, "x") is count-based,
    ''' and New(5.0, list, "x") is percent-based with Count left at 0.
    ''' </summary>
    Public Sub New(percent As Double, color As List(Of Integer), label As String)
        Me._percent = percent
        Me._color = color
        Me._label = label
        _percentBased = True
    End Sub

    Public Sub New(percent As Double, colorR As Integer, colorG As Integer, colorB As Integer, label As String)
        Me._percent = percent
        Me._color = New List(Of Integer)
        Me._color.Add(colorR)
        Me._color.Add(colorG)
        Me._color.Add(colorB)
        Me._label = label
        _percentBased = True
    End Sub

End Class

Public Class RWParticipantEventInfo
    ''' <summary>
    ''' These constants are the known EventType values.
    ''' </summary>
    Public Const JOINED_SESSION As String = "JOINED_SESSION"
    Public Const REJOINED_SESSION As String = "REJOINED_SESSION"
    Public Const LEFT_SESSION As String = "LEFT_SESSION"
    Public Const EXITED_APPLICATION As String = "EXITED_APPLICATION"
    Public Const REENTERED_APPLICATION As String = "REENTERED_APPLICATION"
    Public Const RECOVERED_TEST As String = "RECOVERED_TEST"

    ''' <summary>
    ''' The two-argument form leaves DeviceType, AppVersion and DeviceOsVersion as Nothing.
    ''' </summary>
    Public Sub New(type As String, deviceId As String)
        EventType = type
        Me.DeviceId = deviceId
    End Sub
    Public Sub New(type As String, deviceId As String, deviceType As String, appVersion As String, deviceOsVersion As String)
        EventType = type
        Me.DeviceId = deviceId
        Me.DeviceType = deviceType
        Me.AppVersion = appVersion
        Me.DeviceOsVersion = deviceOsVersion
    End Sub
    Public Property EventType As String = Nothing
    Public Property DeviceId As String = Nothing
    Public Property DeviceType As String = Nothing
    Public Property AppVersion As String = Nothing
    Public Property DeviceOsVersion As String = Nothing
End Class

Public Class RWResults
    ''' <summary>
    ''' Values starts as an empty list, so ValueCount is 0 until values are added. Setting Values to
    ''' Nothing makes ValueCount throw NullReferenceException.
    ''' </summary>
    Public Property Values As List(Of RWChartDataValue) = New List(Of RWChartDataValue)

    Public ReadOnly Property ValueCount As Integer
        Get
            Return Values.Count
        End Get
    End Property

End Class
