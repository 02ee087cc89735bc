' Detects a Java runtime and runs a report-export jar as a child process that talks JSON over its
' standard streams. ExportReport wraps the sheets in a workbook, serializes that to JSON, and
' Base64-encodes it into the data field of an export request. SendRequest writes the whole request
' to the jar's standard input and returns the jar's standard output, which ExportReport then
' parses into ExportResponseData. All JSON uses GetJsonSettings. Progress and caught errors are
' raised as the module-wide LogAction and LogError events.
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Threading.Tasks

Public Module JavaLibrary
    ''' <summary>
    ''' Carries short progress text, such as the request type, each sheet's report type, "Success"
    ''' or the java -version output.
    ''' </summary>
    Public Event LogAction(ByVal description As String)
    ''' <summary>
    ''' When the jar exits non-zero, body holds its standard-error text and ex is Nothing; when an
    ''' exception is caught, body is Nothing.
    ''' </summary>
    Public Event LogError(ByVal description As String, ByVal body As String, ByVal ex As Exception)
    ''' <summary>
    ''' Sent as apiVersion in every export request.
    ''' </summary>
    Private Const API_VERSION As String = "1.1.0"
    Private Const JAVA_FILE_NAME As String = "java"

    Private Const TP_JAVA_LIBRARY_NAME As String = "draleza-java-library-4.0.0.jar"
    ''' <summary>
    ''' Caps the jar's heap at 512 MB; the jar name is relative, so it resolves against the working
    ''' directory SendRequest sets (the application base directory).
    ''' </summary>
    Private Const TP_JAVA_LIBRARY_ARGUMENTS As String = "-Xmx512m -jar " & TP_JAVA_LIBRARY_NAME
    Private Const JAVA_REGISTRY_KEY_PATH As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\javaws.exe"
    ''' <summary>
    ''' Looked up explicitly in both the 32-bit and the 64-bit registry views, after the App Paths
    ''' key fails in the process's default view.
    ''' </summary>
    Private Const JAVA_REGISTRY_KEY_PATH2 As String = "SOFTWARE\JavaSoft\Java Runtime Environment"

    Public Enum ExportType
        REPORT
    End Enum

    Public Enum RequestType
        EXPORT
    End Enum

    Public Enum OutputFormat
        XLSX
        XLSM
        CSV
    End Enum

    ''' <summary>
    ''' Returns True on the first registry key found, in the order App Paths, 32-bit JRE key, 64-bit
    ''' JRE key. Only if none exists does it run java -version from PATH. If that process cannot
    ''' start, the empty catch returns False without logging.
    ''' </summary>
    Public Function IsJavaInstalled() As Boolean
        Dim result As Boolean = False
        Try
            Dim key As RegistryKey

            key = Registry.LocalMachine.OpenSubKey(JAVA_REGISTRY_KEY_PATH)
            If Not IsNothing(key) Then
                result = True
                key.Close()
            Else
                ' Disposing the base key leaves the subkey opened from it usable until it is
                ' closed below.
                Using baseKey32 As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
                    key = baseKey32.OpenSubKey(JAVA_REGISTRY_KEY_PATH2)
                End Using
                If Not IsNothing(key) Then
                    result = True
                    key.Close()
                Else
                    Using baseKey64 As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
                        key = baseKey64.OpenSubKey(JAVA_REGISTRY_KEY_PATH2)
                    End Using

                    If Not IsNothing(key) Then
                        result = True
                        key.Close()
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent LogError("Error detecting java", Nothing, ex)
        End Try

        If Not result Then
            Try
                Dim pi As New Process
                pi.StartInfo.FileName = JAVA_FILE_NAME
                ' java -version prints to standard error, which is why only that stream is
                ' redirected.
                pi.StartInfo.Arguments = " -version"
                pi.StartInfo.RedirectStandardError = True
                pi.StartInfo.RedirectStandardOutput = False
                pi.StartInfo.CreateNoWindow = True
                pi.StartInfo.UseShellExecute = False
                pi.Start()
                ' Reading to the end before WaitForExit keeps a full pipe from blocking the child.
                Dim versionText As String = pi.StandardError.ReadToEnd()
                pi.WaitForExit()
                RaiseEvent LogAction(String.Format("Java version {0} Detected", versionText))
                ' Any non-empty error output counts as installed, whatever its text.
                result = Not String.IsNullOrEmpty(versionText)
            Catch ex As Exception

            End Try
        Else
            RaiseEvent LogAction("Java Detected")
        End If

        Return result
    End Function

    ''' <summary>
    ''' Uses the same lookup order. App Paths yields its Path value plus "java" with no extension,
    ''' while a JRE key yields JavaHome\bin\Java.exe. For example, JavaHome C:\jre gives
    ''' C:\jre\bin\Java.exe. Returns "" when no key is found or a lookup throws.
    ''' </summary>
    Public Function getJavaPath() As String
        Dim result As String = ""
        Try
            Dim key As RegistryKey

            key = Registry.LocalMachine.OpenSubKey(JAVA_REGISTRY_KEY_PATH)
            If Not IsNothing(key) Then
                result = key.GetValue("Path").ToString
                key.Close()
                ' Ensures exactly one separator, so "C:\x" becomes "C:\x\java".
                If Not result.EndsWith("\") Then
                    result &= "\"
                End If
                result &= JAVA_FILE_NAME
            Else
                Using baseKey32 As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
                    key = baseKey32.OpenSubKey(JAVA_REGISTRY_KEY_PATH2)
                End Using
                If Not IsNothing(key) Then
                    Using key
                        ' CurrentVersion names the subkey that holds JavaHome. A missing value
                        ' makes ToString throw, which the outer catch logs, leaving result "".
                        Dim regVersionNumber As String = key.GetValue("CurrentVersion").ToString
                        Using subkey As RegistryKey = key.OpenSubKey(regVersionNumber)
                            result = subkey.GetValue("JavaHome").ToString
                        End Using
                    End Using
                Else
                    Using baseKey64 As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
                        key = baseKey64.OpenSubKey(JAVA_REGISTRY_KEY_PATH2)
                    End Using

                    If Not IsNothing(key) Then
                        Using key
                            Dim regVersionNumber As String = key.GetValue("CurrentVersion").ToString
                            Using subkey As RegistryKey = key.OpenSubKey(regVersionNumber)
                                result = subkey.GetValue("JavaHome").ToString
                            End Using
                        End Using
                    End If

                End If

                ' Applies only to the JRE-key branches, so the App Paths result is never combined
                ' here.
                If Not String.IsNullOrEmpty(result) Then
                    result = IO.Path.Combine(result, "bin\Java.exe")
                End If

            End If
        Catch ex As Exception
            RaiseEvent LogError("Error detecting java path", Nothing, ex)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Null members are left out of the JSON, dates are ISO in local time, and formatting uses the
    ''' en-US culture.
    ''' </summary>
    Private Function GetJsonSettings() As JsonSerializerSettings
        Dim setting As New JsonSerializerSettings
        setting.NullValueHandling = NullValueHandling.Ignore
        setting.DefaultValueHandling = DefaultValueHandling.Include
        setting.Culture = New CultureInfo("en-US")
        setting.DateFormatHandling = DateFormatHandling.IsoDateFormat
        setting.DateTimeZoneHandling = DateTimeZoneHandling.Local
        Return setting
    End Function

    ''' <summary>
    ''' Returns True only when the jar exits with code 0, with responseData holding its entire
    ''' standard output. In every other case, responseData is set to String.Empty.
    ''' </summary>
    Private Function SendRequest(ByVal requestData As BaseJavaLibraryRequestData, ByRef responseData As String) As Boolean
        Dim result As Boolean = False
        Dim pr As Process = Nothing
        Dim swInputToExe As StreamWriter = Nothing
        Dim srFromStdOut As StreamReader = Nothing
        Dim srFromStdErr As StreamReader = Nothing
        Try
            pr = New Process
            pr.StartInfo.FileName = "java.exe"
            pr.StartInfo.Arguments = TP_JAVA_LIBRARY_ARGUMENTS
            pr.StartInfo.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
            pr.StartInfo.UseShellExecute = False
            pr.StartInfo.CreateNoWindow = True
            pr.StartInfo.RedirectStandardInput = True
            pr.StartInfo.RedirectStandardOutput = True
            pr.StartInfo.RedirectStandardError = True
            pr.StartInfo.StandardOutputEncoding = Text.Encoding.UTF8
            pr.Start()

            RaiseEvent LogAction(requestData.type)

            swInputToExe = pr.StandardInput
            Dim txt As String = JsonConvert.SerializeObject(requestData, Formatting.None, GetJsonSettings)
            Dim txtAsBytes As Byte() = Text.Encoding.UTF8.GetBytes(txt)
            ' Writing to BaseStream bypasses the writer's own encoding, so the jar receives
            ' exactly the UTF-8 bytes of the JSON.
            swInputToExe.BaseStream.Write(txtAsBytes, 0, txtAsBytes.Length)
            ' Closing standard input marks end of input for the jar; a jar reading to the end
            ' would otherwise wait indefinitely.
            swInputToExe.Close()

            ' Standard error is drained in the background so a full error pipe cannot stall the jar.
            Dim stdErrTask As Task(Of String) = pr.StandardError.ReadToEndAsync()
            srFromStdOut = pr.StandardOutput
            ' Blocks until the jar closes standard output, normally by exiting, before the exit
            ' code is checked.
            responseData = srFromStdOut.ReadToEnd()
            pr.WaitForExit()

            If pr.ExitCode = 0 Then
                result = True
                RaiseEvent LogAction("Success")
            Else
                Dim responseError As String = Nothing
                srFromStdErr = pr.StandardError()
                ' Waits for the background read started earlier and takes all of standard error.
                responseError = stdErrTask.Result
                responseData = String.Empty
                RaiseEvent LogError(String.Format("Error from {0}", TP_JAVA_LIBRARY_NAME), responseError, Nothing)
                result = False
            End If

        Catch ex As Exception
            RaiseEvent LogError("Error during SendRequest", Nothing, ex)
            responseData = String.Empty
            result = False
        Finally
            If Not IsNothing(swInputToExe) Then
                swInputToExe.Close()
                swInputToExe.Dispose()
            End If
            If Not IsNothing(srFromStdOut) Then
                srFromStdOut.Close()
                srFromStdOut.Dispose()
            End If
            If Not IsNothing(srFromStdErr) Then
                srFromStdErr.Close()
                srFromStdErr.Dispose()
            End If
            If Not IsNothing(pr) Then
                pr.Close()
                pr.Dispose()
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns True only if the jar succeeds and its output parses as ExportResponseData; on any
    ''' failure, responseData is left as passed in. The format is sent as the enum name, so
    ''' OutputFormat.CSV becomes "CSV".
    ''' </summary>
    Public Function ExportReport(ByVal sheets As List(Of ExcelSheetExportData), ByVal outputFormat As OutputFormat, ByRef responseData As ExportResponseData) As Boolean
        Dim result As Boolean = False
        Dim requestData As New ExportRequestData
        Dim requestOutput As String = Nothing
        Dim workbookData As New ExcelWorkbookExportData
        workbookData.sheets = sheets

        requestData.apiVersion = API_VERSION
        requestData.type = RequestType.EXPORT.ToString
        requestData.arguments = New ExportArguments
        requestData.arguments.type = ExportType.REPORT.ToString
        requestData.arguments.outputFormat = outputFormat.ToString
        ' The workbook becomes an opaque Base64 string inside the request, and the request itself
        ' is serialized to JSON again in SendRequest.
        requestData.arguments.data = Base64EncodeDataObject(workbookData)

        ' A Nothing sheets list makes this loop throw, because nothing in this method catches it.
        For Each sheetData As ExcelSheetExportData In workbookData.sheets
            RaiseEvent LogAction(sheetData.reportType.ToString)
        Next

        If SendRequest(requestData, requestOutput) Then
            Try
                responseData = JsonConvert.DeserializeObject(requestOutput, GetType(ExportResponseData))
                result = True
            Catch ex As Exception
                RaiseEvent LogError("Error converting output data", Nothing, ex)
                result = False
            End Try

        End If

        Return result
    End Function

    Private Function Base64Encode(data As String) As String
        Dim byteArray() As Byte = Text.Encoding.UTF8.GetBytes(data)
        Return Convert.ToBase64String(byteArray)
    End Function

    ''' <summary>
    ''' Nothing gives String.Empty. Anything else goes to JSON, then UTF-8, then Base64, so an
    ''' object that serializes to "{}" becomes "e30=".
    ''' </summary>
    Public Function Base64EncodeDataObject(ByVal dataObject As Object) As String
        If Not IsNothing(dataObject) Then
            Return Base64Encode(JsonConvert.SerializeObject(dataObject, Formatting.None, GetJsonSettings))
        Else
            Return String.Empty
        End If
    End Function
End Module
