' Shows the repository's courses and their sessions in a tree and turns user gestures into events
' for the hosting window, which does the deleting, editing, exporting and reporting itself.
' Selection, the Delete key, double-clicks and context-menu commands are handled here, and each
' raises one of the declared events. Right mouse down stores the data item under the pointer in
' oMenuItem, and the menu handlers act on that item. Dragging a session onto another course moves
' it through MoveSession and the Repository. Dropping files works in two steps: DragOver collects
' the file paths into ImportedSessionList, and Drop then raises ImportSessions with that list.
Option Explicit On

Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports Turning.TTReports
Imports DraleZa.My.Resources
Imports Turning.TTAnywhere
Imports Microsoft.VisualBasic

''' <summary>
''' Interaction logic for CourseView.xaml
''' </summary>
Partial Public Class CourseView

    ''' <summary>
    ''' Sort ordering choices; None is 0, and ByName through ByDateModified run from 1 to 3.
    ''' </summary>
    Public Enum eSortType
        None = 0
        ByName = 1
        ByDateCreated = 2
        ByDateModified = 3
    End Enum

    ''' <summary>
    ''' The view raises these events instead of changing data itself, except when it moves a session
    ''' by drag and drop; every event carries the tree's data item, a TTCourseInfo or TTSessionInfo.
    ''' </summary>
    Public Event CourseSelected(ByVal oCourse As TTCourseInfo)
    Public Event SessionSelected(ByVal oSession As TTSessionInfo)
    Public Event DeleteCourse(ByVal oCourse As TTCourseInfo)
    Public Event DeleteSession(ByVal oSession As TTSessionInfo)
    Public Event EditCourse(ByVal oCourse As TTCourseInfo)
    Public Event EditSession(ByVal oSession As TTSessionInfo)
    Public Event ExportCourse(ByVal oCourse As TTCourseInfo)
    Public Event ExportSession(ByVal oSession As TTSessionInfo)
    Public Event ExtractSession(ByVal oSession As TTSessionInfo)
    Public Event CreateNewPList(ByVal oSession As TTSessionInfo)
    Public Event ShowReports(ByVal oSession As TTSessionInfo)
    Public Event ShowResultsView(ByVal oCourse As TTCourseInfo)
    Public Event ArchiveCourse(ByVal oCourse As TTCourseInfo)
    Public Event AutoSelected()
    Public Event AnonymousSelected()
    Public Event MergedSelected()
    Public Event ImportClicked()
    Public Event ImportSessions(ByVal SessionList As List(Of String))
    Public Event ExportClicked()
    Public Event CreateCourseClicked()
    Public Event MergeStateChanged(ByVal bChecked As Boolean)
    Private bFirstTime As Boolean
    Private ImportedSessionList As List(Of String)

