' Read-only view of a result slide: its question, its PowerPoint slide, its bullet texts and a
' default placement rectangle.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports TTUtils
Imports Lorvonia.TTSessionLibrary

Public Interface ITPResultSlide
    ReadOnly Property Question As TTQuestion
    ReadOnly Property DefaultPosition As RectangleF
    ReadOnly Property Bullets As String()
    ReadOnly Property PowerPointSlide As Slide
End Interface
