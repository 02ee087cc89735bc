''' <summary>
''' Exposes a course's id, name, building id and student count, all as strings.
''' </summary>
Public Interface ILMSCourse
    Property Id As String
    Property Name As String
    Property BuildingId As String
    Property StudentCount As String

End Interface
