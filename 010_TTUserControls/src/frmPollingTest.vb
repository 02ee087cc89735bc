' A form that serves as a polling target and shows, one row per device, the latest response or
' feedback text each device sent. Loading the form raises StartPolling and closing it raises
' EndPolling. Response and Feedback share one row-update routine: normalize the device ID, reuse
' or add the row tracked in oList, then select it and refresh the device count in the first column
' header. Clicking a column sorts the rows once through the nested comparer.
Imports Lorvonia.TTResponseSources

Public Class frmPollingTest
    Implements iTTPollingObject

    ''' <summary>
    ''' Maps each device ID, after leading zeros are trimmed, to its row, so "007" and "7" share one
    ''' row. Its Count drives the header text.
    ''' </summary>
    Private oList As New SortedList(Of String, ListViewItem)
    Public Event EndPolling() Implements iTTPollingObject.EndPolling
    Public Event StartPolling() Implements iTTPollingObject.StartPolling

    Private oSorter As New PollingTestSorter


    ''' <summary>
    ''' Fixed answers: index 0 gives "1", and with AnswerCount 10 the answers are "1" to "10". The
    ''' Integer sum is implicitly converted to String.
    ''' </summary>
    Public ReadOnly Property Answer(Index As Integer) As String Implements iTTPollingObject.Answer
        Get
            Return Index + 1
        End Get
    End Property

    Public ReadOnly Property AnswerCount() As Integer Implements iTTPollingObject.AnswerCount
        Get
            Return 10
        End Get
    End Property

    ''' <summary>
    ''' The setter ignores its value, so the bullet style always reads back as numeric.
    ''' </summary>
    Public Property BulletStyle() As Lorvonia.TTSessionLibrary.TTBulletStyle Implements iTTPollingObject.BulletStyle
        Get
            Return Lorvonia.TTSessionLibrary.TTBulletStyle.NUMERIC
        End Get
        Set(value As Lorvonia.TTSessionLibrary.TTBulletStyle)
            'Do nothing
        End Set
    End Property

    Public Sub Feedback(Source As String, DeviceID As String, Feedback As String) Implements iTTPollingObject.Feedback
        ' IDs are trimmed before the lookup so that padded and unpadded forms of one ID hit the
        ' same key.
        DeviceID = Common.LTrimZeros(DeviceID)
        ' One specific source name is replaced by the localized mobile label for display.
        If Source = "ResponseWare" Then
            Source = My.Resources.Localization.Mobile
        End If
        ' An existing row is overwritten in place. Subitem 1 holds the source and subitem 2 the
        ' text, matching the column indexes the sorter uses.
        If oList.ContainsKey(DeviceID) Then
            Dim oItem As ListViewItem = oList(DeviceID)
            oItem.SubItems(1).Text = Source
            oItem.SubItems(2).Text = Feedback
        Else
            'Add this item.
            Dim oNewItem As ListViewItem = lstvPollingTest.Items.Add(DeviceID)
            oNewItem.SubItems.Add(Source)
            oNewItem.SubItems.Add(Feedback)
            oList.Add(DeviceID, oNewItem)
        End If
        oList(DeviceID).Selected = True
        oList(DeviceID).EnsureVisible()
        ' For example, after three distinct devices the header is formatted with "3". Repeat
        ' messages from a device leave the count unchanged.
        lstvPollingTest.Columns(0).Text = Common.DisplayString(My.Resources.Localization.DeviceIdColumnCount, CStr(oList.Count))
    End Sub

    ''' <summary>
    ''' Always reports polling as active. Assignments are ignored.
    ''' </summary>
    Public Property IsPolling() As Boolean Implements iTTPollingObject.IsPolling
        Get
            Return True
        End Get
        Set(value As Boolean)
            'Do nothing here.
        End Set
    End Property

    ''' <summary>
    ''' Same steps as Feedback, except that the response text goes into subitem 2.
    ''' </summary>
    Public Sub Response(Source As String, DeviceID As String, Response As String) Implements iTTPollingObject.Response
        DeviceID = Common.LTrimZeros(DeviceID)
        If Source = "ResponseWare" Then
            Source = My.Resources.Localization.Mobile
        End If
        If oList.ContainsKey(DeviceID) Then
            Dim oItem As ListViewItem = oList(DeviceID)
            oItem.SubItems(1).Text = Source
            oItem.SubItems(2).Text = Response
        Else
            'Add this item.
            Dim oNewItem As ListViewItem = lstvPollingTest.Items.Add(DeviceID)
            oNewItem.SubItems.Add(Source)
            oNewItem.SubItems.Add(Response)
            oList.Add(DeviceID, oNewItem)
        End If
        oList(DeviceID).Selected = True
        oList(DeviceID).EnsureVisible()
        lstvPollingTest.Columns(0).Text = Common.DisplayString(My.Resources.Localization.DeviceIdColumnCount, CStr(oList.Count))
    End Sub

    Public ReadOnly Property Title() As String Implements iTTPollingObject.Title
        Get
            Return My.Resources.Localization.PollingTestTitle
        End Get
    End Property

    Private Sub frmPollingTest_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RaiseEvent EndPolling()
    End Sub

    Private Sub frmPollingTest_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RaiseEvent StartPolling()
        ' Keeps the test window above other windows while devices report in.
        Me.TopMost = True
        Me.BringToFront()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    'Listview column click event for sorting
    Private Sub lstvPollingTest_ColumnClick(sender As Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles lstvPollingTest.ColumnClick
        'Prepare the ListView control and the sorter
        lstvPollingTest.ListViewItemSorter = oSorter
        ' Each click sorts ascending. Clicking the same column again does not reverse the order.
        lstvPollingTest.Sorting = SortOrder.Ascending
        Select Case e.Column
            Case 0
                oSorter.CompareType = PollingTestSorter.ePollingTestSort.DeviceID
            Case 1
                oSorter.CompareType = PollingTestSorter.ePollingTestSort.Source
            Case 2
                oSorter.CompareType = PollingTestSorter.ePollingTestSort.Response
            Case Else
                ' Columns other than 0–2 leave the order unchanged.
                oSorter.CompareType = PollingTestSorter.ePollingTestSort.None
                lstvPollingTest.Sorting = SortOrder.None
        End Select
        'perform the sort
        lstvPollingTest.Sort()
        ' The sorter is detached after this one-time sort so that later inserts do not run this
        ' comparer.
        lstvPollingTest.ListViewItemSorter = Nothing
    End Sub

    Public Sub DevicesChanged(oResponseSource As TTResponseSource) Implements iTTPollingObject.DevicesChanged
        'Do nothing
    End Sub

    Private Class PollingTestSorter
        Implements IComparer

        ''' <summary>
        ''' Values equal the list view column indexes that the click handler maps from.
        ''' </summary>
        Enum ePollingTestSort
            None = -1
            DeviceID = 0
            Source = 1
            Response = 2
        End Enum
        Sub New()
            MyBase.New()
            Me.CompareType = ePollingTestSort.None
        End Sub
        Public Property CompareType() As ePollingTestSort
        ''' <summary>
        ''' Ties on source or response fall back to device ID. For example, two rows with the same
        ''' source and IDs "12" and "3" order "12" first, because the IDs are compared as text, not
        ''' numbers.
        ''' </summary>
        Public Function Compare(x As Object, y As Object) As Integer Implements System.Collections.IComparer.Compare
            'Convert to listview items for more specific properties.
            Dim oItemX As ListViewItem = CType(x, ListViewItem)
            Dim oItemY As ListViewItem = CType(y, ListViewItem)
            'Can really only sort on the strings, so do that now.
            Dim iCompare As Integer = 0
            Select Case CompareType
                Case ePollingTestSort.DeviceID
                    Return String.Compare(oItemX.SubItems(0).Text, oItemY.SubItems(0).Text)
                Case ePollingTestSort.Source
                    iCompare = String.Compare(oItemX.SubItems(1).Text, oItemY.SubItems(1).Text)
                Case ePollingTestSort.Response
                    iCompare = String.Compare(oItemX.SubItems(2).Text, oItemY.SubItems(2).Text)
                Case Else
                    ' With no sort column chosen, every pair counts as equal.
                    Return 0
            End Select
            If iCompare = 0 Then
                Return String.Compare(oItemX.SubItems(0).Text, oItemY.SubItems(0).Text)
            Else
                Return iCompare
            End If
        End Function
    End Class
End Class
