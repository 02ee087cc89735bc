' Contract for showing M2M results, with a seconds value, in a PowerPoint shape.
Imports Microsoft.Office.Interop.PowerPoint
Public Interface IM2MChart
    Sub ShowM2MResults(data As String, seconds As Integer, ByRef chartShape As Shape)
End Interface
