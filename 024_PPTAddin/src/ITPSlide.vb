''' <summary>
''' Declares the slide-type and slide-layout enums, plus Delete and Validate members that each take
''' a PowerPoint presentation. The two enums share member names but not values: BLANK is 1 as a type
''' and 0 as a layout, and only the layout has INHERIT, at -1.
''' </summary>
Interface ITPSlide
    Enum TPSlideType As Integer
        BLANK = 1
        PLAIN = 2 'use this if you just want an ordinary slide
        POLLING_OPEN = 3
        POLLING_OPEN_ANSWERS = 4
        POLLING_CLOSED_NO_CHART = 5
        POLLING_CLOSED_CHART = 6
        POLLING_OPEN_URL = 7
        POLLING_OPEN_FEEDBACK = 8
    End Enum


    Enum TPSlideLayout As Integer
        INHERIT = -1
        BLANK = 0
        PLAIN = 1
        POLLING_OPEN = 2
        POLLING_OPEN_ANSWERS = 3
        POLLING_CLOSED_NO_CHART = 4
        POLLING_CLOSED_CHART = 5
    End Enum

    Function Delete(ByVal powerPointPresentation As Microsoft.Office.Interop.PowerPoint.Presentation) As Object
    Function Validate(ByVal powerPointPresentation As Microsoft.Office.Interop.PowerPoint.Presentation) As Object

End Interface
