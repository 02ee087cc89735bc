Imports IxtaTra

''' <summary>The report export through the Java library, as it runs here: the jar is not shipped and no java.exe is on the path.</summary>
Public Class JavaLibraryTests
    Private ReadOnly _log As New List(Of String)

    Private Sub OnAction(ByVal description As String)
        _log.Add(description)
    End Sub

    Private Sub OnError(ByVal description As String, ByVal body As String, ByVal ex As Exception)
        _log.Add("error: " & description)
    End Sub

    <Fact>
    Public Sub ExportReport_TwoSheetsWithoutTheJar_LogsEachSheetAndFailsLeavingTheReplyAlone()
        AddHandler JavaLibrary.LogAction, AddressOf OnAction
        AddHandler JavaLibrary.LogError, AddressOf OnError
        Try
            Dim sheets As New List(Of ExcelSheetExportData) From {
                New ExcelSheetExportData With {.reportType = "SESSION_SUMMARY"},
                New ExcelSheetExportData With {.reportType = "QUESTION_STATISTICS"}}
            Dim reply As ExportResponseData = Nothing

            Assert.False(JavaLibrary.ExportReport(sheets, JavaLibrary.OutputFormat.XLSX, reply))

            Assert.Null(reply)
            Assert.Equal({"SESSION_SUMMARY", "QUESTION_STATISTICS", "error: Error during SendRequest"}, _log)
        Finally
            RemoveHandler JavaLibrary.LogAction, AddressOf OnAction
            RemoveHandler JavaLibrary.LogError, AddressOf OnError
        End Try
    End Sub
End Class
