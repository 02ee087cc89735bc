' Stand-in for the slide program's interop text (Microsoft.Office.Interop.PowerPoint TextFrame/TextRange and the Office
' TextFrame2): the text of a shape split into paragraphs (carriage returns) and one line per paragraph; the font and
' paragraph format are kept per text frame.
Imports System.Drawing
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    Public Class TextFrame
        Friend ReadOnly Shape As Shape
        Friend Text As String = ""
        ''' <summary>
        ''' One font and one paragraph format serve all of the frame's text in this stub, so
        ''' formatting any range changes the whole frame, unlike PowerPoint, which keeps them per
        ''' run and per paragraph.
        ''' </summary>
        Friend ReadOnly SharedFont As New Font
        Friend ReadOnly SharedFormat As New ParagraphFormat
        Public Property AutoSize As PpAutoSize = PpAutoSize.ppAutoSizeNone
        Public Property HorizontalAnchor As MsoHorizontalAnchor = MsoHorizontalAnchor.msoAnchorNone
        Public Property VerticalAnchor As MsoVerticalAnchor = MsoVerticalAnchor.msoAnchorTop
        Friend Sub New(s As Shape)
            Shape = s
        End Sub
        Public ReadOnly Property TextRange As TextRange
            Get
                Return New TextRange(Me, 0, -1, TextUnit.Whole)
            End Get
        End Property
        Public ReadOnly Property HasText As MsoTriState
            Get
                Return If(Text.Length > 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
            End Get
        End Property
        Public Sub DeleteText()
            Text = ""
        End Sub
        Friend ReadOnly Property LineHeight As Single
            Get
                Return SharedFont.Size * 1.2F
            End Get
        End Property
        Friend Sub Draw(g As Graphics, r As RectangleF)
            Dim style = If(SharedFont.Bold <> MsoTriState.msoFalse, FontStyle.Bold, FontStyle.Regular) Or If(SharedFont.Italic <> MsoTriState.msoFalse, FontStyle.Italic, FontStyle.Regular)
            Using f As New System.Drawing.Font(SharedFont.Name, Math.Max(SharedFont.Size, 1), style, GraphicsUnit.Pixel), b As New SolidBrush(ColorTranslator.FromOle(SharedFont.Color.RGB))
                Dim fmt As New StringFormat With {.Alignment = If(SharedFormat.Alignment = PpParagraphAlignment.ppAlignCenter, StringAlignment.Center, StringAlignment.Near)}
                Dim y = r.Top + 3.6F
                For Each p In Text.Split(ChrW(13))
                    g.DrawString(p, f, b, New RectangleF(r.Left + 7.2F, y, r.Width - 14.4F, LineHeight), fmt)
                    y += LineHeight
                Next
            End Using
        End Sub
    End Class

    Friend Enum TextUnit
        Whole
        Paragraphs
        Characters
        Lines
    End Enum

    ''' <summary>A run of a text frame's text; paragraphs end with a carriage return, which belongs to them.</summary>
    Public Class TextRange
        Private ReadOnly frame As TextFrame
        Private ReadOnly unit As TextUnit
        Private offset, len As Integer

        Friend Sub New(f As TextFrame, s As Integer, l As Integer, u As TextUnit)
            frame = f
            offset = s
            len = If(l < 0, f.Text.Length - s, l)
            unit = u
        End Sub

        ''' <summary>Position of the range's first character in the frame's text, counted from 1.</summary>
        Public ReadOnly Property Start As Integer
            Get
                Return offset + 1
            End Get
        End Property

        Public Property Text As String
            Get
                Return frame.Text.Substring(offset, len)
            End Get
            Set(value As String)
                value = value.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
                frame.Text = frame.Text.Remove(offset, len).Insert(offset, value)
                len = value.Length
            End Set
        End Property

        Public ReadOnly Property Length As Integer
            Get
                Return len
            End Get
        End Property

        ''' <summary>The number of paragraphs, characters or lines this range was taken as; 1 for a plain range.</summary>
        Public ReadOnly Property Count As Integer
            Get
                Return If(unit = TextUnit.Whole, 1, Pieces(unit).Count)
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return frame.SharedFont
            End Get
        End Property

        Public ReadOnly Property ParagraphFormat As ParagraphFormat
            Get
                Return frame.SharedFormat
            End Get
        End Property

        ''' <summary>(offset, length) pairs of each paragraph or character inside this range.</summary>
        Private Function Pieces(u As TextUnit) As List(Of Integer())
            Dim result As New List(Of Integer())
            If u = TextUnit.Characters Then
                For i = offset To offset + len - 1
                    result.Add({i, 1})
                Next
                Return result
            End If
            Dim s = offset
            Do While s < offset + len
                Dim e = frame.Text.IndexOf(ChrW(13), s)
                e = If(e < 0 OrElse e >= offset + len, offset + len, e + 1)
                result.Add({s, e - s})
                s = e
            Loop
            Return result
        End Function

        ''' <summary>Both omitted: all of them; Start alone: that one; Start and Length: that many from Start.</summary>
        Private Function Part(u As TextUnit, first As Integer, count As Integer) As TextRange
            Dim p = Pieces(u)
            If first < 0 Then Return New TextRange(frame, offset, len, u)
            If count < 0 Then count = 1
            If first > p.Count Then Return New TextRange(frame, offset + len, 0, u)
            Dim last = Math.Min(first + count - 1, p.Count)
            Return New TextRange(frame, p(first - 1)(0), p(last - 1)(0) + p(last - 1)(1) - p(first - 1)(0), u)
        End Function

        Public Function Paragraphs(Optional Start As Integer = -1, Optional Length As Integer = -1) As TextRange
            Return Part(TextUnit.Paragraphs, Start, Length)
        End Function
        Public Function Characters(Optional Start As Integer = -1, Optional Length As Integer = -1) As TextRange
            Return Part(TextUnit.Characters, Start, Length)
        End Function
        ''' <summary>
        ''' Lines are the same pieces as paragraphs in this stub, with no wrapping, unlike
        ''' PowerPoint, where a long paragraph wraps into several lines.
        ''' </summary>
        Public Function Lines(Optional Start As Integer = -1, Optional Length As Integer = -1) As TextRange
            Return Part(TextUnit.Lines, Start, Length)
        End Function

        Public Function InsertAfter(Optional NewText As String = "") As TextRange
            Dim r As New TextRange(frame, offset + len, 0, TextUnit.Whole)
            r.Text = NewText
            len += r.Length
            Return r
        End Function

        Public Sub Delete()
            Text = ""
        End Sub

        Public Sub [Select]()
            Dim w = frame.Shape.Slide.Pres.App.ActiveWindow
            If w IsNot Nothing Then w.Selection.SetText(frame.Shape, Me)
        End Sub

        ''' <summary>Bounds from the line position in the frame: one line per paragraph, 1.2 times the font size high.</summary>
        Private ReadOnly Property FirstLine As Integer
            Get
                Return frame.Text.Substring(0, offset).Count(Function(c) c = ChrW(13))
            End Get
        End Property
        Public ReadOnly Property BoundLeft As Single
            Get
                Return frame.Shape.Left + 7.2F
            End Get
        End Property
        ''' <summary>
        ''' Bounds come from fixed margins and 1.2 times the font size per paragraph in this stub,
        ''' unlike PowerPoint, which measures the laid-out text. For example, a range that starts
        ''' after two carriage returns at size 18 has FirstLine 2 and LineHeight 21.6, so its top is
        ''' Top + 3.6 + 43.2 = Top + 46.8.
        ''' </summary>
        Public ReadOnly Property BoundTop As Single
            Get
                Return frame.Shape.Top + 3.6F + FirstLine * frame.LineHeight
            End Get
        End Property
        Public ReadOnly Property BoundWidth As Single
            Get
                Return frame.Shape.Width - 14.4F
            End Get
        End Property
        Public ReadOnly Property BoundHeight As Single
            Get
                Return Math.Max(1, Pieces(TextUnit.Paragraphs).Count) * frame.LineHeight
            End Get
        End Property
    End Class

    Public Class Font
        Public Property Name As String = "Calibri"
        Public Property Size As Single = 18
        Public Property Bold As MsoTriState = MsoTriState.msoFalse
        Public Property Italic As MsoTriState = MsoTriState.msoFalse
        Public Property Underline As MsoTriState = MsoTriState.msoFalse
        Public Property Subscript As MsoTriState = MsoTriState.msoFalse
        Public Property Superscript As MsoTriState = MsoTriState.msoFalse
        Public Property StrikeThrough As MsoTriState = MsoTriState.msoFalse
        Public ReadOnly Property Color As New ColorFormat
    End Class

    Public Class ParagraphFormat
        Public Property Alignment As PpParagraphAlignment = PpParagraphAlignment.ppAlignLeft
        Public Property SpaceBefore As Single
        Public Property SpaceAfter As Single
        Public Property SpaceWithin As Single = 1
        Public Property LineRuleBefore As MsoTriState = MsoTriState.msoTrue
        Public Property LineRuleAfter As MsoTriState = MsoTriState.msoTrue
        Public Property LineRuleWithin As MsoTriState = MsoTriState.msoTrue
        Public ReadOnly Property Bullet As New BulletFormat
    End Class

    Public Class BulletFormat
        Public Property Type As PpBulletType = PpBulletType.ppBulletNone
        Public Property Style As PpNumberedBulletStyle = PpNumberedBulletStyle.ppBulletArabicPeriod
        Public Property StartValue As Integer = 1
        Public Property Character As Integer = 8226
        Public Property UseTextFont As MsoTriState = MsoTriState.msoTrue
    End Class

End Namespace

Namespace Microsoft.Office.Core

    ''' <summary>The newer text interface of a shape: the same text frame under other names.</summary>
    Public Class TextFrame2
        Private ReadOnly frame As Microsoft.Office.Interop.PowerPoint.TextFrame
        Public Property AutoSize As MsoAutoSize = MsoAutoSize.msoAutoSizeNone
        Friend Sub New(f As Microsoft.Office.Interop.PowerPoint.TextFrame)
            frame = f
        End Sub
        ''' <summary>
        ''' This stub returns the older TextRange, taken by characters, unlike Office, where
        ''' TextFrame2.TextRange gives a TextRange2.
        ''' </summary>
        Public ReadOnly Property TextRange(Optional Start As Integer = -1, Optional Length As Integer = -1) As Microsoft.Office.Interop.PowerPoint.TextRange
            Get
                Return frame.TextRange.Characters(Start, Length)
            End Get
        End Property
    End Class

End Namespace
