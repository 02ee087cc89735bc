Partial Public Class TTQuestionSettings
    Inherits System.Windows.Forms.UserControl

End Class
