' What the main program's tests share: its repository and settings in a folder of their own, dialogs clicked away, and the main
' window, which holds two things that are one per process.
Imports System.Reflection
Imports Turning.TTNamedPipe

Friend Module MainWindows
    Private _pipeServer As TTPipeServer

    ''' <summary>The repository as the program finds it, and a settings file in the folder given (made here).</summary>
    Public Sub UseProgramFolder(ByVal sDir As String)
        Directory.CreateDirectory(sDir)
        Repository.SetRelativePaths()
        Repository.Initialize()
        Common.g_oSettings = New TCSettings()
        Common.g_oSettings.SetPath(Path.Combine(sDir, ".settings"))
    End Sub

    ''' <summary>Closes whatever modal dialog the code under test opens (a person would click it away).</summary>
    Public Sub CloseDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Modal Then f.Close()
        Next
    End Sub

    ''' <summary>The main window makes its own response source; 001's device character tables take one build per process.</summary>
    Public Sub DropResponseSource()
        If ResponseDevices.m_oResponseSource IsNot Nothing Then
            ResponseDevices.Terminate()
            ResponseDevices.m_oResponseSource = Nothing
        End If
        For Each sTable In {"oXRMaps", "oNXTLookup", "oNXTRussianLookup"}
            CallByName(GetType(Lorvonia.TTResponseSources.DeviceLanguage).GetField(sTable, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), "Clear", CallType.Method)
        Next
    End Sub

    ''' <summary>A main window as the program opens it. The pipe's name is one per process: a later window takes over the first one's server.</summary>
    Public Function OpenMain() As frmMain
        DropResponseSource()
        Dim oMain As New frmMain()
        oMain.Show()
        If _pipeServer Is Nothing Then
            _pipeServer = Common.g_oPipeServer
        ElseIf Common.g_oPipeServer IsNot _pipeServer Then
            GetType(TTPipeServer).GetField("_sync", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(_pipeServer, oMain)
            Common.g_oPipeServer = _pipeServer
        End If
        Return oMain
    End Function
End Module
