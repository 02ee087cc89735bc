''' <summary>
''' Lets the user pick two polling slides, each multiple-choice or true/false, from the active
''' presentation, and hands them back through Primary and Secondary with an OK dialog result. The
''' constructor fills both combo boxes from the slides. Choosing a slide in one combo rebuilds the
''' other combo without that slide. The _rebuilding flag stops each rebuild's own selection change
''' from re-entering the handlers. OK stays disabled until both properties hold a slide.
''' </summary>
Public Class frmAddComparativeLink
    Private _Primary As TPPollingSlide
    Public Property Primary() As TPPollingSlide
        Get
            Return _Primary
        End Get
        Set(value As TPPollingSlide)
            _Primary = value
        End Set
    End Property
    Private _Secondary As TPPollingSlide
    Public Property Secondary() As TPPollingSlide
        Get
            Return _Secondary
        End Get
        Set(value As TPPollingSlide)
            _Secondary = value
        End Set
    End Property
    ''' <summary>
    ''' Every listed slide in presentation order. RebuildCombo refills from here, so a rebuilt combo
    ''' keeps that order minus the excluded slide.
    ''' </summary>
    Private _list As New List(Of TPPollingSlide)
    ''' <summary>
    ''' Set only while RebuildCombo is changing a combo's items, so the SelectedIndexChanged
    ''' handlers return at once.
    ''' </summary>
    Private _rebuilding As Boolean

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        PopulateQuestionLists()
        ' Neither combo has a selection yet, so there is nothing to confirm.
        OK_Button.Enabled = False
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Primary = CType(cboPrimary.SelectedItem, TPPollingSlide)
        Secondary = CType(cboSecondary.SelectedItem, TPPollingSlide)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub PopulateQuestionLists()
        cboPrimary.Items.Clear()
        cboSecondary.Items.Clear()
        cboPrimary.DisplayMember = "DisplayTitle"
        cboSecondary.DisplayMember = "DisplayTitle"

        Dim oPPTSlide As ITPSlide
        ' Only the keys are used, as a set of GUIDs already seen.
        Dim SlideGuidDict As New SortedList(Of Guid, String)
        'Populate list of polling slides from PPT slides 
        If (PPApp.Presentations.Count > 0) Then

            For i As Integer = 1 To PPApp.ActivePresentation.Slides.Count
                oPPTSlide = TPSlides.LoadSlide(PPApp.ActivePresentation.Slides(i), False)
                If oPPTSlide IsNot Nothing AndAlso oPPTSlide.IsPollingSlide Then
                    ' The first slide with a given GUID keeps it. Any later slide carrying the
                    ' same GUID gets a fresh one, saved to the slide, so every polling slide ends
                    ' with a distinct GUID.
                    If SlideGuidDict.ContainsKey(oPPTSlide.SlideGUID) Then
                        oPPTSlide.SlideGUID = Guid.NewGuid()
                        oPPTSlide.SaveSlide()
                        SlideGuidDict.Add(oPPTSlide.SlideGUID, "")
                    Else
                        SlideGuidDict.Add(oPPTSlide.SlideGUID, "")
                    End If
                    ' Other polling slide types still count toward the GUID check above but are
                    ' not offered in the combos.
                    Select Case oPPTSlide.SlideType
                        Case ITPSlide.TPSlideType.MultiChoiceSlide, ITPSlide.TPSlideType.TrueFalse
                            _list.Add(DirectCast(oPPTSlide, TPPollingSlide))
                            cboPrimary.Items.Add(oPPTSlide)
                            cboSecondary.Items.Add(oPPTSlide)
                    End Select
                End If
            Next
        End If
    End Sub

    Private Sub RebuildCombo(ByVal oCombo As ComboBox, ByVal ExcludedItem As TPPollingSlide)
        ' Clearing the items drops the selection, so it is captured first.
        Dim oCurrent As TPPollingSlide = DirectCast(oCombo.SelectedItem, TPPollingSlide)
        _rebuilding = True
        oCombo.Items.Clear()
        For i As Integer = 0 To _list.Count - 1
            If Not _list.Item(i) Is ExcludedItem Then
                oCombo.Items.Add(_list.Item(i))
            End If
        Next
        ' If the remembered slide is the one just excluded, it is no longer in the items and the
        ' combo is left with no selection.
        oCombo.SelectedItem = oCurrent
        _rebuilding = False
    End Sub

    Private Sub cboPrimary_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboPrimary.SelectedIndexChanged
        If _rebuilding Then Return
        ' The other combo is rebuilt only when the chosen slide differs from the stored one.
        ' Reselecting the same slide skips the rebuild.
        If Not Primary Is cboPrimary.SelectedItem Then
            RebuildCombo(cboSecondary, DirectCast(cboPrimary.SelectedItem, TPPollingSlide))
        End If

        Primary = DirectCast(cboPrimary.SelectedItem, TPPollingSlide)

        If Not Primary Is Nothing AndAlso Not Secondary Is Nothing Then
            OK_Button.Enabled = True
        Else
            OK_Button.Enabled = False
        End If
    End Sub

    Private Sub cboSecondary_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSecondary.SelectedIndexChanged
        If _rebuilding Then Return
        If Not Secondary Is cboSecondary.SelectedItem Then
            RebuildCombo(cboPrimary, DirectCast(cboSecondary.SelectedItem, TPPollingSlide))
        End If

        Secondary = DirectCast(cboSecondary.SelectedItem, TPPollingSlide)

        If Not Primary Is Nothing AndAlso Not Secondary Is Nothing Then
            OK_Button.Enabled = True
        Else
            OK_Button.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pulls the dialog to the front on every tick, so it stays visible over other windows.
    ''' </summary>
    Private Sub tmrKeepOnTop_Tick(sender As System.Object, e As System.EventArgs) Handles tmrKeepOnTop.Tick
        Me.BringToFront()
    End Sub
End Class
