' Stand-in for the slide program's interop shapes (Microsoft.Office.Interop.PowerPoint): shapes, groups, pictures,
' tables, text frames and text ranges, kept in memory and drawn by Slide.Render.
Imports System.Drawing
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    Public Class Shapes
        Inherits InMemoryCollection(Of Shape)
        Friend ReadOnly Slide As Slide
        Friend Sub New(s As Slide)
            Slide = s
        End Sub

        Friend Function NewShape(type As MsoShapeType, left As Single, top As Single, width As Single, height As Single, Optional name As String = Nothing) As Shape
            Dim sh As New Shape(Slide, type) With {.Left = left, .Top = top, .Width = width, .Height = height}
            ' Default names come from the shape type, for example "AutoShape 5", whereas
            ' PowerPoint names an autoshape after its geometry, such as "Rectangle 5".
            sh.Name = If(name, type.ToString().Substring(3) & " " & sh.Id)
            List.Add(sh)
            Slide.Pres.Saved = MsoTriState.msoFalse
            Return sh
        End Function

        Public Function AddShape(Type As MsoAutoShapeType, Left As Single, Top As Single, Width As Single, Height As Single) As Shape
            Dim sh = NewShape(MsoShapeType.msoAutoShape, Left, Top, Width, Height)
            sh.AutoShapeType = Type
            sh.Fill.Visible = MsoTriState.msoTrue
            sh.Line.Visible = MsoTriState.msoTrue
            Return sh
        End Function

        Public Function AddTextbox(Orientation As MsoTextOrientation, Left As Single, Top As Single, Width As Single, Height As Single) As Shape
            Return NewShape(MsoShapeType.msoTextBox, Left, Top, Width, Height)
        End Function

        Public Function AddLine(BeginX As Single, BeginY As Single, EndX As Single, EndY As Single) As Shape
            Dim sh = NewShape(MsoShapeType.msoLine, BeginX, BeginY, EndX - BeginX, EndY - BeginY)
            sh.Line.Visible = MsoTriState.msoTrue
            Return sh
        End Function

        ''' <summary>Width or height -1 takes the picture's own size (pixels at 96 dpi, in points).</summary>
        Public Function AddPicture(FileName As String, LinkToFile As MsoTriState, SaveWithDocument As MsoTriState, Left As Single, Top As Single, Optional Width As Single = -1, Optional Height As Single = -1) As Shape
            Dim img As Image
            Using fs = IO.File.OpenRead(FileName), src = Image.FromStream(fs)
                img = New Bitmap(src)
            End Using
            If Width < 0 Then Width = img.Width * 0.75F
            If Height < 0 Then Height = img.Height * 0.75F
            Dim sh = NewShape(MsoShapeType.msoPicture, Left, Top, Width, Height)
            sh.Picture = img
            Return sh
        End Function

        Public Function AddTable(NumRows As Integer, NumColumns As Integer, Optional Left As Single = 50, Optional Top As Single = 100, Optional Width As Single = 600, Optional Height As Single = 50) As Shape
            Dim sh = NewShape(MsoShapeType.msoTable, Left, Top, Width, Height)
            sh.Table = New Table(sh, NumRows, NumColumns)
            Return sh
        End Function

        ''' <summary>Only an MS Graph chart can be embedded; its chart object is held in OLEFormat.Object.</summary>
        Public Function AddOLEObject(Left As Single, Top As Single, Width As Single, Height As Single, ClassName As String, FileName As String, DisplayAsIcon As MsoTriState, IconFileName As String, IconIndex As Integer, IconLabel As String, Link As MsoTriState) As Shape
            Dim sh = NewShape(MsoShapeType.msoEmbeddedOLEObject, Left, Top, Width, Height)
            sh.OLEFormat = New OLEFormat With {.ProgID = ClassName, .Object = New Graph.Chart()}
            Return sh
        End Function

        ''' <summary>Title and body placeholders take the layout's usual places; -1 keeps the default.</summary>
        Public Function AddPlaceholder(Type As PpPlaceholderType, Optional Left As Single = -1, Optional Top As Single = -1, Optional Width As Single = -1, Optional Height As Single = -1) As Shape
            ' A new placeholder is always added here, whereas PowerPoint's AddPlaceholder only
            ' restores a placeholder that was deleted from the layout and raises an error
            ' otherwise.
            Dim w = Slide.Pres.PageSetup.SlideWidth, h = Slide.Pres.PageSetup.SlideHeight
            Dim isTitle = Type = PpPlaceholderType.ppPlaceholderTitle OrElse Type = PpPlaceholderType.ppPlaceholderCenterTitle
            Dim sh = NewShape(MsoShapeType.msoPlaceholder, If(Left < 0, w * 0.07F, Left), If(Top < 0, If(isTitle, h * 0.05F, h * 0.25F), Top),
                              If(Width < 0, w * 0.86F, Width), If(Height < 0, If(isTitle, h * 0.17F, h * 0.65F), Height),
                              If(isTitle, "Title ", "Content Placeholder ") & (List.Count + 1))
            sh.PlaceholderFormat = New PlaceholderFormat With {.Type = Type}
            sh.TextFrame.TextRange.Font.Size = If(isTitle, 44, 28)
            If Not isTitle Then sh.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletUnnumbered
            Return sh
        End Function

        Public ReadOnly Property Placeholders As InMemoryCollection(Of Shape)
            Get
                Dim c As New InMemoryCollection(Of Shape)
                c.List.AddRange(List.Where(Function(s) s.Type = MsoShapeType.msoPlaceholder))
                Return c
            End Get
        End Property

        ''' <summary>Index is a name or number, or an array of them.</summary>
        Public Function Range(Index As Object) As ShapeRange
            Dim r As New ShapeRange(Slide)
            For Each n In If(TypeOf Index Is Array, CType(Index, IEnumerable), {Index})
                r.List.Add(Item(n))
            Next
            Return r
        End Function

        Public Function BuildFreeform(EditingType As MsoEditingType, X1 As Single, Y1 As Single) As FreeformBuilder
            Return New FreeformBuilder(Me, X1, Y1)
        End Function
    End Class

    Public Class FreeformBuilder
        Private ReadOnly shapes As Shapes
        Private ReadOnly points As New List(Of PointF)
        Friend Sub New(s As Shapes, x As Single, y As Single)
            shapes = s
            points.Add(New PointF(x, y))
        End Sub
        Public Sub AddNodes(SegmentType As MsoSegmentType, EditingType As MsoEditingType, X1 As Single, Y1 As Single, Optional X2 As Single = 0, Optional Y2 As Single = 0, Optional X3 As Single = 0, Optional Y3 As Single = 0)
            ' The segment type and the control points X2 to X3 are ignored. Only end points are
            ' kept, so the freeform becomes its bounding box and is drawn as a rectangle, not as
            ' PowerPoint's curved path.
            points.Add(New PointF(X1, Y1))
        End Sub
        Public Function ConvertToShape() As Shape
            Dim l = points.Min(Function(p) p.X), t = points.Min(Function(p) p.Y)
            Dim sh = shapes.NewShape(MsoShapeType.msoFreeform, l, t, points.Max(Function(p) p.X) - l, points.Max(Function(p) p.Y) - t)
            sh.Fill.Visible = MsoTriState.msoTrue
            Return sh
        End Function
    End Class

    ''' <summary>Shapes picked by name; Group puts them into one group shape.</summary>
    Public Class ShapeRange
        Inherits InMemoryCollection(Of Shape)
        Private ReadOnly slide As Slide
        Friend Sub New(s As Slide)
            slide = s
        End Sub
        Public Function Group() As Shape
            ' A range with one shape still becomes a group here, whereas PowerPoint requires at
            ' least two shapes to group.
            Dim l = List.Min(Function(s) s.Left), t = List.Min(Function(s) s.Top)
            Dim g = slide.Shapes.NewShape(MsoShapeType.msoGroup, l, t, List.Max(Function(s) s.Left + s.Width) - l, List.Max(Function(s) s.Top + s.Height) - t)
            For Each s In List
                slide.Shapes.List.Remove(s)
                s.ParentShape = g
                g.GroupItems.List.Add(s)
            Next
            Return g
        End Function
        Public Sub [Select]()
            If slide.Pres.App.ActiveWindow IsNot Nothing Then slide.Pres.App.ActiveWindow.Selection.SetShapes(slide, List.ToArray())
        End Sub
    End Class

    Public Class Shape
        Friend ReadOnly Slide As Slide
        Friend ParentShape As Shape
        Friend Picture As Image
        Private _left, _top As Single
        Public Property Name As String
        Public ReadOnly Property Id As Integer
        Public ReadOnly Property Type As MsoShapeType
        Friend AutoShapeType As MsoAutoShapeType
        Public Property Width As Single
        Public Property Height As Single
        Public Property Visible As MsoTriState = MsoTriState.msoTrue
        Public Property Rotation As Single
        Public Property LockAspectRatio As MsoTriState
        Public Property Title As String
        Public ReadOnly Property Tags As New Tags
        Public ReadOnly Property Fill As New FillFormat
        Public ReadOnly Property Line As New LineFormat
        Public ReadOnly Property Shadow As New ShadowFormat
        Public ReadOnly Property TextEffect As New TextEffectFormat
        Public ReadOnly Property Adjustments As New Adjustments
        Public ReadOnly Property GroupItems As New InMemoryCollection(Of Shape)
        Public ReadOnly Property TextFrame As TextFrame
        Public ReadOnly Property TextFrame2 As TextFrame2
        Public Property Table As Table
        Public Property OLEFormat As OLEFormat
        Public Property PlaceholderFormat As PlaceholderFormat
        ''' <summary>The stand-in makes no chart shapes of its own kind, so this stays Nothing.</summary>
        Public ReadOnly Property Chart As Chart
        Public ReadOnly Property AnimationSettings As New AnimationSettings(Me)

        Friend Sub New(s As Slide, t As MsoShapeType)
            Slide = s
            Type = t
            Id = s.Pres.NextShapeId
            s.Pres.NextShapeId += 1
            TextFrame = New TextFrame(Me)
            TextFrame2 = New TextFrame2(TextFrame)
        End Sub

        ''' <summary>Moving a group moves the shapes in it.</summary>
        Public Property Left As Single
            Get
                Return _left
            End Get
            Set(value As Single)
                For Each s In GroupItems.List
                    s.Left += value - _left
                Next
                _left = value
            End Set
        End Property
        Public Property Top As Single
            Get
                Return _top
            End Get
            Set(value As Single)
                For Each s In GroupItems.List
                    s.Top += value - _top
                Next
                _top = value
            End Set
        End Property

        Public ReadOnly Property HasTextFrame As MsoTriState
            Get
                Return If(Type = MsoShapeType.msoGroup OrElse Type = MsoShapeType.msoPicture OrElse Type = MsoShapeType.msoTable OrElse Type = MsoShapeType.msoLine OrElse Type = MsoShapeType.msoEmbeddedOLEObject, MsoTriState.msoFalse, MsoTriState.msoTrue)
            End Get
        End Property
        Public ReadOnly Property HasTable As MsoTriState
            Get
                Return If(Table Is Nothing, MsoTriState.msoFalse, MsoTriState.msoTrue)
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return If(CObj(ParentShape), Slide)
            End Get
        End Property
        Private ReadOnly Property Owner As List(Of Shape)
            Get
                Return If(ParentShape Is Nothing, Slide.Shapes.List, ParentShape.GroupItems.List)
            End Get
        End Property
        Public ReadOnly Property ZOrderPosition As Integer
            Get
                Return Owner.IndexOf(Me) + 1
            End Get
        End Property

        Public Sub ZOrder(ZOrderCmd As MsoZOrderCmd)
            Dim l = Owner, i = l.IndexOf(Me)
            l.RemoveAt(i)
            Select Case ZOrderCmd
                Case MsoZOrderCmd.msoBringToFront : l.Add(Me)
                Case MsoZOrderCmd.msoSendToBack : l.Insert(0, Me)
                Case MsoZOrderCmd.msoBringForward : l.Insert(Math.Min(i + 1, l.Count), Me)
                Case Else : l.Insert(Math.Max(i - 1, 0), Me)
            End Select
        End Sub
        Public Sub IncrementLeft(Increment As Single)
            Left += Increment
        End Sub
        Public Sub IncrementTop(Increment As Single)
            Top += Increment
        End Sub
        Public Sub Delete()
            Owner.Remove(Me)
            For Each e In Slide.TimeLine.MainSequence.List.Where(Function(x) x.Shape Is Me).ToList()
                e.Delete()
            Next
        End Sub
        ''' <summary>A picture goes to the clipboard as an image, other shapes as their text.</summary>
        Public Sub Copy()
            If Picture IsNot Nothing Then System.Windows.Forms.Clipboard.SetImage(Picture) Else System.Windows.Forms.Clipboard.SetText(TextFrame.Text & " ")
        End Sub
        Friend Function CopyTo(target As Shapes) As Shape
            Dim c = target.NewShape(Type, Left, Top, Width, Height, Name)
            c.AutoShapeType = AutoShapeType : c.Visible = Visible : c.Rotation = Rotation : c.Picture = Picture
            c.Table = Table : c.OLEFormat = OLEFormat : c.PlaceholderFormat = PlaceholderFormat
            c.Fill.Visible = Fill.Visible : c.Fill.ForeColor.RGB = Fill.ForeColor.RGB : c.Fill.PictureFile = Fill.PictureFile : c.Fill.Picture = Fill.Picture : c.Line.Visible = Line.Visible
            c.TextFrame.Text = TextFrame.Text : c.TextFrame.SharedFont.Size = TextFrame.SharedFont.Size
            c.TextFrame.SharedFormat.Bullet.Type = TextFrame.SharedFormat.Bullet.Type : c.TextFrame.SharedFormat.Bullet.Style = TextFrame.SharedFormat.Bullet.Style
            Tags.CopyTo(c.Tags)
            For Each g In GroupItems.List
                Dim gc = g.CopyTo(target)
                target.List.Remove(gc)
                gc.ParentShape = c
                c.GroupItems.List.Add(gc)
            Next
            Return c
        End Function

        Friend Sub Draw(g As Graphics)
            If Visible = MsoTriState.msoFalse Then Return
            Dim r As New RectangleF(Left, Top, Width, Height)
            If Fill.Visible <> MsoTriState.msoFalse AndAlso Picture Is Nothing AndAlso Table Is Nothing Then
                Using b As New SolidBrush(Color.FromArgb(CInt(255 * (1 - Fill.Transparency)), ColorTranslator.FromOle(Fill.ForeColor.RGB)))
                    ' Every shape except an oval is filled as a rectangle, and Rotation is
                    ' ignored, whereas PowerPoint draws each shape's actual geometry rotated.
                    If AutoShapeType = MsoAutoShapeType.msoShapeOval Then g.FillEllipse(b, r) Else g.FillRectangle(b, r)
                End Using
            End If
            If Fill.Picture IsNot Nothing Then g.DrawImage(Fill.Picture, r)
            If Picture IsNot Nothing Then g.DrawImage(Picture, r)
            If Line.Visible <> MsoTriState.msoFalse AndAlso Type <> MsoShapeType.msoTextBox AndAlso Type <> MsoShapeType.msoPlaceholder Then
                Using p As New Pen(ColorTranslator.FromOle(Line.ForeColor.RGB), Math.Max(Line.Weight, 0.5F))
                    If Type = MsoShapeType.msoLine Then g.DrawLine(p, Left, Top, Left + Width, Top + Height) Else g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height)
                End Using
            End If
            If Table IsNot Nothing Then Table.Draw(g, r)
            If HasTextFrame = MsoTriState.msoTrue AndAlso TextFrame.Text.Length > 0 Then TextFrame.Draw(g, r)
            For Each s In GroupItems.List
                s.Draw(g)
            Next
        End Sub
    End Class

    Public Class AnimationSettings
        Private ReadOnly shape As Shape
        Friend Sub New(s As Shape)
            shape = s
        End Sub
        ''' <summary>Turning animation off removes the shape's effects from the slide's timeline.</summary>
        Public Property Animate As MsoTriState
            Get
                Return If(shape.Slide.TimeLine.MainSequence.List.Any(Function(e) e.Shape Is shape), MsoTriState.msoTrue, MsoTriState.msoFalse)
            End Get
            Set(value As MsoTriState)
                ' Setting msoTrue does nothing here, whereas PowerPoint turns on a default
                ' animation for the shape.
                If value = MsoTriState.msoFalse Then shape.Slide.TimeLine.MainSequence.List.RemoveAll(Function(e) e.Shape Is shape)
            End Set
        End Property
    End Class

    Public Class ColorFormat
        Public Property RGB As Integer
        Public Property SchemeColor As PpColorSchemeIndex
    End Class

    Public Class FillFormat
        Public ReadOnly Property ForeColor As New ColorFormat With {.RGB = &HC47244}
        Public ReadOnly Property BackColor As New ColorFormat With {.RGB = &HFFFFFF}
        Public Property Visible As MsoTriState = MsoTriState.msoFalse
        Public Property Transparency As Single
        Friend PictureFile As String
        ''' <summary>The picture itself: the fill keeps it, as the slide program embeds it (callers delete the file).</summary>
        Friend Picture As Image
        Public Sub Solid()
            Visible = MsoTriState.msoTrue
        End Sub
        ''' <summary>
        ''' The gradient here, and the texture below, only make the fill visible, so such a shape is
        ''' drawn with its solid ForeColor instead of PowerPoint's gradient or texture.
        ''' </summary>
        Public Sub TwoColorGradient(Style As MsoGradientStyle, [Variant] As Integer)
            Visible = MsoTriState.msoTrue
        End Sub
        Public Sub UserPicture(PictureFile As String)
            Me.PictureFile = PictureFile
            Using img = Image.FromFile(PictureFile)
                Picture = New Bitmap(img)
            End Using
            Visible = MsoTriState.msoTrue
        End Sub
        Public Sub PresetTextured(PresetTexture As MsoPresetTexture)
            Visible = MsoTriState.msoTrue
        End Sub
    End Class

    Public Class LineFormat
        Public ReadOnly Property ForeColor As New ColorFormat
        Public ReadOnly Property BackColor As New ColorFormat With {.RGB = &HFFFFFF}
        Public Property Visible As MsoTriState = MsoTriState.msoFalse
        Public Property Weight As Single = 0.75
        Public Property DashStyle As MsoLineDashStyle = MsoLineDashStyle.msoLineSolid
        Public Property Transparency As Single
    End Class

    Public Class ShadowFormat
        Public Property Type As MsoShadowType
    End Class

    Public Class TextEffectFormat
        Public Property FontName As String = "Arial"
        Public Property FontSize As Single = 36
    End Class

    Public Class Adjustments
        Private ReadOnly values As New Dictionary(Of Integer, Single)
        Default Public Property Item(Index As Integer) As Single
            Get
                Dim v As Single
                ' An index that was never set gives 0 here, whereas PowerPoint raises an error for
                ' an index beyond the shape's adjustment count.
                values.TryGetValue(Index, v)
                Return v
            End Get
            Set(value As Single)
                values(Index) = value
            End Set
        End Property
    End Class

    Public Class OLEFormat
        Public Property [Object] As Object
        Public Property ProgID As String
    End Class

    Public Class PlaceholderFormat
        Public Property Type As PpPlaceholderType
    End Class

    Public Class Table
        Private ReadOnly owner As Shape
        Private ReadOnly cells As New List(Of List(Of Cell))
        Public ReadOnly Property Rows As New RowCollection(Me)
        Public ReadOnly Property Columns As New ColumnCollection(Me)
        Public Property TableDirection As PpDirection = PpDirection.ppDirectionLeftToRight

        Friend Sub New(s As Shape, r As Integer, c As Integer)
            owner = s
            For i = 1 To c
                Columns.List.Add(New Column With {.Width = s.Width / c})
            Next
            For i = 1 To r
                AddRow()
            Next
        End Sub
        Public Function Cell(Row As Integer, Column As Integer) As Cell
            Return cells(Row - 1)(Column - 1)
        End Function
        Friend Function AddRow() As Row
            cells.Add(Columns.List.Select(Function(c) New Cell(owner.Slide)).ToList())
            ' Each row is 25 points tall whatever the shape's Height, whereas PowerPoint divides
            ' the table height among the rows.
            Dim r As New Row With {.Height = 25}
            Rows.List.Add(r)
            Return r
        End Function
        Friend Function AddColumn() As Column
            For Each r In cells
                r.Add(New Cell(owner.Slide))
            Next
            Dim c As New Column With {.Width = 100}
            Columns.List.Add(c)
            Return c
        End Function
        Friend Sub Draw(g As Graphics, bounds As RectangleF)
            Dim y = bounds.Top
            For r = 0 To cells.Count - 1
                Dim x = bounds.Left
                For c = 0 To cells(r).Count - 1
                    Dim rc As New RectangleF(x, y, Columns.List(c).Width, Rows.List(r).Height)
                    g.DrawRectangle(Pens.Gray, rc.X, rc.Y, rc.Width, rc.Height)
                    cells(r)(c).Shape.TextFrame.Draw(g, rc)
                    x += rc.Width
                Next
                y += Rows.List(r).Height
            Next
        End Sub
    End Class

    Public Class Cell
        Inherits CellRange
        Public ReadOnly Property Shape As Shape
        Friend Sub New(s As Slide)
            Shape = New Shape(s, MsoShapeType.msoTextBox)
        End Sub
    End Class

    Public Class Row
        Public Property Height As Single
        Public ReadOnly Property Cells As New CellRange
    End Class

    ''' <summary>The cells of a row: their four borders (top, left, bottom, right).</summary>
    Public Class CellRange
        Public ReadOnly Property Borders As New InMemoryCollection(Of LineFormat)
        Public Sub New()
            ' Only four borders exist here, so indices 5 and 6 throw, whereas PowerPoint also has
            ' diagonal-down and diagonal-up borders.
            For i = 1 To 4
                Borders.List.Add(New LineFormat)
            Next
        End Sub
    End Class

    Public Class Column
        Public Property Width As Single
    End Class

    Public Class RowCollection
        Inherits InMemoryCollection(Of Row)
        Private ReadOnly table As Table
        Friend Sub New(t As Table)
            table = t
        End Sub
        Public Function Add(Optional BeforeRow As Integer = -1) As Row
            ' BeforeRow is ignored and the row is always appended, whereas PowerPoint inserts it
            ' before the given row.
            Return table.AddRow()
        End Function
    End Class

    Public Class ColumnCollection
        Inherits InMemoryCollection(Of Column)
        Private ReadOnly table As Table
        Friend Sub New(t As Table)
            table = t
        End Sub
        Public Function Add(Optional BeforeColumn As Integer = -1) As Column
            ' BeforeColumn is ignored and the column is always appended, with a fixed width of
            ' 100, whereas PowerPoint inserts it before the given column.
            Return table.AddColumn()
        End Function
    End Class

End Namespace
