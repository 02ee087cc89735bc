Imports PPTAddin

''' <summary>The add-in's dialogs and task pane as their jobs open them: each shown control lies inside its container
''' (or one that scrolls) and no two shown controls side by side cover each other.</summary>
<Collection("addin")>
Public Class LayoutTests
    Private ReadOnly fx As AddinFixture

    Public Sub New(fixture As AddinFixture)
        fx = fixture
        Assert.True(fx.WaitFor(Function() ControlModule.ServerFound), "ServerFound")
    End Sub

    ''' <summary>Controls outside their container, and shown siblings that overlap; an empty list when laid out.</summary>
    Private Shared Function Faults(ByVal parent As Control) As List(Of String)
        Dim found As New List(Of String)
        Dim shown = parent.Controls.Cast(Of Control)().Where(Function(c) c.Visible).ToList()
        Dim scrolls = TypeOf parent Is ScrollableControl AndAlso CType(parent, ScrollableControl).AutoScroll
        For Each c In shown
            If Not scrolls AndAlso Not parent.ClientRectangle.Contains(c.Bounds) Then found.Add(c.Name & " " & c.Bounds.ToString() & " outside " & parent.Name & " " & parent.ClientSize.ToString())
            For Each d In shown.Skip(shown.IndexOf(c) + 1).Where(Function(x) x.Bounds.IntersectsWith(c.Bounds))
                If Not Note(c, d) AndAlso Not Note(d, c) Then found.Add(c.Name & " covers " & d.Name)
            Next
            found.AddRange(Faults(c))
        Next
        Return found
    End Function

    ''' <summary>A label behind a container: the "nothing selected" note that the container hides while it is shown.</summary>
    Private Shared Function Note(ByVal label As Control, ByVal container As Control) As Boolean
        Return TypeOf label Is Label AndAlso container.Controls.Count > 0 AndAlso label.Parent.Controls.GetChildIndex(label) > label.Parent.Controls.GetChildIndex(container)
    End Function

    Private Sub DialogLaidOut(Of T As Form)(ByVal id As String, Optional ByVal work As Action(Of T) = Nothing)
        ClickWithDialog(Of T)(fx, id, Sub(f)
                                          Assert.Empty(Faults(f))
                                          If work IsNot Nothing Then work(f)
                                      End Sub)
    End Sub

    <Fact>
    Public Sub DialogsAndTaskPane_ShowEveryControlInsideAndApart()
        NewPresentation(fx)
        Click(fx, "MultipleChoice")
        Click(fx, "TrueFalse")
        DialogLaidOut(Of frmAddComparativeLink)("ComparativeLinks")
        ControlModule.g_oSettings.SuppressDemographicWarning = True
        DialogLaidOut(Of frmAddDemographicComparison)("DemoCompare")
        DialogLaidOut(Of frmRankingWizard)("RankingWizard", Sub(f)
                                                                Member(Of ListBox)(f, "lstItems").Items.AddRange({"Apples", "Pears"})
                                                                Member(Of TextBox)(f, "txtXAxis").Text = "Taste"
                                                                Member(Of Button)(f, "btnContinue").PerformClick()
                                                                Assert.Empty(Faults(f))
                                                            End Sub)

        ' The task pane on a question slide, its chart and countdown settings, then on a competition slide.
        fx.OnUI(Sub() fx.Host.Show())
        Try
            Click(fx, "TaskPane")
            Click(fx, "Square")
            Dim pane = fx.OnUI(Function() CType(Common.questionSettingsPane, Control))
            For Each page In {0, 1}
                fx.OnUI(Sub() Common.questionSettingsPane.tabOptions.SelectedIndex = page)
                Assert.Empty(fx.OnUI(Function() Faults(pane)))
            Next
            Click(fx, "RacingBoard")
            Assert.Empty(fx.OnUI(Function() Faults(pane)))
        Finally
            fx.OnUI(Sub() fx.Host.Hide())
        End Try

        ' A chart put on a plain slide asks first.
        fx.OnUI(Sub() fx.App.ActivePresentation.Slides.Add(fx.App.ActivePresentation.Slides.Count + 1, CType(12, Microsoft.Office.Interop.PowerPoint.PpSlideLayout)).Select())
        DialogLaidOut(Of frmInsertChartWarning)("Pie")
    End Sub
End Class
