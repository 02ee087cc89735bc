' Design-time drop-down editor for a Corners flags value. EditValue shows a CheckedListBox with
' one item per corner, pre-checked from the current value, and ORs together the corners still
' checked when the drop-down closes; checking TopLeft and BottomRight yields TopLeft Or
' BottomRight. GetEditStyle makes the property grid show the drop-down arrow. Without a Corners
' value or an editor service, the value is returned unchanged.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports TurningControls
Imports Common

Public Class TTButtonRoundCornersEditor
  Inherits UITypeEditor

  Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
    Return UITypeEditorEditStyle.DropDown
  End Function

  Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
    If (Not value Is Nothing AndAlso TypeOf value Is Corners AndAlso Not provider Is Nothing) Then
      Dim editorService As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
      If (Not editorService Is Nothing) Then
        Dim newCorners As Corners = Nothing
        Dim listBox As CheckedListBox = New CheckedListBox()
        With listBox
          .BorderStyle = BorderStyle.None
          .CheckOnClick = True
          ' Initial checks are read from the Corners value being edited.
          .Items.Add("TopLeft", ((CType(value, Corners) And Corners.TopLeft) = Corners.TopLeft))
          .Items.Add("TopRight", ((CType(value, Corners) And Corners.TopRight) = Corners.TopRight))
          .Items.Add("BottomLeft", ((CType(value, Corners) And Corners.BottomLeft) = Corners.BottomLeft))
          .Items.Add("BottomRight", ((CType(value, Corners) And Corners.BottomRight) = Corners.BottomRight))
        End With
        ' DropDownControl blocks until the user dismisses the drop-down, so the loop below reads
        ' the final checks.
        editorService.DropDownControl(listBox)
        For Each i As Object In listBox.CheckedItems
          ' Item text must match Corners member names for Enum.Parse; with nothing checked, newCorners
          ' stays Nothing, which is zero.
          newCorners = (newCorners Or CType([Enum].Parse(GetType(Corners), i.ToString), Corners))
        Next
        ' The list box exists only for this drop-down, so it is disposed once its checks are read.
        listBox.Dispose()
        editorService.CloseDropDown()
        Return newCorners
      End If
    End If
    Return value
  End Function
End Class
