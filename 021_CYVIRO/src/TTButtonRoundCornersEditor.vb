Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports TurningControls
Imports Common

''' <summary>
''' Designer drop-down editor that shows a Corners flag value as four check boxes.
''' </summary>
Public Class TTButtonRoundCornersEditor
  Inherits UITypeEditor

  Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
    Return UITypeEditorEditStyle.DropDown
  End Function

  Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
    ' Without a Corners value or an editor service, the value is returned unchanged.
    If (Not value Is Nothing AndAlso TypeOf value Is Corners AndAlso Not provider Is Nothing) Then
      Dim l_IWFES As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
      If (Not l_IWFES Is Nothing) Then
        Dim l_CC As Corners = Nothing
        Dim l_CLB As CheckedListBox = New CheckedListBox()
        With l_CLB
          .BorderStyle = BorderStyle.None
          .CheckOnClick = True
          ' Initial checks are read from the Corners value being edited.
          .Items.Add("TopLeft", ((CType(value, Corners) And Corners.TopLeft) = Corners.TopLeft))
          .Items.Add("TopRight", ((CType(value, Corners) And Corners.TopRight) = Corners.TopRight))
          .Items.Add("BottomLeft", ((CType(value, Corners) And Corners.BottomLeft) = Corners.BottomLeft))
          .Items.Add("BottomRight", ((CType(value, Corners) And Corners.BottomRight) = Corners.BottomRight))
        End With
        ' Blocks until the drop-down closes.
        l_IWFES.DropDownControl(l_CLB)
        For Each i As Object In l_CLB.CheckedItems
          ' Item text must match Corners member names for Enum.Parse; with nothing checked, l_CC
          ' stays Nothing, which is zero.
          l_CC = (l_CC Or CType([Enum].Parse(GetType(Corners), i.ToString), Corners))
        Next
        l_CLB.Dispose()
        l_IWFES.CloseDropDown()
        Return l_CC
      End If
    End If
    Return value
  End Function
End Class
