' Holds a response count and a question count for one progress-bar cell. Instances are ordered by
' the response count alone and are formatted through ControlModule.DisplayString with the XSlashY
' resource.
Imports System

''' <summary>
''' A full class for a progress bar update.
''' </summary>
Public Class ProgressType
    Implements IComparable

    Public progress As Integer = 0
    Public count As Integer = 1

    Public Sub New(ByVal responseCount As Integer, ByVal questionCount As Integer)
        progress = responseCount
        count = questionCount
    End Sub


    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim otherObj As ProgressType = CType(obj, ProgressType)
        ' The question count plays no part in the ordering, so 3 of 5 and 3 of 10 compare as
        ' equal.
        Return Me.progress.CompareTo(otherObj.progress)
    End Function    'CompareTo

    Public Overrides Function ToString() As String
        Return ControlModule.DisplayString(My.Resources.Localization.XSlashY, progress, count)
    End Function    'ToString

End Class   'ProgressType
