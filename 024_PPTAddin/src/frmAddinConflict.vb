' Asked when an older version of the add-in is also connected: which of the two to keep.
Public Class frmAddinConflict
    Inherits System.Windows.Forms.Form

    Public Enum TpVersion
        NONE
        NEWTP
        OLDTP
    End Enum

    ''' <summary>
    ''' This stays NONE if the dialog is closed without pressing either button, so callers must
    ''' handle a third outcome besides the two choices.
    ''' </summary>
    Public _tpLaunchVersion As TpVersion = TpVersion.NONE

    Public Sub New()
        Text = My.Application.Info.ProductName
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(420, 120)
        Dim lblText As New Label With {.Text = "An older version of the " & My.Application.Info.ProductName & " add-in is also loaded. Which one should run?", .Location = New Point(12, 12), .Size = New Size(396, 56)}
        Dim btnNew As New Button With {.Text = "This version", .Location = New Point(12, 80), .Size = New Size(190, 28)}
        Dim btnOld As New Button With {.Text = "The older version", .Location = New Point(218, 80), .Size = New Size(190, 28)}
        ' Both buttons go through Choose, which records the choice and then closes the dialog.
        AddHandler btnNew.Click, Sub() Choose(TpVersion.NEWTP)
        AddHandler btnOld.Click, Sub() Choose(TpVersion.OLDTP)
        Controls.AddRange({lblText, btnNew, btnOld})
    End Sub

    Private Sub Choose(ByVal eVersion As TpVersion)
        _tpLaunchVersion = eVersion
        ' Setting DialogResult closes the modal form. Either button gives OK, so the choice itself
        ' must be read from _tpLaunchVersion.
        DialogResult = DialogResult.OK
    End Sub
End Class
