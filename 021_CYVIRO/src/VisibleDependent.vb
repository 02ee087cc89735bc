' Shows or hides a list of controls when a checkbox toggles, and moves them and resizes the
' checkbox's parent to make or remove room. On checking, the shift is the distance from the
' checkbox top down to the lowest registered control top. That shift is stored so that unchecking
' takes back the same amount.
Imports System.Windows.Forms

Public Class VisibleDependent

    Private WithEvents _MasterControl As CheckBox
    Private _Controls As New List(Of Control)
    ''' <summary>
    ''' Seeded from the checkbox in the constructor, so an event only acts when the state differs
    ''' from the last one handled.
    ''' </summary>
    Private _LastChecked As Boolean = False
    ''' <summary>
    ''' Null until the first check, so an uncheck before then falls back to the lowest control top.
    ''' </summary>
    Private _AppliedShift As Integer? = Nothing

    Public Sub New(ByVal MasterControl As CheckBox)
        _MasterControl = MasterControl
        _LastChecked = _MasterControl.Checked
    End Sub

    Private Sub AddControl(ByVal newControl As Control)
        _Controls.Add(newControl)
    End Sub

    Private Sub _MasterControl_CheckedChanged(sender As Object, e As EventArgs) Handles _MasterControl.CheckedChanged

        If _LastChecked <> _MasterControl.Checked Then
            _LastChecked = _MasterControl.Checked

            Dim oControl As Control
            Dim iPos As Integer = _MasterControl.Top
            If _LastChecked Then
                For Each oControl In _Controls
                    oControl.Visible = _MasterControl.Checked
                    If iPos < oControl.Top Then iPos = oControl.Top
                Next
                ' Example: checkbox Top 10 and controls at 40 and 70 give iPos 70 and a shift of
                ' 60, so both controls move down 60 and the parent grows 60.
                _AppliedShift = iPos - _MasterControl.Top
                For Each oControl In _Controls
                    If _Controls.Contains(oControl) Then
                        If oControl.Top > _MasterControl.Top Then oControl.Top += (iPos - _MasterControl.Top)
                    End If
                Next
                _MasterControl.Parent.Height += (iPos - _MasterControl.Top)
            Else
                For Each oControl In _Controls
                    oControl.Visible = _MasterControl.Checked
                    If iPos < oControl.Top Then iPos = oControl.Top
                Next
                ' The stored shift is reused because the tops have already moved by it, and
                ' recomputing from them would overshoot.
                If _AppliedShift.HasValue Then iPos = _MasterControl.Top + _AppliedShift.Value
                For Each oControl In _Controls
                    If _Controls.Contains(oControl) Then
                        If oControl.Top > _MasterControl.Top Then oControl.Top -= (iPos - _MasterControl.Top)
                    End If
                Next
                _MasterControl.Parent.Height -= (iPos - _MasterControl.Top)
            End If
        End If
    End Sub
End Class
