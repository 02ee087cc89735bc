Imports System.IO
Imports System.Threading.Tasks
Imports IxtaTra

''' <summary>The report export through the Java library, as it runs here: the jar is not shipped and no java.exe is on the path.</summary>
Public Class JavaLibraryTests
    ''' <summary>
    ''' Both handlers append here in the order the events arrive, so each test can compare the exact
    ''' sequence.
    ''' </summary>
    Private ReadOnly _log As New List(Of String)

    Private Sub OnAction(ByVal description As String)
        _log.Add(description)
    End Sub

    ''' <summary>
    ''' Only the description is kept, and the "error: " prefix tells errors from actions in the one
    ''' list.
    ''' </summary>
    Private Sub OnError(ByVal description As String, ByVal body As String, ByVal ex As Exception)
        _log.Add("error: " & description)
    End Sub

    <Fact>
    Public Sub ExportReport_TwoSheetsWithoutTheJar_LogsEachSheetAndFailsLeavingTheReplyAlone()
        ' The events are shared, so the handlers are removed in Finally; if they were left
        ' attached, later tests would still log into this instance's list.
        AddHandler JavaLibrary.LogAction, AddressOf OnAction
        AddHandler JavaLibrary.LogError, AddressOf OnError
        Try
            Dim sheets As New List(Of ExcelSheetExportData) From {
                New ExcelSheetExportData With {.reportType = "SESSION_SUMMARY"},
                New ExcelSheetExportData With {.reportType = "QUESTION_STATISTICS"}}
            Dim reply As ExportResponseData = Nothing

            Assert.False(JavaLibrary.ExportReport(sheets, JavaLibrary.OutputFormat.XLSX, reply))

            Assert.Null(reply)
            ' Each sheet's report type is logged in list order before the single error, so the
            ' failure comes only after every sheet has been logged.
            Assert.Equal({"SESSION_SUMMARY", "QUESTION_STATISTICS", "error: Error during SendRequest"}, _log)
        Finally
            RemoveHandler JavaLibrary.LogAction, AddressOf OnAction
            RemoveHandler JavaLibrary.LogError, AddressOf OnError
        End Try
    End Sub

    <Fact>
    Public Sub ExportReport_JarFailsWithALongErrorReport_ReturnsAndLogsTheFailure()
        ' A stand-in for java on the path: it reads the request, then fails with an error report
        ' longer than a pipe holds, as a long stack trace would be.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim java As String = Path.Combine(dir, "java.exe")
        ' The script discards its input, writes 200000 'x' characters to standard error and exits
        ' with code 1.
        File.WriteAllText(java, "#!/bin/sh" & vbLf & "cat > /dev/null" & vbLf & "head -c 200000 /dev/zero | tr '\0' 'x' >&2" & vbLf & "exit 1" & vbLf)
        ' The shebang line and chmod make the file runnable as a shell script on a Unix-like
        ' system.
        Process.Start("chmod", "+x " & java).WaitForExit()
        Dim oldPath As String = Environment.GetEnvironmentVariable("PATH")
        ' The folder is prepended so this java.exe is found ahead of any other on the path, and
        ' the old value is restored in Finally.
        Environment.SetEnvironmentVariable("PATH", dir & Path.PathSeparator & oldPath)
        AddHandler JavaLibrary.LogAction, AddressOf OnAction
        AddHandler JavaLibrary.LogError, AddressOf OnError
        Try
            Dim sheets As New List(Of ExcelSheetExportData) From {New ExcelSheetExportData With {.reportType = "SESSION_SUMMARY"}}
            ' The export runs on another task so that a hang shows up as a failed Wait instead of
            ' blocking the whole test run.
            Dim export As Task(Of Boolean) = Task.Run(Function()
                                                          Dim reply As ExportResponseData = Nothing
                                                          Return JavaLibrary.ExportReport(sheets, JavaLibrary.OutputFormat.XLSX, reply)
                                                      End Function)

            Assert.True(export.Wait(30000))
            Assert.False(export.Result)
            ' Unlike the first test, EXPORT appears here, so the request reached the process and
            ' the process's failure was reported.
            Assert.Equal({"SESSION_SUMMARY", "EXPORT", "error: Error from draleza-java-library-4.0.0.jar"}, _log)
        Finally
            RemoveHandler JavaLibrary.LogAction, AddressOf OnAction
            RemoveHandler JavaLibrary.LogError, AddressOf OnError
            Environment.SetEnvironmentVariable("PATH", oldPath)
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
