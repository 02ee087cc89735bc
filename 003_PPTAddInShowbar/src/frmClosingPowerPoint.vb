''' <summary>
''' Keeps a single shared instance of this form, creating it on the first ShowForm call and then
''' only showing or hiding it, and centers it through Centering.CenterToPowerPoint on load;
''' InstanceHandle and DeleteForm expect ShowForm to have run first, since the instance starts as
''' Nothing.
''' </summary>
Public Class frmClosingPowerPoint

#Region "m_ catalogs"
    'Form instance
    Private Shared oInstance As frmClosingPowerPoint
#End Region

#Region "Class Interface"
    Public Shared Function InstanceHandle() As IntPtr
        Return oInstance.Handle
    End Function

    Public Shared Sub ShowForm()
        If oInstance Is Nothing Then
            oInstance = New frmClosingPowerPoint()
        End If
        oInstance.Show()
    End Sub

    Public Shared Sub DeleteForm()
        oInstance.Hide()
    End Sub

#End Region

    Private Sub frmClosingPowerPoint_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Centering.CenterToPowerPoint(Me)
    End Sub

End Class
