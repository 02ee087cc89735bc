' Stand-in for the slide program (POWERPNT.exe, the host of the slide-show add-in): a small window over the in-memory
' object model of stubs/OfficeInterop. It loads the add-ins registered under Software\Microsoft\Office\PowerPoint\Addins
' (no COM: the class whose ProgId attribute or full name fits), calls their connection, ribbon and task pane members,
' shows the ribbon's controls as menus whose callbacks it calls by name, and runs slide shows.
' "POWERPNT.exe /register" writes the App Paths key through which the main program finds it.
Imports System.Reflection
Imports System.Xml
Imports Microsoft.Win32
Imports Extensibility
Imports Microsoft.Office.Core
Imports PP = Microsoft.Office.Interop.PowerPoint

Public Module Program
    <STAThread>
    Public Sub Main(args As String())
        If args.Contains("/register") Then
            Using k = Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\powerpnt.exe")
                k.SetValue("", Assembly.GetEntryAssembly().Location)
            End Using
            Return
        End If
        ' Arguments that name no existing file are dropped here without a message, whereas
        ' PowerPoint reports a file it cannot open.
        Application.Run(New HostForm(args.Where(AddressOf IO.File.Exists).ToArray()))
    End Sub
End Module

Public Class HostForm
    Inherits Form
    Implements IRibbonUI, ICTPFactory

    Public WithEvents App As New PP.Application
    Private ReadOnly files As String()
    Private ReadOnly addIns As New List(Of Object)
    Private ReadOnly ribbons As New List(Of KeyValuePair(Of Object, XmlDocument))
    Private ReadOnly ribbon As New MenuStrip
    Private WithEvents slideList As New ListBox With {.Dock = DockStyle.Left, .Width = 220, .IntegralHeight = False}
    Private ReadOnly preview As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom, .BackColor = Color.Gray}
    Private ReadOnly paneHost As New Panel With {.Dock = DockStyle.Right, .Width = 320, .Visible = False}
    Private WithEvents refreshTimer As New Timer With {.Interval = 500}
    Private ribbonDirty As Boolean
    Private Shared ReadOnly folders As New List(Of String)

    Public Sub New(fileArgs As String())
        files = fileArgs
        Text = "PowerPoint (stand-in)"
        Size = New Size(1100, 700)
        Controls.AddRange({preview, paneHost, slideList, ribbon})
        MainMenuStrip = ribbon
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, Function(s, e) ResolveFromAddInFolders(e.Name)
    End Sub

    Private Shared Sub Log(text As String)
        Console.WriteLine("POWERPNT: " & text)
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        Start()
    End Sub

    ''' <summary>Loads the add-ins, then opens the files given (or a blank presentation when none is open).</summary>
    Public Sub Start()
        If refreshTimer.Enabled Then Return
        LoadAddIns()
        For Each f In files
            App.Presentations.Open(IO.Path.GetFullPath(f))
        Next
        If App.Presentations.Count = 0 Then App.Presentations.Add()
        ribbonDirty = True
        refreshTimer.Start()
    End Sub

#Region "Add-ins"
    Private Sub LoadAddIns()
        For Each root In {Registry.CurrentUser, Registry.LocalMachine}
            Dim list = root.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins")
            If list Is Nothing Then Continue For
            For Each progId In list.GetSubKeyNames()
                ' Only a LoadBehavior of exactly 3 loads an add-in here. Office also loads add-ins
                ' registered to load on demand (9) or at first start (16).
                If CInt(list.OpenSubKey(progId).GetValue("LoadBehavior", 0)) <> 3 Then Continue For
                Try
                    Dim t = FindClass(progId)
                    If t Is Nothing Then
                        Log("no class found for " & progId)
                    ElseIf Not addIns.Any(Function(a) a.GetType() Is t) Then
                        Connect(progId, Activator.CreateInstance(t))
                    End If
                Catch ex As Exception
                    Log(progId & " failed to load: " & ex.ToString())
                End Try
            Next
        Next
    End Sub

    ''' <summary>The call order of the real host: connection, ribbon markup and onLoad, task pane factory, startup complete.</summary>
    Private Sub Connect(progId As String, addIn As Object)
        Dim custom As Array = New Object() {}
        Dim entry As New COMAddIn With {.Guid = addIn.GetType().GUID.ToString("B").ToUpperInvariant(), .Connect = True}
        App.COMAddIns.List.Add(entry)
        addIns.Add(addIn)
        Log("OnConnection " & progId)
        CType(addIn, IDTExtensibility2).OnConnection(App, ext_ConnectMode.ext_cm_Startup, entry, custom)
        If TypeOf addIn Is IRibbonExtensibility Then
            Log("GetCustomUI")
            Dim xml = CType(addIn, IRibbonExtensibility).GetCustomUI("Microsoft.PowerPoint.Presentation")
            If Not String.IsNullOrEmpty(xml) Then
                Dim doc As New XmlDocument
                doc.LoadXml(xml)
                ribbons.Add(New KeyValuePair(Of Object, XmlDocument)(addIn, doc))
                If doc.DocumentElement.GetAttribute("onLoad") <> "" Then Callback(addIn, doc.DocumentElement.GetAttribute("onLoad"), Me)
            End If
        End If
        If TypeOf addIn Is ICustomTaskPaneConsumer Then
            Log("CTPFactoryAvailable")
            CType(addIn, ICustomTaskPaneConsumer).CTPFactoryAvailable(Me)
        End If
        Log("OnStartupComplete")
        CType(addIn, IDTExtensibility2).OnStartupComplete(custom)
    End Sub

    ''' <summary>The class registered under a ProgId: from the CLSID's CodeBase and Class values, else the class with that
    ''' ProgId attribute (or full name) in an assembly beside its in-process server.</summary>
    Private Shared Function FindClass(progId As String) As Type
        For Each root In {Registry.CurrentUser, Registry.LocalMachine}
            Dim clsid = root.OpenSubKey("Software\Classes\" & progId & "\CLSID")
            Dim server = If(clsid Is Nothing, Nothing, root.OpenSubKey("Software\Classes\CLSID\" & CStr(clsid.GetValue("")) & "\InprocServer32"))
            If server Is Nothing Then Continue For
            If server.GetValue("CodeBase") IsNot Nothing Then
                Dim file = LocalPath(New Uri(CStr(server.GetValue("CodeBase"))).LocalPath)
                folders.Add(IO.Path.GetDirectoryName(file))
                Return Assembly.LoadFrom(file).GetType(CStr(server.GetValue("Class")))
            End If
            Dim folder = IO.Path.GetDirectoryName(LocalPath(CStr(server.GetValue(""))))
            folders.Add(folder)
            For Each file In IO.Directory.GetFiles(folder, "*.dll")
                For Each t In TypesIn(file)
                    If String.Equals(t.FullName, progId, StringComparison.OrdinalIgnoreCase) OrElse t.GetCustomAttributes(GetType(Runtime.InteropServices.ProgIdAttribute), False).Cast(Of Runtime.InteropServices.ProgIdAttribute)().Any(Function(a) String.Equals(a.Value, progId, StringComparison.OrdinalIgnoreCase)) Then Return t
                Next
            Next
        Next
        Return Nothing
    End Function

    Private Shared Function LocalPath(p As String) As String
        Return p.Replace("\"c, IO.Path.DirectorySeparatorChar)
    End Function

    Private Shared Function TypesIn(file As String) As IEnumerable(Of Type)
        Try
            Return Assembly.LoadFrom(file).GetTypes()
        Catch ex As ReflectionTypeLoadException
            Return ex.Types.Where(Function(t) t IsNot Nothing)
        Catch ex As Exception
            Return {}
        End Try
    End Function

    Private Shared Function ResolveFromAddInFolders(name As String) As Assembly
        For Each f In folders
            Dim file = IO.Path.Combine(f, New AssemblyName(name).Name & ".dll")
            If IO.File.Exists(file) Then Return Assembly.LoadFrom(file)
        Next
        Return Nothing
    End Function

    ''' <summary>A task pane holds the control registered under the ProgId, shown at the right while visible.</summary>
    Public Function CreateCTP(CTPAxID As String, CTPTitle As String, Optional CTPParentWindow As Object = Nothing) As CustomTaskPane Implements ICTPFactory.CreateCTP
        Log("CreateCTP " & CTPAxID)
        Dim pane As New CustomTaskPane(CTPTitle, If(CTPParentWindow, App.ActiveWindow), Activator.CreateInstance(FindClass(CTPAxID)))
        AddHandler pane.VisibleStateChange, AddressOf ShowPane
        Return pane
    End Function

    Private Sub ShowPane(pane As CustomTaskPane)
        Dim c = CType(pane.ContentControl, Control)
        If pane.Visible Then
            ' Only one task pane shows at a time here, because making a pane visible replaces
            ' whatever the panel held. Office can show several custom task panes at once.
            paneHost.Controls.Clear()
            c.Dock = DockStyle.Fill
            paneHost.Controls.Add(c)
        ElseIf paneHost.Controls.Contains(c) Then
            paneHost.Controls.Clear()
        End If
        paneHost.Visible = paneHost.Controls.Count > 0
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' Presentations close here without any prompt to save changes, whereas PowerPoint asks
        ' about unsaved ones before it exits.
        For Each p In App.Presentations.List.ToArray()
            p.Close()
        Next
        Dim custom As Array = New Object() {}
        For Each a In addIns
            CType(a, IDTExtensibility2).OnBeginShutdown(custom)
            CType(a, IDTExtensibility2).OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
        Next
        MyBase.OnFormClosing(e)
    End Sub
#End Region

#Region "Ribbon"
    Private Class RibbonControl
        Implements IRibbonControl
        Public ReadOnly Property Id As String Implements IRibbonControl.Id
        Public Sub New(controlId As String)
            Id = controlId
        End Sub
    End Class

    Private Sub InvalidateRibbon() Implements IRibbonUI.Invalidate
        ribbonDirty = True
    End Sub
    Private Sub InvalidateControl(ControlID As String) Implements IRibbonUI.InvalidateControl
        ' Invalidating any single control rebuilds the whole menu bar on the next timer tick,
        ' whereas Office re-reads the callbacks of that control alone.
        ribbonDirty = True
    End Sub
    ''' <summary>The stand-in shows every visible tab at once, so there is nothing to switch to.</summary>
    Private Sub ActivateTab(ControlID As String) Implements IRibbonUI.ActivateTab
    End Sub

    Private Shared Function Callback(addIn As Object, name As String, ParamArray args As Object()) As Object
        Try
            Return CallByName(addIn, name, CallType.Method, args)
        Catch ex As Exception
            Log(name & " failed: " & If(ex.InnerException, ex).ToString())
            Return Nothing
        End Try
    End Function

    ''' <summary>A ribbon attribute: the callback named by get&lt;Name&gt; if there is one, else the attribute itself.</summary>
    Private Shared Function Attr(addIn As Object, el As XmlElement, name As String, fallback As Object) As Object
        Dim getter = el.GetAttribute("get" & Char.ToUpper(name(0)) & name.Substring(1))
        If getter <> "" Then Return If(Callback(addIn, getter, New RibbonControl(el.GetAttribute("id"))), fallback)
        Return If(el.HasAttribute(name), el.GetAttribute(name), fallback)
    End Function

    Private Sub BuildRibbon()
        ribbonDirty = False
        ribbon.Items.Clear()
        ribbon.Items.Add(New ToolStripMenuItem("File", Nothing,
            New ToolStripMenuItem("New", Nothing, Sub() App.Presentations.Add()),
            New ToolStripMenuItem("Open...", Nothing, AddressOf OpenFile),
            New ToolStripMenuItem("Close", Nothing, Sub() App.ActivePresentation?.Close()),
            New ToolStripMenuItem("Exit", Nothing, Sub() Close())))
        ribbon.Items.Add(New ToolStripMenuItem("Slide Show", Nothing, New ToolStripMenuItem("From Beginning", Nothing, Sub() StartSlideShow(), Keys.F5)))
        For Each r In ribbons
            For Each tab As XmlElement In r.Value.GetElementsByTagName("tab")
                If CBool(Attr(r.Key, tab, "visible", True)) Then AddControls(r.Key, tab, ribbon.Items)
            Next
        Next
    End Sub

    ''' <summary>Groups become top menus; buttons, toggle buttons and labels items; menus submenus; drop-downs combo boxes.</summary>
    Private Sub AddControls(addIn As Object, parent As XmlElement, items As ToolStripItemCollection)
        For Each el In parent.ChildNodes.OfType(Of XmlElement)()
            If Not CBool(Attr(addIn, el, "visible", True)) Then Continue For
            Dim ctl As New RibbonControl(el.GetAttribute("id"))
            Dim label = CStr(Attr(addIn, el, "label", ctl.Id))
            Dim onAction = el.GetAttribute("onAction")
            ' Elements of any other kind are left out here, such as check boxes, split buttons,
            ' galleries, edit boxes and separators, though Office shows them.
            Select Case el.LocalName
                Case "box"
                    AddControls(addIn, el, items)
                Case "group", "menu", "button", "toggleButton", "labelControl"
                    Dim item As New ToolStripMenuItem(label) With {.Enabled = CBool(Attr(addIn, el, "enabled", True)), .Checked = CBool(Attr(addIn, el, "pressed", False))}
                    AddControls(addIn, el, item.DropDownItems)
                    If el.LocalName = "toggleButton" Then
                        AddHandler item.Click, Sub() Callback(addIn, onAction, ctl, Not item.Checked)
                    ElseIf onAction <> "" Then
                        AddHandler item.Click, Sub() Callback(addIn, onAction, ctl)
                    End If
                    items.Add(item)
                Case "dropDown"
                    Dim combo As New ToolStripComboBox(label) With {.DropDownStyle = ComboBoxStyle.DropDownList, .Enabled = CBool(Attr(addIn, el, "enabled", True))}
                    ' Items come only from itemCount and getItemLabel. Static item elements in the
                    ' markup and a getSelectedItemID callback are ignored here, though Office uses
                    ' both.
                    For i = 0 To CInt(Attr(addIn, el, "itemCount", 0)) - 1
                        combo.Items.Add(Callback(addIn, el.GetAttribute("getItemLabel"), ctl, i))
                    Next
                    combo.SelectedIndex = Math.Min(CInt(Attr(addIn, el, "selectedItemIndex", -1)), combo.Items.Count - 1)
                    AddHandler combo.SelectedIndexChanged, Sub() Callback(addIn, onAction, ctl, Callback(addIn, el.GetAttribute("getItemID"), ctl, combo.SelectedIndex), combo.SelectedIndex)
                    items.Add(combo)
            End Select
        Next
    End Sub

    ''' <summary>Runs a ribbon control's action as a click would (a toggle button is pressed).</summary>
    Public Sub ClickControl(id As String)
        For Each r In ribbons
            Dim el = CType(r.Value.SelectSingleNode("//*[@id='" & id & "']"), XmlElement)
            If el Is Nothing Then Continue For
            Log("click " & id)
            If el.LocalName = "toggleButton" Then Callback(r.Key, el.GetAttribute("onAction"), New RibbonControl(id), True) Else Callback(r.Key, el.GetAttribute("onAction"), New RibbonControl(id))
            Return
        Next
        Throw New ArgumentException("No ribbon control " & id)
    End Sub
#End Region

#Region "Slides and slide show"
    Private Sub OpenFile()
        Using d As New OpenFileDialog With {.Filter = "Presentations|*.ppt;*.pptx|All files|*.*"}
            If d.ShowDialog(Me) = DialogResult.OK Then App.Presentations.Open(d.FileName)
        End Using
    End Sub

    Public Sub StartSlideShow()
        App.ActivePresentation?.RunSlideShow()
    End Sub

    Private Sub App_SlideShowBegin(Wn As PP.SlideShowWindow) Handles App.SlideShowBegin
        Dim f As New SlideShowForm(Wn)
        f.Show()
    End Sub

    Private Sub App_Activated() Handles App.Activated
        Activate()
    End Sub

    ''' <summary>The slide list and the selected slide follow the model (the add-in changes it from its callbacks).</summary>
    Private Sub refreshTimer_Tick(sender As Object, e As EventArgs) Handles refreshTimer.Tick
        If ribbonDirty AndAlso Not ribbon.Items.OfType(Of ToolStripMenuItem)().Any(Function(i) i.DropDown.Visible) Then BuildRibbon()
        Dim pres = App.ActivePresentation
        Dim titles = If(pres Is Nothing, New String() {}, pres.Slides.List.Select(Function(s) s.SlideIndex & ". " & SlideTitle(s)).ToArray())
        If Not titles.SequenceEqual(slideList.Items.Cast(Of String)()) Then
            slideList.Items.Clear()
            slideList.Items.AddRange(titles)
        End If
        Dim current = If(App.ActiveWindow Is Nothing, Nothing, App.ActiveWindow.View.Slide)
        Dim old = preview.Image
        preview.Image = If(current Is Nothing, Nothing, current.Render(720, 540))
        If old IsNot Nothing Then old.Dispose()
    End Sub

    Private Shared Function SlideTitle(s As PP.Slide) As String
        For Each sh As PP.Shape In s.Shapes
            If sh.HasTextFrame = MsoTriState.msoTrue AndAlso sh.TextFrame.TextRange.Text <> "" Then Return sh.TextFrame.TextRange.Text.Split(ChrW(13))(0)
        Next
        Return "(no text)"
    End Function

    Private Sub slideList_MouseUp(sender As Object, e As MouseEventArgs) Handles slideList.MouseUp
        Dim i = slideList.IndexFromPoint(e.Location)
        If i < 0 OrElse App.ActivePresentation Is Nothing Then Return
        App.ActivePresentation.Slides(i + 1).Select()
        If e.Button <> MouseButtons.Right OrElse App.BeforeRightClick() Then Return
        Dim menu As New ContextMenuStrip
        For Each b In App.CommandBars("Thumbnails").Controls.List.Where(Function(x) x.Visible)
            menu.Items.Add(b.Caption, Nothing, Sub() b.Execute())
        Next
        If menu.Items.Count > 0 Then menu.Show(slideList, e.Location)
    End Sub
#End Region
End Class

''' <summary>The slide show window: click, arrows, space and page keys move on or back, B and W blank the screen, Esc ends.</summary>
Friend Class SlideShowForm
    Inherits Form
    Private ReadOnly window As PP.SlideShowWindow

    Public Sub New(w As PP.SlideShowWindow)
        window = w
        Text = "Slide Show - " & w.Presentation.Name
        ' The show runs in a fixed-size window here, whereas PowerPoint runs a slide show full
        ' screen by default.
        Size = New Size(960, 720)
        BackColor = Color.Black
        DoubleBuffered = True
        KeyPreview = True
        w.Handle = Handle
        AddHandler w.View.Changed, AddressOf Changed
        AddHandler w.Activated, Sub() Activate()
    End Sub

    Private Sub Changed()
        If Not window.Presentation.App.SlideShowWindows.List.Contains(window) Then Close() Else Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim v = window.View
        Select Case v.State
            Case PP.PpSlideShowState.ppSlideShowWhiteScreen : e.Graphics.Clear(Color.White)
            Case PP.PpSlideShowState.ppSlideShowBlackScreen : e.Graphics.Clear(Color.Black)
            Case PP.PpSlideShowState.ppSlideShowDone : e.Graphics.DrawString("End of slide show, click to exit.", Font, Brushes.White, 10, 10)
            Case Else
                If v.Slide IsNot Nothing Then
                    Using img = v.Slide.Render(ClientSize.Width, ClientSize.Height, v.GetClickIndex())
                        e.Graphics.DrawImage(img, 0, 0)
                    End Using
                End If
        End Select
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        Dim v = window.View
        ' Home and End do nothing here, whereas in PowerPoint they jump to the first and last
        ' slide.
        Select Case e.KeyCode
            Case Keys.Right, Keys.Down, Keys.Space, Keys.PageDown, Keys.Enter, Keys.N : v.Next()
            Case Keys.Left, Keys.Up, Keys.PageUp, Keys.Back, Keys.P : v.Previous()
            Case Keys.Escape : v.Exit()
            Case Keys.B, Keys.W
                Dim blank = If(e.KeyCode = Keys.B, PP.PpSlideShowState.ppSlideShowBlackScreen, PP.PpSlideShowState.ppSlideShowWhiteScreen)
                v.State = If(v.State = blank, PP.PpSlideShowState.ppSlideShowRunning, blank)
        End Select
    End Sub

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        ' Any button but the left goes back a slide here, whereas by default PowerPoint opens a
        ' shortcut menu on a right click.
        If e.Button = MouseButtons.Left Then window.View.Next() Else window.View.Previous()
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        RemoveHandler window.View.Changed, AddressOf Changed
        If window.Presentation.App.SlideShowWindows.List.Contains(window) Then window.View.Exit()
        MyBase.OnFormClosed(e)
    End Sub
End Class