#Region "Variables"

    Private oCourses As SortedList(Of String, TreeViewItem)
    Private oSessions As SortedList(Of Guid, TreeViewItem)
    ''' <summary>
    ''' Holds the DataContext of the item last right-clicked or double-clicked, as a late-bound
    ''' Object, so IsSelected, IsExpanded and checkfile are resolved at run time; any mouse down in
    ''' the tree resets it.
    ''' </summary>
    Private oMenuItem As Object
    Private bDisplayControls As Boolean

    'Point dragging starts
    Private pStartPoint As Point

#End Region

    Public Sub New()
        InitializeComponent()
        ' Created here because DragOver calls Clear on it before anything is added.
        ImportedSessionList = New List(Of String)
        AddHandler trvCourses.PreviewMouseLeftButtonUp, AddressOf trvCourses_PreviewMouseLeftButtonUp
    End Sub

    ''' <summary>
    ''' Walks up the visual tree from the element that got the input, such as a text block inside an
    ''' item template, and returns the first element of type T, counting the start element itself;
    ''' returns Nothing once the root is passed.
    ''' </summary>
    Private Shared Function FindAncestor(Of T As DependencyObject)(ByVal current As DependencyObject) As T
        Do
            If TypeOf current Is T Then Return DirectCast(current, T)
            current = VisualTreeHelper.GetParent(current)
        Loop While current IsNot Nothing
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebinds and refreshes the tree, then selects the given course by setting IsSelected on the
    ''' data object rather than on a TreeViewItem; with Nothing the selection stays as the refresh
    ''' left it.
    ''' </summary>
    Public Sub UpdateCourse(ByVal CurrentCourse As Turning.Repository.TTCourseInfo)
        trvCourses.ItemsSource = Repository.ActiveCourses
        trvCourses.Items.Refresh()
        If CurrentCourse IsNot Nothing Then
            CurrentCourse.IsSelected = True
        End If
    End Sub

    ''' <summary>
    ''' Rebinds the tree to Repository.ActiveCourses; if the refresh leaves nothing selected,
    ''' Repository.ActiveCourse(0) is marked selected so the tree always has a current item.
    ''' </summary>
    Public Sub UpdateDisplay()

        trvCourses.ItemsSource = Repository.ActiveCourses
        trvCourses.Items.Refresh()

        ' Select the active Course (which should be selected).
        If trvCourses.SelectedItem Is Nothing Then Repository.ActiveCourse(0).IsSelected = True

    End Sub

    ''' <summary>
    ''' Moves a session to another course: it stops when the course is unchanged, asks for
    ''' confirmation before a move into the anonymous course, and needs the session to be loaded; it
    ''' then removes the session from its old course, adds it to the new one, saves, redraws and
    ''' marks the repository dirty.
    ''' </summary>
    Private Sub MoveSession(ByVal oDestination As TTCourseInfo, ByVal oItem As TTSessionInfo)
        Dim oCourse As TTCourseInfo = oDestination
        Dim oSession As TTSession
        Dim oSInfo As TTSessionInfo = oItem
        'If they are the same course, don't do anything
        If oSInfo.Course Is oCourse Then Return
        oSession = oSInfo.Session

        If oCourse.IsSpecialCourse AndAlso oCourse Is Repository.Anonymous Then
            ' Only a No answer cancels the move; any other result lets it go on.
            Dim retval As System.Windows.Forms.DialogResult = CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.MoveToAnonymousWarning, MsgBoxStyle.YesNo, My.Resources.Localization.MoveToAnonymous, Nothing, "OK")
            If retval = System.Windows.Forms.DialogResult.No Then Return
        End If

        ' This check comes after the anonymous-course prompt, so a user can confirm the move and
        ' still get the not-located message.
        If oSInfo.Session Is Nothing Then
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.SessionNotLocated, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Return
        End If

        ' RemoveSession returns the TTSession object that AddSession needs, so the removal must
        ' come first.
        oSession = oSInfo.Course.RemoveSession(oSInfo)
        oCourse.AddSession(oSession)

        Repository.Update()
        UpdateDisplay()
        Repository.MakeDirty()

    End Sub


#Region "Event Handlers"


    ''' <summary>
    ''' Delete raises DeleteCourse or DeleteSession for the selected item; special courses are
    ''' ignored, and any selected item that is not a course is cast to TTSessionInfo.
    ''' </summary>
    Private Sub trvCourses_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles trvCourses.KeyDown
        If e.Key = System.Windows.Input.Key.Delete Then
            If trvCourses.SelectedItem Is Nothing Then Return
            If TypeOf trvCourses.SelectedItem Is TTCourseInfo Then
                If DirectCast(trvCourses.SelectedItem, TTCourseInfo).IsSpecialCourse Then Return
                RaiseEvent DeleteCourse(DirectCast(trvCourses.SelectedItem, TTCourseInfo))
            Else
                RaiseEvent DeleteSession(DirectCast(trvCourses.SelectedItem, TTSessionInfo))
            End If
        End If
    End Sub

    Private Sub trvCourses_SelectedItemChange(ByVal sender As Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Object)) Handles trvCourses.SelectedItemChanged
        If TypeOf e.NewValue Is TTCourseInfo Then
            RaiseEvent CourseSelected(DirectCast(e.NewValue, TTCourseInfo))

        ElseIf TypeOf e.NewValue Is TTSessionInfo Then
            Dim session As TTSessionInfo = DirectCast(e.NewValue, TTSessionInfo)
            ' Expanding the parent course makes sure a selected session is not hidden inside a
            ' collapsed course.
            session.Course.IsExpanded = True
            RaiseEvent SessionSelected(DirectCast(e.NewValue, TTSessionInfo))
        End If
        ' OriginalSource is an Object, so BringIntoView is called late-bound on whatever element
        ' raised the change.
        If e.OriginalSource IsNot Nothing Then
            e.OriginalSource.BringIntoView()
        End If
    End Sub

    Public Sub UpdateTags()
    End Sub

    Private Sub CourseView_Initialized(ByVal sender As Object, ByVal e As System.EventArgs)
        UpdateTags()
    End Sub

#End Region

    Public Sub Sort(ByVal sortType As eSortType)
        UpdateDisplay()
    End Sub

    Private Sub trvCourses_PreviewMouseLeftButtonDown(sender as Object, e as system.Windows.Input.MouseButtonEventArgs) Handles trvCourses.PreviewMouseLeftButtonDown

        ' Stored in tree coordinates so that PreviewMouseMove can measure how far the pointer has
        ' moved since the press.
        pStartPoint = e.GetPosition(trvCourses)

    End Sub

    ''' <summary>Releasing the button on the selected item selects it again (its course or session is shown anew).</summary>
    Private Sub trvCourses_PreviewMouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        Dim treeItem As TreeViewItem = FindAncestor(Of TreeViewItem)(DirectCast(e.OriginalSource, DependencyObject))
        ' SelectedItemChanged fires only when the selection changes, so a click on the item that
        ' is already selected is caught here and the selection event is raised again.
        If treeItem Is Nothing OrElse Not treeItem.IsSelected Then Return
        If TypeOf treeItem.DataContext Is TTSessionInfo Then
            RaiseEvent SessionSelected(DirectCast(treeItem.DataContext, TTSessionInfo))
        ElseIf TypeOf treeItem.DataContext Is TTCourseInfo Then
            RaiseEvent CourseSelected(DirectCast(treeItem.DataContext, TTCourseInfo))
        End If
    End Sub

    Private Sub trvCourses_PreviewMouseMove(sender as Object, e as System.Windows.Input.MouseEventArgs) Handles trvCourses.PreviewMouseMove

        Dim pDifferencePoint As Vector = pStartPoint - e.GetPosition(trvCourses)

        ' Don't allow drag until context menu closes.
        If trvCourses.contextmenu IsNot Nothing AndAlso trvCourses.contextmenu.isOpen Then Return
        If e.LeftButton <> System.Windows.Input.MouseButtonState.Pressed Then Return
        ' A drag starts only once the pointer has left the system drag box on at least one axis;
        ' with both limits at 4, a move of (3, 5) starts a drag because 5 exceeds 4, while (3, 4)
        ' does not.
        If math.Abs(pDifferencePoint.x) <= system.windows.SystemParameters.MinimumHorizontalDragDistance AndAlso math.Abs(pDifferencePoint.y) <= system.windows.SystemParameters.MinimumVerticalDragDistance Then Return

        ' Verify that this a valid drop and then store the drop data.
        Dim treeItem As TreeViewItem = FindAncestor(Of TreeViewItem)(DirectCast(e.OriginalSource, DependencyObject))
        If treeItem Is Nothing Then Return
        ' Do not allow dragging of unselected item.
        If Not treeItem.IsSelected Then Return

        Dim dataobject As DataObject
        ' Three cases: a course is dragged under the "TTCourseInfo" format with no allowed effect,
        ' and neither DragOver nor Drop has a branch for that format; a session in Merged,
        ' Anonymous, Simulated, Acuity or IGOR is offered with no effect; any other session may be
        ' moved. DoDragDrop blocks until the drag ends, and its exceptions are swallowed.
        If Not TypeOf treeItem.DataContext Is TTSessionInfo Then
            dataobject = New DataObject("TTCourseInfo", treeItem.DataContext)
            treeItem.IsSelected = True
            Try
                DragDrop.DoDragDrop(treeItem, dataobject, System.Windows.DragDropEffects.None)

            Catch ex As Exception

            End Try

        ElseIf DirectCast(treeItem.DataContext, TTSessionInfo).Course Is Repository.Merged OrElse DirectCast(treeItem.DataContext, TTSessionInfo).Course Is Repository.Anonymous OrElse DirectCast(treeItem.DataContext, TTSessioninfo).Course Is Repository.Simulated OrElse DirectCast(treeItem.DataContext, TTSessioninfo).Course Is Repository.Acuity OrElse DirectCast(treeItem.DataContext, TTSessioninfo).Course Is Repository.IGOR Then
                ' Sessions here cannot be dragged out, although the Anonymous course is still
                ' accepted as a drop target by DragOver and Drop.
                dataobject = New DataObject("TTSessionInfo", DirectCast(treeItem.DataContext, TTSessionInfo))
                treeItem.IsSelected = True
                Try
                    DragDrop.DoDragDrop(treeItem, dataobject, System.Windows.DragDropEffects.None)
                Catch ex As Exception

                End Try
        Else
            dataobject = New DataObject("TTSessionInfo", DirectCast(treeItem.DataContext, TTSessionInfo))
            treeItem.IsSelected = True
            Try
                DragDrop.DoDragDrop(treeItem, dataobject, System.Windows.DragDropEffects.Move)
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' DragOver fires again and again during a drag, so the list is cleared and rebuilt each time;
    ''' Drop then reads whatever the last DragOver call left in it.
    ''' </summary>
    Private Sub trvCourses_DragOver(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles trvCourses.DragOver
        'Verify that this is a valid drop and then store the drop target.
        Dim bValidDrop As Boolean = False
        ImportedSessionList.Clear()

        Try
            Dim scroll As ScrollViewer = FindScroll()
            If scroll IsNot Nothing Then
                Dim ptPosition As Point = e.GetPosition(scroll)

                ' Auto-scroll near the edges: with ActualHeight 300 and pointer Y 260, the gap of
                ' 40 is within 50, so the view scrolls down 5 units on each DragOver call; Y up to
                ' 50 scrolls up. Because of Abs, a pointer up to 50 below the bottom edge also
                ' scrolls down.
                If Math.Abs(ptPosition.Y - scroll.ActualHeight) <= 50 Then
                    scroll.ScrollToVerticalOffset(scroll.VerticalOffset + 5)
                End If

                If ptPosition.Y <= 50 Then
                    scroll.ScrollToVerticalOffset(scroll.VerticalOffset - 5)
                End If
            End If
        Catch ex As Exception
            ' FindScroll's casts can throw inside this Try, and the message box shows the error
            ' text and stack trace.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try

        ' Folders are searched through all subfolders. Every file found is added to the list,
        ' whatever its extension, but the drop is allowed only if at least one name ends in .TPZX,
        ' .TPZ or .TKZ, compared in upper case. A folder holding a.tpz and notes.txt therefore
        ' passes both files on.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim dropFileNames() As String = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
            For Each dropFileName As String In dropFileNames
                If Directory.Exists(dropFileName) Then
                    Dim files() As String = Directory.GetFiles(dropFileName, "*.*", SearchOption.AllDirectories)
                    For nIndex As Integer = 0 To files.Length - 1
                        ImportedSessionList.Add(files(nIndex))
                        If files(nIndex).ToUpper.EndsWith(".TPZX") OrElse files(nIndex).ToUpper.EndsWith(".TPZ") OrElse files(nIndex).ToUpper.EndsWith(".TKZ") Then
                            bValidDrop = True
                        End If
                    Next
                Else
                    If File.Exists(dropFileName) Then
                        ImportedSessionList.Add(dropFileName)
                        If dropFileName.ToUpper.EndsWith(".TPZX") OrElse dropFileName.ToUpper.EndsWith(".TPZ") OrElse dropFileName.ToUpper.EndsWith(".TKZ") Then
                            bValidDrop = True
                        End If
                    End If
                End If
            Next

            If bValidDrop Then
                e.Effects = DragDropEffects.Move
            Else
                e.Effects = DragDropEffects.None
                e.Handled = True
            End If
        ElseIf e.Data.GetDataPresent("TTSessionInfo") Then

            ' GetData returns Object, so Course is read late-bound from the dragged session.
            Dim oSessionCourse As TTCourseInfo = CType(e.Data.GetData("TTSessionInfo").Course, TTCourseInfo)
            Dim tree As TreeViewItem = FindAncestor(Of TreeViewItem)(DirectCast(e.OriginalSource, DependencyObject))
            If tree Is Nothing Then
                e.Effects = DragDropEffects.None
                e.Handled = True
                Return
            End If
            Dim oCourse As TTCourseInfo
            ' Dropping on a session counts as dropping on that session's course.
            If TypeOf tree.Datacontext Is TTSessionInfo Then
                oCourse = CType(tree.DataContext.Course, TTCourseInfo)
            Else
                oCourse = CType(tree.DataContext, TTCourseInfo)
            End If

            ' A session may land only on a different course that is not Merged, Simulated, Acuity
            ' or IGOR; when the drop is valid, Effects is left as the drag set it.
            If oCourse IsNot oSessionCourse AndAlso Not oCourse Is Repository.Merged AndAlso Not oCourse Is Repository.Simulated AndAlso Not oCourse Is Repository.Acuity AndAlso Not oCourse Is Repository.IGOR Then
                bValidDrop = True
            End If
            If Not bValidDrop Then
                e.Effects = DragDropEffects.None
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub trvCourses_DragEnter(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles trvCourses.DragEnter

    End Sub

    Private Sub trvCourses_Drop(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles trvCourses.Drop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Handlers receive the field itself, not a copy, and the next DragOver call clears it.
            If ImportedSessionList.Count > 0 Then
                RaiseEvent ImportSessions(ImportedSessionList)
                ' After the import the repository is filtered and the tree redrawn, so the
                ' imported sessions can appear.
                Repository.Filter("")
                UpdateDisplay()
            End If
        ElseIf e.Data.GetDataPresent("TTSessionInfo") Then

            Dim oItem As TTSessionInfo = DirectCast(e.Data.GetData("TTSessionInfo"), TTSessionInfo)
            Dim oSessionCourse As TTCourseInfo = oItem.Course

            Dim tree As TreeViewItem = FindAncestor(Of TreeViewItem)(DirectCast(e.OriginalSource, DependencyObject))
            If tree Is Nothing Then Return
            Dim oCourse As TTCourseInfo
            If TypeOf tree.Datacontext Is TTSessionInfo Then
                oCourse = CType(tree.DataContext.Course, TTCourseInfo)
            Else
                oCourse = CType(tree.DataContext, TTCourseInfo)
            End If

            ' The DragOver test is repeated because Drop still runs for a target whose effect was
            ' set to None; MoveSession redraws too, and the extra UpdateDisplay repeats that.
            If oCourse IsNot oSessionCourse AndAlso Not oCourse Is Repository.Merged AndAlso Not oCourse Is Repository.Simulated AndAlso Not oCourse Is Repository.Acuity AndAlso Not oCourse Is Repository.IGOR Then
                MoveSession(oCourse, oItem)
                UpdateDisplay()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Finds the tree's ScrollViewer by checking its direct visual children for a Border (itself a
    ''' Decorator) or other Decorator and casting its Child; a Child that is not a ScrollViewer
    ''' makes CType throw, and with no such child the result is Nothing.
    ''' </summary>
    Private Function FindScroll() As ScrollViewer
        For nIndex As Integer = 0 To VisualTreeHelper.GetChildrenCount(trvCourses) - 1
            If TypeOf (VisualTreeHelper.GetChild(trvCourses, nIndex)) Is Border Then
                Dim oBorder As Border = CType(VisualTreeHelper.GetChild(trvCourses, nIndex), Border)
                Return CType(oBorder.Child, ScrollViewer)
            ElseIf TypeOf (VisualTreeHelper.GetChild(trvCourses, nIndex)) Is Decorator Then
                Dim oBorder As Decorator = CType(VisualTreeHelper.GetChild(trvCourses, nIndex), Decorator)
                Return CType(oBorder.Child, ScrollViewer)
            End If
        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' The context-menu handlers act on oMenuItem as set by trvCourses_MouseDown; expand only
    ''' toggles courses.
    ''' </summary>
    Private Sub mnuExpand_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If oMenuItem Is Nothing Then Return
        If TypeOf oMenuItem Is TTCourseInfo Then
            oMenuItem.IsExpanded = Not oMenuItem.IsExpanded
        End If
    End Sub

    ''' <summary>
    ''' Delete, Edit and Export treat every item that is not a session as a course; unlike the
    ''' Delete key, no IsSpecialCourse check is made here.
    ''' </summary>
    Private Sub mnuDelete_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If oMenuItem Is Nothing Then Return
        If TypeOf oMenuItem Is TTSessionInfo Then
            RaiseEvent DeleteSession(CType(oMenuItem, TTSessionInfo))
        Else
            RaiseEvent DeleteCourse(CType(oMenuItem, TTCourseInfo))
        End If
    End Sub

    Private Sub mnuEdit_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If oMenuItem Is Nothing Then Return
        If TypeOf oMenuItem Is TTSessionInfo Then
            RaiseEvent EditSession(CType(oMenuItem, TTSessionInfo))
        Else
            RaiseEvent EditCourse(CType(oMenuItem, TTCourseInfo))
        End If
    End Sub

    ''' <summary>
    ''' Archive applies only to courses; Extract and CreateNewPList below apply only to sessions.
    ''' </summary>
    Private Sub mnuArchive_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If oMenuItem Is Nothing Then Return
        If TypeOf oMenuItem Is TTCourseInfo Then
            RaiseEvent ArchiveCourse(CType(oMenuItem, TTCourseInfo))
        End If
    End Sub

    Private Sub mnuExport_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If oMenuItem Is Nothing Then Return
        If TypeOf oMenuItem Is TTSessionInfo Then
            RaiseEvent ExportSession(CType(oMenuItem, TTSessionInfo))
        Else
            RaiseEvent ExportCourse(CType(oMenuItem, TTCourseInfo))
        End If
    End Sub

    Private Sub mnuExtract_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If oMenuItem Is Nothing Then Return
        If TypeOf oMenuItem Is TTSessionInfo Then
            RaiseEvent ExtractSession(CType(oMenuItem, TTSessionInfo))
        End If
    End Sub

    Private Sub mnuCreateNewPList_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If oMenuItem Is Nothing Then Return
        If TypeOf oMenuItem Is TTSessionInfo Then
            RaiseEvent CreateNewPList(CType(oMenuItem, TTSessionInfo))
        End If
    End Sub

    ''' <summary>
    ''' A double-click acts only on the selected item and stores it in oMenuItem. A session raises
    ''' ShowReports only if its FilePath exists on disk, otherwise nothing happens; any other item
    ''' raises ShowResultsView as a course.
    ''' </summary>
    Private Sub trvCourses_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles trvCourses.MouseDoubleClick
        Dim tree As TreeViewItem
        If e.OriginalSource IsNot Nothing Then
            tree = FindAncestor(Of TreeViewItem)(DirectCast(e.OriginalSource, DependencyObject))
        End If
        If tree Is Nothing Then Return
        If tree.IsSelected Then
            If tree.DataContext IsNot Nothing Then
                oMenuItem = tree.DataContext
                If oMenuItem IsNot Nothing Then
                    If TypeOf oMenuItem Is TTSessionInfo Then
                        Dim si As TTSessionInfo = CType(oMenuItem, TTSessionInfo)
                        If System.IO.File.Exists(si.FilePath) Then
                            RaiseEvent ShowReports(CType(oMenuItem, TTSessionInfo))
                        End If
                    Else
                        RaiseEvent ShowResultsView(CType(oMenuItem, TTCourseInfo))
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub trvCourses_MouseDown(sender As Object,  e As System.Windows.Input.MouseButtonEventArgs) Handles trvCourses.MouseDown

        ' Every mouse down clears the menu target; only a right-button press sets it, so a left
        ' click cannot leave an old item for the menu.
        oMenuItem = Nothing
        If e.RightButton <> System.Windows.Input.MouseButtonState.Pressed Then
            oMenuItem = Nothing
            Return
        End If

        Dim treeItem As TreeViewItem = FindAncestor(Of TreeViewItem)(DirectCast(e.OriginalSource, DependencyObject))
        If treeItem Is Nothing Then Return
        oMenuItem = treeItem.DataContext
        If oMenuItem Is Nothing Then Return
        ' Selecting the right-clicked item and focusing the tree makes the menu commands apply to
        ' the item under the pointer, not the earlier selection.
        oMenuItem.IsSelected = True
        trvCourses.Focus()

    End Sub

    Private Sub ContextMenu1_Opened(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If oMenuItem Is Nothing Then Return
        ' For a session, checkfile is called late-bound on the item as the context menu opens,
        ' before any command is chosen.
        If TypeOf oMenuItem Is TTSessionInfo Then oMenuItem.checkfile()
    End Sub

End Class
