Imports Lorvonia.TTSessionLibrary
Imports System.Drawing

' This is a helper class that applications outside of the DLL can use without knowing 
' the interior layout of the control module.

Public Class TPControlInfo
    ''' <summary>
    ''' Size, location and anchoring the host applies when placing the control.
    ''' </summary>
    Public ControlSize As Size
    Public ControlLoc As Point
    Public ControlAnchor As AnchorStyles
End Class
