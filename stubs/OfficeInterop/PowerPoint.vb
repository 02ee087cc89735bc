' Stand-in for the slide program's interop object model (Microsoft.Office.Interop.PowerPoint): the application,
' presentations, slides, shapes, text, tags, tables, selection and a running slide show, all held in memory.
Imports System.Drawing
Imports Microsoft.Office.Core

' The stand-in host (POWERPNT.exe) drives the model through the Friend members (show start, rendering, right-click).
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("POWERPNT")>
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("024_PPTAddin.Tests")>

Namespace Microsoft.Office.Interop.PowerPoint

    ''' <summary>A 1-based collection; Item takes an index or, where the items have names, a name.</summary>
    Public Class InMemoryCollection(Of T)
        Implements IEnumerable
        Friend ReadOnly List As New List(Of T)
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As T
            Get
                If TypeOf Index Is String Then
                    For Each x In List
                        If String.Equals(NameOf_(x), CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return x
                    Next
                    Throw New ArgumentException("No item named " & CStr(Index))
                End If
                Return List(CInt(Index) - 1)
            End Get
        End Property
        Protected Overridable Function NameOf_(x As T) As String
            Return CallByName(x, "Name", CallType.Get)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class Application
        Public Event SlideShowBegin(Wn As SlideShowWindow)
        Public Event SlideShowNextSlide(Wn As SlideShowWindow)
        Public Event SlideShowOnNext(Wn As SlideShowWindow)
        Public Event SlideShowOnPrevious(Wn As SlideShowWindow)
        Public Event SlideShowEnd(Pres As Presentation)
        Public Event WindowSelectionChange(Sel As Selection)
        Public Event WindowBeforeRightClick(Sel As Selection, ByRef Cancel As Boolean)
        Public Event PresentationOpen(Pres As Presentation)
        Public Event AfterNewPresentation(Pres As Presentation)
        Public Event PresentationClose(Pres As Presentation)

        Public ReadOnly Property Presentations As New Presentations(Me)
        Public ReadOnly Property Windows As New InMemoryCollection(Of DocumentWindow)
        Public ReadOnly Property SlideShowWindows As New InMemoryCollection(Of SlideShowWindow)
        Public ReadOnly Property COMAddIns As New InMemoryCollection(Of COMAddIn)
        Public ReadOnly Property CommandBars As New CommandBars
        Public ReadOnly Property LanguageSettings As New LanguageSettings
        ''' <summary>
        ''' Version is always "16.0" here, whereas PowerPoint reports the version that is actually
        ''' running.
        ''' </summary>
        Public ReadOnly Property Version As String = "16.0"
        Public Property WindowState As PpWindowState = PpWindowState.ppWindowNormal
        Public Property Left As Single
        Public Property Top As Single
        Private active As DocumentWindow
        Public Property ActiveWindow As DocumentWindow
            Get
                Return active
            End Get
            Friend Set(value As DocumentWindow)
                active = value
            End Set
        End Property

        Public ReadOnly Property ActivePresentation As Presentation
            Get
                Return If(ActiveWindow Is Nothing, Nothing, ActiveWindow.Presentation)
            End Get
        End Property

        ''' <summary>The host's window comes to the front through this event.</summary>
        Friend Event Activated()
        Public Sub Activate()
            RaiseEvent Activated()
        End Sub

        ''' <summary>The stand-in keeps no undo history.</summary>
        Public Sub StartNewUndoEntry()
        End Sub

        Friend Sub OnShowBegin(w As SlideShowWindow)
            RaiseEvent SlideShowBegin(w)
        End Sub
        Friend Sub OnNextSlide(w As SlideShowWindow)
            RaiseEvent SlideShowNextSlide(w)
        End Sub
        Friend Sub OnNextClick(w As SlideShowWindow, forward As Boolean)
            If forward Then RaiseEvent SlideShowOnNext(w) Else RaiseEvent SlideShowOnPrevious(w)
        End Sub
        Friend Sub OnShowEnd(p As Presentation)
            RaiseEvent SlideShowEnd(p)
        End Sub
        Friend Sub OnSelectionChange(s As Selection)
            RaiseEvent WindowSelectionChange(s)
        End Sub
        Friend Sub OnOpen(p As Presentation, isNew As Boolean)
            If isNew Then RaiseEvent AfterNewPresentation(p) Else RaiseEvent PresentationOpen(p)
        End Sub
        Friend Sub OnClose(p As Presentation)
            RaiseEvent PresentationClose(p)
        End Sub

        ''' <summary>Called by the host when a slide thumbnail is right-clicked: True when the add-in cancelled the menu.</summary>
        Friend Function BeforeRightClick() As Boolean
            Dim cancel As Boolean
            RaiseEvent WindowBeforeRightClick(ActiveWindow.Selection, cancel)
            Return cancel
        End Function
    End Class

    Public Class LanguageSettings
        ''' <summary>
        ''' The Id argument is ignored, so every kind of language setting gives the current UI
        ''' culture's LCID; PowerPoint returns the language ID for the setting that was asked for.
        ''' </summary>
        Public ReadOnly Property LanguageID(Id As MsoAppLanguageID) As Integer
            Get
                Return Globalization.CultureInfo.CurrentUICulture.LCID
            End Get
        End Property
    End Class

    Public Class Presentations
        Inherits InMemoryCollection(Of Presentation)
        Private ReadOnly app As Application
        Friend Sub New(a As Application)
            app = a
        End Sub

        ''' <summary>No file is parsed: the presentation opens empty under the file's name.</summary>
        Public Function Open(FileName As String, Optional [ReadOnly] As MsoTriState = MsoTriState.msoFalse, Optional Untitled As MsoTriState = MsoTriState.msoFalse, Optional WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
            ' ReadOnly and Untitled are ignored, and a missing file is not detected here, whereas
            ' PowerPoint raises an error when it cannot open the file.
            Return AddNew(FileName, WithWindow, False)
        End Function

        Public Function Add(Optional WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
            Return AddNew(Nothing, WithWindow, True)
        End Function

        Private Function AddNew(file As String, withWindow As MsoTriState, isNew As Boolean) As Presentation
            Dim p As New Presentation(app, file)
            List.Add(p)
            If withWindow <> MsoTriState.msoFalse Then
                Dim w As New DocumentWindow(p)
                app.Windows.List.Add(w)
                app.ActiveWindow = w
            End If
            app.OnOpen(p, isNew)
            Return p
        End Function
    End Class

    Public Class PageSetup
        ''' <summary>
        ''' A new presentation defaults to 720 by 540 points (4:3) here, while current PowerPoint
        ''' starts new presentations at 960 by 540 (16:9).
        ''' </summary>
        Public Property SlideWidth As Single = 720
        Public Property SlideHeight As Single = 540
    End Class

    Public Class Presentation
        Friend ReadOnly App As Application
        Friend NextShapeId As Integer = 1
        Private ReadOnly file As String
        Public ReadOnly Property Slides As Slides
        Public ReadOnly Property Tags As New Tags
        Public ReadOnly Property PageSetup As New PageSetup
        Public Property Saved As MsoTriState = MsoTriState.msoTrue
        Public ReadOnly Property SlideShowWindow As SlideShowWindow

        Friend Sub New(a As Application, fileName As String)
            App = a
            file = fileName
            Slides = New Slides(Me)
        End Sub

        Public ReadOnly Property FullName As String
            Get
                Return If(file, Name)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return If(file Is Nothing, "Presentation" & (App.Presentations.List.IndexOf(Me) + 1), IO.Path.GetFileName(file.Replace("\"c, "/"c)))
            End Get
        End Property

        ''' <summary>Writes the slide text and tags as plain text (the stand-in writes no real file format).</summary>
        Public Sub SaveCopyAs(FileName As String, Optional FileFormat As PpSaveAsFileType = PpSaveAsFileType.ppSaveAsDefault, Optional EmbedTrueTypeFonts As MsoTriState = MsoTriState.msoTriStateMixed)
            Dim sb As New System.Text.StringBuilder
            For Each s As Slide In Slides
                sb.AppendLine("[Slide " & s.SlideIndex & "]")
                For i = 1 To s.Tags.Count
                    sb.AppendLine(s.Tags.Name(i) & "=" & s.Tags.Value(i))
                Next
                For Each sh As Shape In s.Shapes
                    If sh.HasTextFrame Then sb.AppendLine(sh.Name & ": " & sh.TextFrame.TextRange.Text)
                Next
            Next
            IO.File.WriteAllText(FileName, sb.ToString())
        End Sub

        Public Sub Close()
            If _SlideShowWindow IsNot Nothing Then _SlideShowWindow.View.Exit()
            App.OnClose(Me)
            App.Presentations.List.Remove(Me)
            App.Windows.List.RemoveAll(Function(w) w.Presentation Is Me)
            If App.ActiveWindow IsNot Nothing AndAlso App.ActiveWindow.Presentation Is Me Then
                App.ActiveWindow = App.Windows.List.LastOrDefault()
            End If
        End Sub

        ''' <summary>Starts a slide show from the first slide (the host's Slide Show button).</summary>
        Friend Function RunSlideShow() As SlideShowWindow
            _SlideShowWindow = New SlideShowWindow(Me)
            App.SlideShowWindows.List.Add(_SlideShowWindow)
            App.OnShowBegin(_SlideShowWindow)
            _SlideShowWindow.View.GotoSlide(1)
            Return _SlideShowWindow
        End Function

        Friend Sub EndShow()
            App.SlideShowWindows.List.Remove(_SlideShowWindow)
            _SlideShowWindow = Nothing
            App.OnShowEnd(Me)
        End Sub
    End Class

    Public Class Slides
        Inherits InMemoryCollection(Of Slide)
        Private ReadOnly pres As Presentation
        Friend Sub New(p As Presentation)
            pres = p
        End Sub

        ''' <summary>A text layout gets a title and a body placeholder; other layouts get a title.</summary>
        Public Function Add(Index As Integer, Layout As PpSlideLayout) As Slide
            Dim s As New Slide(pres) With {.Layout = Layout}
            ' An Index past Count + 1 is clamped so the slide is appended, whereas PowerPoint
            ' raises an out-of-range error.
            List.Insert(Math.Min(Index, List.Count + 1) - 1, s)
            s.Shapes.AddPlaceholder(PpPlaceholderType.ppPlaceholderTitle)
            If Layout = PpSlideLayout.ppLayoutText OrElse Layout = PpSlideLayout.ppLayoutObject Then s.Shapes.AddPlaceholder(PpPlaceholderType.ppPlaceholderBody)
            pres.Saved = MsoTriState.msoFalse
            Return s
        End Function

        ''' <summary>Inserts a copy of the slide last copied with Slide.Copy.</summary>
        Public Function Paste(Optional Index As Integer = -1) As SlideRange
            Dim src = Slide.Clipboard, s As New Slide(pres) With {.Layout = src.Layout}
            List.Insert(If(Index < 1, List.Count, Math.Min(Index, List.Count + 1) - 1), s)
            src.Tags.CopyTo(s.Tags)
            Dim copies As New Dictionary(Of Shape, Shape)
            For Each sh As Shape In src.Shapes
                copies(sh) = sh.CopyTo(s.Shapes)
            Next
            For Each e In src.TimeLine.MainSequence.List.Where(Function(x) copies.ContainsKey(x.Shape))
                With s.TimeLine.MainSequence.AddEffect(copies(e.Shape), e.EffectType, , e.Timing.TriggerType)
                    .Exit = e.Exit
                End With
            Next
            Dim r As New SlideRange
            r.List.Add(s)
            Return r
        End Function
    End Class

    Public Class Slide
        Friend ReadOnly Pres As Presentation
        Public ReadOnly Property Shapes As Shapes
        Public ReadOnly Property Tags As New Tags
        Public ReadOnly Property TimeLine As New TimeLine
        Public Property Layout As PpSlideLayout
        Public ReadOnly Property ThemeColorScheme As New ThemeColorScheme
        Public ReadOnly Property SlideShowTransition As New SlideShowTransition

        Friend Sub New(p As Presentation)
            Pres = p
            Shapes = New Shapes(Me)
        End Sub

        Public ReadOnly Property SlideIndex As Integer
            Get
                Return Pres.Slides.List.IndexOf(Me) + 1
            End Get
        End Property
        Public ReadOnly Property SlideNumber As Integer
            Get
                ' SlideNumber always equals SlideIndex here; in PowerPoint it is offset by the
                ' page setup's first slide number.
                Return SlideIndex
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return Pres
            End Get
        End Property
        Public ReadOnly Property Master As Master
            Get
                ' Each read builds a fresh Master from PageSetup, whereas PowerPoint's slides
                ' return their persistent shared master.
                Return New Master With {.Width = Pres.PageSetup.SlideWidth, .Height = Pres.PageSetup.SlideHeight, .Theme = New OfficeTheme With {.ThemeColorScheme = ThemeColorScheme}}
            End Get
        End Property

        ''' <summary>The speaker-notes page: a body placeholder for the notes.</summary>
        Public ReadOnly Property NotesPage As Slide
            Get
                If _notes Is Nothing Then
                    _notes = New Slide(Pres)
                    _notes.Shapes.AddPlaceholder(PpPlaceholderType.ppPlaceholderBody)
                End If
                Return _notes
            End Get
        End Property
        Private _notes As Slide

        ''' <summary>The slide program's default color scheme: black text and white background, dark titles.</summary>
        Public ReadOnly Property ColorScheme(Index As PpColorSchemeIndex) As RGBColor
            Get
                Select Case Index
                    Case PpColorSchemeIndex.ppBackground : Return New RGBColor With {.RGB = &HFFFFFF}
                    Case PpColorSchemeIndex.ppAccent1 : Return New RGBColor With {.RGB = &HC47244}
                    Case PpColorSchemeIndex.ppAccent3 : Return New RGBColor With {.RGB = &HA5A5A5}
                    Case Else : Return New RGBColor With {.RGB = 0}
                End Select
            End Get
        End Property

        Public Sub [Select]()
            Dim w = Pres.App.ActiveWindow
            If w Is Nothing OrElse w.Presentation IsNot Pres Then Return
            w.Selection.SetSlides(Me)
        End Sub

        ''' <summary>Copies the slide (with its shapes and tags) to the stand-in's clipboard for Slides.Paste.</summary>
        Public Sub Copy()
            ' Only a reference to the slide is kept, and the system clipboard is left alone,
            ' unlike PowerPoint. Paste therefore copies the slide as it is at paste time.
            Clipboard = Me
        End Sub
        Friend Shared Clipboard As Slide

        Public Sub Delete()
            Pres.Slides.List.Remove(Me)
        End Sub

        ''' <summary>Draws the slide: filled shapes, pictures and text (what the stand-in can render). In a show (click 0 or
        ''' more) a shape with an entrance effect appears on its click and one with an exit effect goes on its click.</summary>
        Friend Function Render(width As Integer, height As Integer, Optional click As Integer = -1) As Bitmap
            Dim bmp As New Bitmap(Math.Max(1, width), Math.Max(1, height))
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.ScaleTransform(CSng(width / Pres.PageSetup.SlideWidth), CSng(height / Pres.PageSetup.SlideHeight))
                For Each sh As Shape In Shapes
                    If click < 0 OrElse ShownAt(sh, click) Then sh.Draw(g)
                Next
            End Using
            Return bmp
        End Function

        Private Function ShownAt(sh As Shape, click As Integer) As Boolean
            Dim n = 0, shown As Boolean? = Nothing
            For Each e In TimeLine.MainSequence.List
                If e.Timing.TriggerType = MsoAnimTriggerType.msoAnimTriggerOnPageClick Then n += 1
                If e.Shape IsNot sh OrElse Not {MsoAnimEffect.msoAnimEffectAppear, MsoAnimEffect.msoAnimEffectFade, MsoAnimEffect.msoAnimEffectFly}.Contains(e.EffectType) Then Continue For
                If n <= click Then shown = e.Exit <> MsoTriState.msoTrue Else If shown Is Nothing Then shown = e.Exit = MsoTriState.msoTrue
            Next
            Return If(shown, True)
        End Function

        Public Sub Export(FileName As String, FilterName As String, Optional ScaleWidth As Integer = 0, Optional ScaleHeight As Integer = 0)
            Using bmp = Render(If(ScaleWidth > 0, ScaleWidth, CInt(Pres.PageSetup.SlideWidth)), If(ScaleHeight > 0, ScaleHeight, CInt(Pres.PageSetup.SlideHeight)))
                ' Any filter name other than PNG is saved as JPEG, whereas PowerPoint also exports
                ' formats such as GIF, BMP and TIF under their own filter names.
                bmp.Save(FileName, If(FilterName.ToUpperInvariant() = "PNG", Imaging.ImageFormat.Png, Imaging.ImageFormat.Jpeg))
            End Using
        End Sub
    End Class

    Public Class Master
        Public Property Width As Single
        Public Property Height As Single
        Public Property Theme As OfficeTheme
    End Class

    Public Class OfficeTheme
        Public Property ThemeColorScheme As ThemeColorScheme
    End Class

    Public Class SlideShowTransition
        Public Property Hidden As MsoTriState = MsoTriState.msoFalse
    End Class

    Public Class RGBColor
        Public Property RGB As Integer
    End Class

    ''' <summary>The default theme's six accent colors.</summary>
    Public Class ThemeColorScheme
        Private ReadOnly accents As Integer() = {&HC47244, &H317DED, &HA5A5A5, &HFC000, &HC69B5B, &H47AD70}
        Public Function Colors(Index As MsoThemeColorSchemeIndex) As RGBColor
            ' Only accent indices map to colors. An index below the first accent gives a negative
            ' array index and throws here, whereas PowerPoint returns the theme's dark, light and
            ' hyperlink colors for those indices.
            Return New RGBColor With {.RGB = accents((CInt(Index) - CInt(MsoThemeColorSchemeIndex.msoThemeAccent1)) Mod 6)}
        End Function
    End Class

    ''' <summary>Tags keep name/value pairs in insertion order; names match without regard to case.</summary>
    Public Class Tags
        Private ReadOnly names As New List(Of String)
        Private ReadOnly values As New List(Of String)
        Public Sub Add(Name As String, Value As String)
            Dim i = IndexOf(Name)
            If i < 0 Then
                ' Names are stored as given, whereas PowerPoint stores tag names in upper case, so
                ' Name(i) can return a different case than PowerPoint would.
                names.Add(Name)
                values.Add(Value)
            Else
                values(i) = Value
            End If
        End Sub
        Default Public ReadOnly Property Item(Name As String) As String
            Get
                Dim i = IndexOf(Name)
                Return If(i < 0, "", values(i))
            End Get
        End Property
        Public Sub Delete(Name As String)
            Dim i = IndexOf(Name)
            If i >= 0 Then
                names.RemoveAt(i)
                values.RemoveAt(i)
            End If
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return names.Count
            End Get
        End Property
        Public Function Name(Index As Integer) As String
            Return names(Index - 1)
        End Function
        Public Function Value(Index As Integer) As String
            Return values(Index - 1)
        End Function
        Private Function IndexOf(n As String) As Integer
            Return names.FindIndex(Function(x) String.Equals(x, n, StringComparison.OrdinalIgnoreCase))
        End Function
        Friend Sub CopyTo(t As Tags)
            For i = 0 To names.Count - 1
                t.Add(names(i), values(i))
            Next
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Interop.PowerPoint
    ''' <summary>A chart shape's chart, with the members of an MS Graph chart.</summary>
    Public Class Chart
        Inherits Microsoft.Office.Interop.Graph.Chart
    End Class
End Namespace
