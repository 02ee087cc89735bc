' Test double of the main program's results manager (013's DraleZa.frmResultsManager), which frmLMS asks to show an updated course.
Namespace Global.DraleZa
    Public Class frmResultsManager
        Inherits System.Windows.Forms.Form

        Public Shared Shown As Turning.Repository.TTCourse

        Public Sub ShowCourse(ByVal oCourse As Turning.Repository.TTCourse)
            Shown = oCourse
        End Sub
    End Class
End Namespace
