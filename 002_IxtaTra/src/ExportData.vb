''' <summary>
''' The JSON shapes that JavaLibrary writes to the jar and reads back: a request names its type and the API version, an
''' export request carries its arguments, whose data is the Base64 JSON of a workbook of sheets.
''' </summary>
Public Class BaseJavaLibraryRequestData
    Public type As String
    Public apiVersion As String
End Class

Public Class ExportRequestData
    Inherits BaseJavaLibraryRequestData
    Public arguments As ExportArguments
End Class

Public Class ExportArguments
    Public type As String
    Public outputFormat As String
    Public data As String
End Class

Public Class ExcelWorkbookExportData
    Public sheets As List(Of ExcelSheetExportData)
End Class

Public Class ExcelSheetExportData
    Public reportType As String
End Class

''' <summary>The jar's reply; the module only checks that it parses.</summary>
Public Class ExportResponseData
End Class
