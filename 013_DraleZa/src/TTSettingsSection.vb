' Base of the settings sections written in code (Anywhere, self-paced): each control edits one TCSettings property of g_oSettings.
Public Class TTSettingsSection
    Inherits UserControl
    Implements iTTSettingsControl

    ''' <summary>
    ''' The controls are stacked top to bottom in the order they are added, and the panel scrolls
    ''' instead of wrapping.
    ''' </summary>
    Private ReadOnly pnlItems As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True, .Padding = New Padding(12)}
    ''' <summary>
    ''' _loaders holds one closure per control that copies a setting into that control. _properties
    ''' holds the matching property names in the same order, and RestoreDefaults uses them.
    ''' </summary>
    Private ReadOnly _loaders As New List(Of Action(Of TCSettings))
    Private ReadOnly _properties As New List(Of String)

    Public Sub New()
        Controls.Add(pnlItems)
    End Sub

    ''' <summary>
    ''' The property is looked up by name on every use. A misspelled name gives Nothing, and that
    ''' fails only when the control is loaded or changed.
    ''' </summary>
    Private Shared Function Prop(ByVal sName As String) As Reflection.PropertyInfo
        Return GetType(TCSettings).GetProperty(sName)
    End Function

    Protected Sub AddCheck(ByVal sText As String, ByVal sProperty As String)
        Dim chk As New CheckBox With {.Text = sText, .AutoSize = True}
        _properties.Add(sProperty)
        ' The loader reads from the object passed in, but the change handler always writes to
        ' g_oSettings. Setting Checked during loading raises CheckedChanged, which writes the same
        ' value straight back.
        _loaders.Add(Sub(s) chk.Checked = CBool(Prop(sProperty).GetValue(s)))
        AddHandler chk.CheckedChanged, Sub() Prop(sProperty).SetValue(g_oSettings, chk.Checked)
        pnlItems.Controls.Add(chk)
    End Sub

    Protected Sub AddNumber(ByVal sText As String, ByVal sProperty As String, ByVal iMin As Integer, ByVal iMax As Integer)
        Dim nud As New NumericUpDown With {.Minimum = iMin, .Maximum = iMax, .Width = 80}
        _properties.Add(sProperty)
        ' The value is clamped so NumericUpDown does not throw. For example, a stored 30 with a
        ' maximum of 23 is shown as 23, and the ValueChanged that follows writes 23 into
        ' g_oSettings.
        _loaders.Add(Sub(s) nud.Value = Math.Max(iMin, Math.Min(iMax, CInt(Prop(sProperty).GetValue(s)))))
        ' The Decimal is converted to Integer before the reflective SetValue.
        AddHandler nud.ValueChanged, Sub() Prop(sProperty).SetValue(g_oSettings, CInt(nud.Value))
        Dim row As New FlowLayoutPanel With {.AutoSize = True}
        row.Controls.Add(New Label With {.Text = sText, .AutoSize = True, .Padding = New Padding(0, 4, 0, 0)})
        row.Controls.Add(nud)
        pnlItems.Controls.Add(row)
    End Sub

    Protected Sub AddText(ByVal sText As String, ByVal sProperty As String)
        Dim txt As New TextBox With {.Width = 300}
        _properties.Add(sProperty)
        _loaders.Add(Sub(s) txt.Text = CStr(Prop(sProperty).GetValue(s)))
        AddHandler txt.TextChanged, Sub() Prop(sProperty).SetValue(g_oSettings, txt.Text)
        pnlItems.Controls.Add(New Label With {.Text = sText, .AutoSize = True})
        pnlItems.Controls.Add(txt)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Loading waits until OnLoad rather than the constructor, so a subclass can add all its
        ' controls in its own constructor first.
        LoadSettings(g_oSettings)
    End Sub

    ''' <summary>Shows the given settings; each change goes to g_oSettings.</summary>
    Private Sub LoadSettings(ByVal oSettings As TCSettings)
        For Each oLoad In _loaders
            oLoad(oSettings)
        Next
    End Sub

    ''' <summary>Puts this section's settings back to a new TCSettings' defaults and shows them.</summary>
    Public Sub RestoreDefaults() Implements iTTSettingsControl.RestoreDefaults
        ' Only the properties this section registered are reset, and every other part of
        ' g_oSettings is left untouched. The reload that follows raises the change handlers, which
        ' write the same values again.
        Dim oDefaults As New TCSettings
        For Each sName In _properties
            Prop(sName).SetValue(g_oSettings, Prop(sName).GetValue(oDefaults))
        Next
        LoadSettings(g_oSettings)
    End Sub
End Class
