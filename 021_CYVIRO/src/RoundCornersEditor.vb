Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports Microsoft.VisualBasic

''' <summary>
''' Designer drop-down for PillBoxForm.PillBoxFormCorners: one checkbox per corner flag, combined
''' back into a single flags value when the drop-down closes.
''' </summary>
Public Class RoundCornersEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        ' We use a drop down list so we return DropDown
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext,
                                        ByVal provider As IServiceProvider,
                                        ByVal value As Object) As Object
        ' Anything other than the corners enum, or a missing provider, is handed back unchanged so
        ' the property keeps its old value.
        If Not (TypeOf value Is PillBoxForm.PillBoxFormCorners) OrElse (provider Is Nothing) Then
            Return value ' can't edit!
        End If
        ' Get the editor service.
        Dim editorService As IWindowsFormsEditorService = TryCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        If editorService Is Nothing Then
            Return value
        End If
        ' Create a drop down listbox.
        Dim listBox As New CheckedListBox()
        listBox.BorderStyle = BorderStyle.None
        listBox.CheckOnClick = True

        ' Initial checks are read from the corners value being edited. Item text must match the
        ' enum member names exactly, because the checked items are parsed back with Enum.Parse below.
        listBox.Items.Add("TopLeft", (CType(value, PillBoxForm.PillBoxFormCorners) And PillBoxForm.PillBoxFormCorners.TopLeft) = PillBoxForm.PillBoxFormCorners.TopLeft)
        listBox.Items.Add("TopRight", (CType(value, PillBoxForm.PillBoxFormCorners) And PillBoxForm.PillBoxFormCorners.TopRight) = PillBoxForm.PillBoxFormCorners.TopRight)
        listBox.Items.Add("BottomLeft", (CType(value, PillBoxForm.PillBoxFormCorners) And PillBoxForm.PillBoxFormCorners.BottomLeft) = PillBoxForm.PillBoxFormCorners.BottomLeft)
        listBox.Items.Add("BottomRight", (CType(value, PillBoxForm.PillBoxFormCorners) And PillBoxForm.PillBoxFormCorners.BottomRight) = PillBoxForm.PillBoxFormCorners.BottomRight)
        ' Drop down the control. This will block until the control is closed.
        editorService.DropDownControl(listBox)
        ' Set the corners based on the selected items.
        Dim NewCorners As PillBoxForm.PillBoxFormCorners
        ' NewCorners starts at zero, so no checked items yields no rounded corners. Checking
        ' TopLeft and BottomRight yields TopLeft Or BottomRight.
        For Each item As Object In listBox.CheckedItems
            NewCorners = NewCorners Or CType([Enum].Parse(GetType(PillBoxForm.PillBoxFormCorners), item.ToString()), PillBoxForm.PillBoxFormCorners)

        Next
        listBox.Dispose()
        editorService.CloseDropDown()
        Return NewCorners
    End Function

End Class
