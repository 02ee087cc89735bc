' Captures a shape's z-order position, bounds and tags so they can be copied onto a replacement
' shape. The constructor reads the old shape. Apply later moves the new shape one step at a time
' to the saved stacking position, then sets its bounds and adds the tags.
Imports Microsoft.Office.Interop.PowerPoint

Public Class ShapeDetails
    Public zorder As Integer
    Public top, left, height, width As Single
    Public Text As String
    Public tags As New List(Of DictionaryEntry)

    Friend Sub New(oldShape As Shape)

        zorder = oldShape.ZOrderPosition
        top = oldShape.Top
        left = oldShape.Left
        height = oldShape.Height
        width = oldShape.Width

        For tc As Integer = 1 To oldShape.Tags.Count
            tags.Add(New DictionaryEntry(oldShape.Tags.Name(tc), oldShape.Tags.Value(tc)))
        Next
    End Sub
    Friend Sub Apply(newShape As Shape)
        Dim lastZOrder As Integer

        lastZOrder = -1
        ' Each loop stops when the position matches or when a step no longer changes it, for
        ' example at the back or front of the stack, so it cannot spin forever.
        While (newShape.ZOrderPosition > zorder) AndAlso (newShape.ZOrderPosition <> lastZOrder)
            lastZOrder = newShape.ZOrderPosition
            newShape.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendBackward)
        End While

        lastZOrder = -1
        While (newShape.ZOrderPosition < zorder) AndAlso (newShape.ZOrderPosition <> lastZOrder)
            lastZOrder = newShape.ZOrderPosition
            newShape.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringForward)
        End While

        newShape.Top = top
        newShape.Left = left
        newShape.Height = height
        newShape.Width = width

        For Each tag As DictionaryEntry In tags
            newShape.Tags.Add(CStr(tag.Key), CStr(tag.Value))
        Next
    End Sub
End Class
