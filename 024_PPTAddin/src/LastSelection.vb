' Holds a record of a PowerPoint selection: its selection type, plus lists of slide indexes and
' shape names. The constructor creates both lists empty so callers can add to them without a null
' check.
Imports Microsoft.Office.Interop

Public Class LastSelection
    ''' <summary>
    ''' Both lists start empty rather than Nothing, so a new instance can be filled with Add
    ''' straight away.
    ''' </summary>
    Public Sub New()
        Me.SlideIndexes = New List(Of Integer)
        Me.ShapeNames = New List(Of String)
    End Sub
    Private _SelectionType As PowerPoint.PpSelectionType
    Public Property SelectionType() As PowerPoint.PpSelectionType
        Get
            Return _SelectionType
        End Get
        Set(ByVal value As PowerPoint.PpSelectionType)
            _SelectionType = value
        End Set
    End Property
    Private _SlideIndexes As List(Of Integer)
    Public Property SlideIndexes() As List(Of Integer)
        Get
            Return _SlideIndexes
        End Get
        Set(ByVal value As List(Of Integer))
            _SlideIndexes = value
        End Set
    End Property
    Private _ShapeNames As List(Of String)
    Public Property ShapeNames() As List(Of String)
        Get
            Return _ShapeNames
        End Get
        Set(ByVal value As List(Of String))
            _ShapeNames = value
        End Set
    End Property

End Class
