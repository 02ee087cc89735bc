''' <summary>
''' Lays out a container's children in two passes. The first pass pins each
''' TTExpandingPanel.TTExpandingButton to the top and numbers its tab index, and collects the other
''' visible controls in reverse order. The second pass stacks those controls below the button. A
''' control whose Left lies beyond the previous control's right edge joins that row and is
''' vertically centred on the row's tallest member. Otherwise it starts a new row Seperator pixels
''' lower. Tab indexes continue in placement order.
''' </summary>
Public Class TTExpandingPanelLayout
    Inherits Layout.LayoutEngine

    Public Shared ReadOnly Seperator As Integer = 5


    Public Overrides Function Layout(ByVal container As Object, ByVal layoutEventArgs As LayoutEventArgs) As Boolean

        Dim otherControls As New List(Of Control)
        Dim controlHeight = 0
        Dim controlIndex = 0
        Dim x As Integer
        For Each c As Control In container.Controls
            If TypeOf c Is TTExpandingPanel.TTExpandingButton Then
                c.Top = 0
                c.TabIndex = controlIndex
                controlHeight = c.Height + Seperator
                controlIndex += 1
            ElseIf c.Visible Then
                ' Insert(0) reverses the Controls order, so the last control in the collection is
                ' placed first.
                otherControls.Insert(0, c)
            End If
        Next

        ' Starting at the container width, and the lastControl check below, keep the first control
        ' off the same-row branch.
        x = container.width

        Dim lastControl As Control = Nothing
        Dim rowTop = 0
        Dim rowHeight = 0
        Dim rowControls As New List(Of Control)
        For Each c As Control In otherControls
            If lastControl IsNot Nothing AndAlso c.Left > x Then
                If rowHeight >= c.Height Then
                    ' Centred on the tallest control in the row: heights 30 and 20 give an offset of
                    ' 5.
                    c.Top = rowTop + (rowHeight - c.Height) / 2
                    x = c.Left + c.Width
                Else
                    c.Top = rowTop
                    rowHeight = c.Height
                    ' A taller newcomer raises the row height, so the next row starts below it and
                    ' the earlier row members are re-centred. Halves are rounded when assigned to
                    ' Top: 31 minus 20 gives 5.5, which becomes 6.
                    controlHeight = c.Top + c.Height + Seperator
                    For Each r As Control In rowControls
                        r.Top = rowTop + (rowHeight - r.Height) / 2
                    Next
                    x = c.Left + c.Width
                End If
            Else
                rowTop = controlHeight
                rowHeight = c.Height
                rowControls.Clear()
                c.Top = controlHeight
                x = c.Left + c.Width
                controlHeight += c.Height + Seperator
            End If
            rowControls.Add(c)
            c.TabIndex = controlIndex
            controlIndex += 1
            lastControl = c
        Next

        Return True
    End Function

End Class
