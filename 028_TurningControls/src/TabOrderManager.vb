''' <summary>Sets the TabIndex of every control in a container from where the controls sit, down each column or across each row.</summary>
Public Class TabOrderManager
    Public Enum TabScheme
        DownFirst
        AcrossFirst
    End Enum

    Private ReadOnly _container As Control
    Private ReadOnly _schemes As New Dictionary(Of Control, TabScheme)

    Public Sub New(ByVal container As Control)
        _container = container
    End Sub

    ''' <summary>The children of ctrl (and theirs, unless set again) follow scheme instead of the one passed to SetTabOrder.</summary>
    Public Sub SetSchemeForControl(ByVal ctrl As Control, ByVal scheme As TabScheme)
        _schemes(ctrl) = scheme
    End Sub

    Public Sub SetTabOrder(ByVal scheme As TabScheme)
        SetTabOrder(_container, scheme)
    End Sub

    Private Sub SetTabOrder(ByVal parent As Control, ByVal scheme As TabScheme)
        If _schemes.ContainsKey(parent) Then scheme = _schemes(parent)
        Dim ordered As List(Of Control)
        If scheme = TabScheme.AcrossFirst Then
            ordered = parent.Controls.Cast(Of Control).OrderBy(Function(c) c.Top).ThenBy(Function(c) c.Left).ToList()
        Else
            ordered = parent.Controls.Cast(Of Control).OrderBy(Function(c) c.Left).ThenBy(Function(c) c.Top).ToList()
        End If
        For i = 0 To ordered.Count - 1
            ordered(i).TabIndex = i
            SetTabOrder(ordered(i), scheme)
        Next
    End Sub
End Class
