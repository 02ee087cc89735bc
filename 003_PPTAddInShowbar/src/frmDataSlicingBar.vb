' Keeps a single shared toolbar through which the user picks one group of a demographic; each
' choice raises the shared DemographicChanged event with that group's participant list, or Nothing
' for the leading None entry. Callers go through ShowDemographic, Keystoke and HideForm, which
' create or reuse the one private instance. Combo item i above 0 maps to group i - 1. DisplaySlice
' throttles events with tmrUpdate: after one event, later choices made before the tick are parked
' in NextDemographic, and only the latest is sent when the tick fires.
Imports CYVIRO

Public Class frmDataSlicingBar

    Private Shared oForm As frmDataSlicingBar

	''' <summary>
	''' Shared, so subscribers attach to the class and keep receiving events from whichever instance
	''' is current.
	''' </summary>
	Public Shared Event DemographicChanged(ByVal oList As List(Of Lorvonia.TTSessionLibrary.TTParticipant))
	Private _Demo As Lorvonia.TTSessionLibrary.TTDemographic = Nothing
	''' <summary>
	''' While True, SelectedIndexChanged raises nothing, so clearing and refilling the list cannot
	''' fire spurious events.
	''' </summary>
	Private bSupressDemographicChange As Boolean = False

	''' <summary>
	''' Places the bar at the top of the primary working area, centred horizontally. Index is a
	''' group index: Index 0 selects combo item 1, which is group 0, and -1 selects None. The
	''' suppression flag is cleared before the index is set, so the selection raises
	''' DemographicChanged if the index actually changes.
	''' </summary>
	Public Shared Sub ShowDemographic(ByVal oDemo As Lorvonia.TTSessionLibrary.TTDemographic, ByVal Index As Integer)
        If oForm Is Nothing Then
			oForm = New frmDataSlicingBar

		End If
		
        oForm._Demo = oDemo
        'Get the first screen and move us there
        Dim Screen As Screen = Screen.PrimaryScreen
        oForm.Top = Screen.WorkingArea.Top
        oForm.Left = ((Screen.WorkingArea.Width - oForm.Width) / 2) + Screen.WorkingArea.Left
        ' When the bar overlaps m_ofrmMain vertically, it moves beside it: to its right if its
        ' left edge falls inside, otherwise to its left if its right edge falls inside.
        If m_ofrmMain.Top < oForm.Bottom AndAlso m_ofrmMain.Bottom > oForm.Top Then
            If oForm.Left > m_ofrmMain.Left AndAlso oForm.Left < m_ofrmMain.Right Then
                oForm.Left = m_ofrmMain.Right
            ElseIf oForm.Right < m_ofrmMain.Right AndAlso oForm.Right > m_ofrmMain.Left Then
                oForm.Left = m_ofrmMain.Left - oForm.Width
            End If
        End If
        oForm.bSupressDemographicChange = True
        oForm.PopulateDemographics(oForm._Demo)
        oForm.bSupressDemographicChange = False
		oForm.cboDemographic.SelectedIndex = Index + 1
		Application.DoEvents()
		oForm.bSupressDemographicChange = False
		oForm.Show()
	End Sub

	''' <summary>
	''' "n" selects None. "g" advances and wraps, so with 3 groups and item 3 selected the next
	''' index 4 is not below the count of 4 and the choice returns to 0. Any other key drops a
	''' leading uppercase "D" and is read as a combo index, so "D1" picks the first group; CInt
	''' throws on non-numeric text.
	''' </summary>
	Public Shared Sub Keystoke(ByVal sKey As String)
        If oForm IsNot Nothing AndAlso oForm.IsDisposed = False Then
            If oForm.Visible = True Then
                Dim iIndex As Integer
                Select Case LCase(sKey)
                    Case "n"
                        oForm.cboDemographic.SelectedIndex = 0
                    Case "g"
                        iIndex = (oForm.cboDemographic.SelectedIndex + 1)
                        If oForm.cboDemographic.Items.Count > iIndex Then
                            oForm.cboDemographic.SelectedIndex = iIndex

                        Else
                            oForm.cboDemographic.SelectedIndex = 0

                        End If
                    Case Else
                        If sKey.StartsWith("D") Then sKey = sKey.Substring(1)
                        iIndex = CInt(sKey)
                        ' The highest combo index equals GroupCount, because item 0 is None.
                        If iIndex <= oForm._Demo.GroupCount Then
                            oForm.cboDemographic.SelectedIndex = iIndex

                        End If
                End Select
            End If

        End If

    End Sub

    Public Shared Sub HideForm()
        If oForm IsNot Nothing AndAlso oForm.IsDisposed = False Then
            oForm.Hide()

        End If
    End Sub

    Const WS_EX_NOACTIVATE As Integer = &H8000000
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or WS_EX_NOACTIVATE
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Nothing for None, otherwise the list of the selected group.
    ''' </summary>
    Private ReadOnly Property Participants As List(Of Lorvonia.TTSessionLibrary.TTParticipant)
        Get
            If Me.cboDemographic.SelectedIndex < 1 Then Return Nothing
            Return _Demo.GroupList(Me.cboDemographic.SelectedIndex - 1)

        End Get
    End Property

    Private Sub PopulateDemographics(ByVal oDemo As Lorvonia.TTSessionLibrary.TTDemographic)
        Dim currentString As String = ""


        Me.cboDemographic.Items.Clear()
        Me.cboDemographic.Items.Add(My.Resources.Localization.None)
        For iCount As Integer = 0 To oDemo.GroupCount - 1
            'Shorten the string is too long
            currentString = oDemo.GroupName(iCount)
            ' Longer names show 28 characters plus "...", so a 40-character name becomes 31
            ' characters.
            If currentString.Length > 28 Then currentString = currentString.Substring(0, 28) + "..."
            Me.cboDemographic.Items.Add(currentString)
        Next
    End Sub

    Private Sub DisplaySlice(ByVal oNew As List(Of Lorvonia.TTSessionLibrary.TTParticipant))
        ' Within the throttle window the newest request only overwrites the pending one, so the
        ' last choice wins.
        If Me.tmrUpdate.Enabled = True Then
            Me.NextDemographic = oNew
            Exit Sub

        End If
        ' A reference comparison, so resending the list already reported raises no event and does
        ' not restart the timer.
        If Not Me.LastDemographic Is oNew Then
            Me.tmrUpdate.Start()
            Me.LastDemographic = oNew
            RaiseEvent DemographicChanged(oNew)
        End If
        ' Resetting the pending list means a tick with no newer request just resends the last
        ' list, which the check above ignores.
        Me.NextDemographic = Me.LastDemographic

    End Sub

    Private Sub cboDemographic_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDemographic.DropDown
        ' Records the window that was in front when the list opens so DropDownClosed can bring it
        ' back after the choice.
        Me.oCurrentHandle = WindowsAPI.GetForegroundWindow()

    End Sub

    Private Sub cboDemographic_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDemographic.DropDownClosed
        WindowsAPI.SetForegroundWindow(Me.oCurrentHandle)

    End Sub

    Private Sub cboDemographic_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDemographic.SelectedIndexChanged
        If bSupressDemographicChange = True Then Exit Sub
        If Me.cboDemographic.SelectedIndex < 1 Then
            DisplaySlice(Nothing)
            Exit Sub

        End If
        DisplaySlice(_Demo.GroupList(Me.cboDemographic.SelectedIndex - 1))
    End Sub

	''' <summary>
	''' Private, so the only instance is the one made by ShowDemographic.
	''' </summary>
	Private Sub New()
		' This call is required by the designer.
		InitializeComponent()

	End Sub

	Dim LastDemographic As List(Of Lorvonia.TTSessionLibrary.TTParticipant) = Nothing
	Dim NextDemographic As List(Of Lorvonia.TTSessionLibrary.TTParticipant) = Nothing
    Dim oCurrentHandle As IntPtr

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
		HideForm()

	End Sub

	Private Sub tmrUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick
		' The timer is stopped first; otherwise DisplaySlice would see it running and merely park
		' the pending list again.
		Me.tmrUpdate.Enabled = False
		DisplaySlice(Me.NextDemographic)

	End Sub

	Private Sub lblSlicedBy_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSlicedBy.SizeChanged
		' Keeps the combo's right edge fixed as the label resizes: combo left 100 and width 150
		' with label left 5 and width 120 give left 135 and width 115.
		Dim iRightEdge As Integer = Me.cboDemographic.Left + Me.cboDemographic.Width
		Me.cboDemographic.Left = Me.lblSlicedBy.Left + Me.lblSlicedBy.Width + 10
		Me.cboDemographic.Width = iRightEdge - Me.cboDemographic.Left
		
	End Sub
End Class
