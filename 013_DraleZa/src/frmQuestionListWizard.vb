Public Class frmQuestionListWizard

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
    End Sub

    ''' <summary>
    ''' Reads and writes the wizard control's setting directly; the form keeps no copy.
    ''' </summary>
    Public Property QuestionListDirectory() As String
        Get
            Return TtQuestionListWizard1.QuestionListDirectory
        End Get
        Set(ByVal value As String)
            TtQuestionListWizard1.QuestionListDirectory = value
        End Set
    End Property

    Private Sub frmQuestionListWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'this call will toggle the display of the studentsettings or not.
        'This is showing based on whether or not firstname/lastname/id are being
        'imported from or not imported from the list.
        TtQuestionListWizard1.ToggleTemplateSettings(g_oSettings.ShowQuestionListWizardSettings)
    End Sub

    Private Sub TtQuestionListWizard1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TtQuestionListWizard1.SizeChanged
        ' The border (Size - ClientSize) is added to the wizard size, so a 600x450 wizard with a
        ' 16x39 border gives a 616x489 form whose client area fits the wizard exactly.
        Size = TtQuestionListWizard1.Size + Size - ClientSize
    End Sub
End Class
