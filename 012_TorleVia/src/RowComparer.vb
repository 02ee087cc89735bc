Imports System
Imports System.Collections
Imports System.Windows.Forms

''' <summary>
''' Creates the column sort comparator object for datagridviews.
''' </summary>
Public Class RowComparer
    Implements IComparer

    ' Tracks the sort order for the column.
    Private sortOrderModifier As Integer = 1
    ''' <summary>
    ''' Until this is set, Compare returns 0 for every pair.
    ''' </summary>
    Private iColumnIndex As Integer = -1

    ''' <summary>
    ''' The constructor sets the sort order.
    ''' </summary>
    Public Sub New(ByVal sortOrder As SortOrder)

        ' Any other value, such as None, keeps the ascending modifier of 1.
        If sortOrder = SortOrder.Descending Then
            sortOrderModifier = -1

        ElseIf sortOrder = SortOrder.Ascending Then
            sortOrderModifier = 1
        End If
    End Sub

    Public Property ColumnIndex() As Integer
        Get
            Return Me.iColumnIndex
        End Get
        Set(ByVal value As Integer)
            iColumnIndex = value
        End Set
    End Property

    ''' <summary>   
    ''' The Compare function performs the comparison between rows for sorting.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
        Implements IComparer.Compare

        Dim returnVal As Integer

        ' Column 7 is never compared: every pair returns 0 and only pending window messages
        ' are processed.
        If Me.iColumnIndex = 7 Then
            Application.DoEvents()

        ElseIf iColumnIndex >= 0 Then

            Dim row1 As DataGridViewRow = CType(x, DataGridViewRow)
            Dim row2 As DataGridViewRow = CType(y, DataGridViewRow)

            ' Try to sort based on the cells in the current column.
            returnVal = String.Compare(
                CType(row1.Cells(iColumnIndex).Tag, String),
                CType(row2.Cells(iColumnIndex).Tag, String)) * _
                    sortOrderModifier
        End If

        Return returnVal
    End Function
End Class
