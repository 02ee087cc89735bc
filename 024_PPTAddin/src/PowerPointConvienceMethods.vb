' Runs PowerPoint calls that need a release newer than 2007, setting a shape title or starting an
' undo entry, and skips them when PowerPointVersion is not above POWERPOINT2007.
Imports Microsoft.Office
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Public Module PowerPointConvienceMethods

    Public Sub PPSetShapeTitle(shape As PowerPoint.Shape, title As String)
        If (PowerPointVersion > POWERPOINT2007) Then
            shape.Title = title
        End If
    End Sub

    Friend Sub PPStartNewUndoEntry()
        If (PowerPointVersion > POWERPOINT2007) Then
            PPApp.StartNewUndoEntry()
        End If
    End Sub

End Module
