Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Security.Principal
Imports System.Xml
Imports Microsoft.VisualBasic.CompilerServices

Public Module RegisterAddIn

    ''' <summary>
    ''' Folder holding the running executable, with no trailing backslash; RegisterTPtoKey appends
    ''' names that start with a backslash to it for both the shim and the task pane assembly.
    ''' </summary>
    Dim sAppPath As String = My.Application.Info.DirectoryPath
    ''' <summary>
    ''' Per-user roaming folder where AddAlwaysLoadedSetting writes its .settings file; the folder
    ''' is created on demand there.
    ''' </summary>
    Dim sRepositoryPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\DraleZa8\Repositories"
    ''' <summary>
    ''' Holds the LoadBehavior read by BlockDraleZaWeb; typed Object because GetValue can return any
    ''' registry type or Nothing, and it stays 0 until BlockDraleZaWeb finds the key.
    ''' </summary>
    Dim DraleZaWeb_LoadBehavior As Object = 0
    ''' <summary>
    ''' Maps an Office version string such as "16.0" to the DisableBootToOfficeStart value seen
    ''' before DisableStartScreen first changed it; RestoreStartScreen writes these back and then
    ''' empties the list.
    ''' </summary>
    Dim rememberedDisableStartScreen As New SortedList(Of String, Integer)
    ''' <summary>
    ''' Last path chosen by GetPPTPath, shared so that isPPTx64 can pass it back in as the fallback
    ''' for when no registry key is found.
    ''' </summary>
    Private powerPointLaunchPath As String

    ''' <summary>
    ''' Binary type codes for the GetBinaryType result; isPPTx64 compares the output against
    ''' SCS_64BIT_BINARY.
    ''' </summary>
    Private Const SCS_32BIT_BINARY As Long = 0
    Private Const SCS_64BIT_BINARY As Long = 6

    ''' <summary>
    ''' COM class ids: ADDIN_GUID is registered with the native shim and TASKPANE_GUID with the
    ''' managed task pane class, each paired with the ProgID constant that follows it.
    ''' </summary>
    Private Const ADDIN_GUID As String = "{E42B2F92-73E7-46A3-B49B-63B451A7DD1F}"
    ''' <summary>
    ''' ProgID of the add-in, used both under Software\Classes and as the key name under
    ''' PowerPoint's Addins key.
    ''' </summary>
    Private Const DRALEZA_CONNECT As String = "_DraleZa6.Connect"
    Private Const TASKPANE_GUID As String = "{19B0E2E6-45DE-4859-869B-70528885E55E}"
    Private Const DRALEZA_TASKPANE As String = "_DraleZa6.PPTAddinTaskPane"
    Private Const DRALEZA_WEB_CONNECT As String = "_DraleZaWebAddin.Connect"

    ''' <summary>
    ''' Kernel32 binary-type query; isPPTx64 passes the PowerPoint path and reads the type code
    ''' written into lpBinaryType.
    ''' </summary>
    Private Declare Function GetBinaryType Lib "kernel32" _
   Alias "GetBinaryTypeA" (ByVal lpApplicationName As String, ByRef lpBinaryType As IntPtr) As Long

    ''' <summary>
    ''' Writes the COM registration for both classes into the hive and view behind mainKey: ProgID
    ''' keys under Software\Classes that name each CLSID, then CLSID keys whose InprocServer32 names
    ''' the loader. Callers pass a freshly opened base key and must not reuse it, because the
    ''' Finally closes it. Each block has its own Try, so a failure in a ProgID block still lets the
    ''' CLSID registration run.
    ''' </summary>
    Private Sub RegisterTPtoKey(mainKey As Microsoft.Win32.RegistryKey, dllName As String)
        Dim tpKey As Microsoft.Win32.RegistryKey
        Dim guidKey As Microsoft.Win32.RegistryKey
        ' Version.ToString(3) keeps three fields, so a runtime version a.b.c.d becomes "va.b.c",
        ' which RuntimeVersion records below for the task pane class.
        Dim runtimeVersion As String = "v" + System.Environment.Version.ToString(3)

        ' The ProgID key's default value is the ProgID itself, and its CLSID subkey names
        ' ADDIN_GUID, so a lookup by ProgID reaches the class registered further down.
        Try
            'Legacy Version
            tpKey = mainKey.OpenSubKey("Software\Classes\_DraleZa6.Connect", True)
            If tpKey Is Nothing Then
                tpKey = mainKey.CreateSubKey("Software\Classes\_DraleZa6.Connect")
            End If
            If (tpKey IsNot Nothing) Then
                tpKey.SetValue("", DRALEZA_CONNECT, Microsoft.Win32.RegistryValueKind.String)
                guidKey = tpKey.OpenSubKey("CLSID", True)
                If (guidKey Is Nothing) Then
                    guidKey = tpKey.CreateSubKey("CLSID")
                End If
                If (guidKey IsNot Nothing) Then
                    guidKey.SetValue("", ADDIN_GUID, Microsoft.Win32.RegistryValueKind.String)
                    guidKey.Close()
                End If
                tpKey.Close()
            End If
        Catch legacyException As Exception
        End Try

        ' Same layout for the task pane ProgID, whose CLSID subkey names TASKPANE_GUID.
        Try
            'Legacy Version
            tpKey = mainKey.OpenSubKey("Software\Classes\_DraleZa6.PPTAddinTaskPane", True)
            If tpKey Is Nothing Then
                tpKey = mainKey.CreateSubKey("Software\Classes\_DraleZa6.PPTAddinTaskPane")
            End If
            If (tpKey IsNot Nothing) Then
                tpKey.SetValue("", DRALEZA_TASKPANE, Microsoft.Win32.RegistryValueKind.String)
                guidKey = tpKey.OpenSubKey("CLSID", True)
                If (guidKey Is Nothing) Then
                    guidKey = tpKey.CreateSubKey("CLSID")
                End If
                If (guidKey IsNot Nothing) Then
                    guidKey.SetValue("", TASKPANE_GUID, Microsoft.Win32.RegistryValueKind.String)
                    guidKey.Close()
                End If
                tpKey.Close()
            End If
        Catch legacyException As Exception
        End Try

        Try
            ' The add-in class is served by a native shim: InprocServer32 holds the shim's full
            ' path with apartment threading, and the ProgID subkey points back at DRALEZA_CONNECT.
            tpKey = mainKey.OpenSubKey("Software\Classes\CLSID\" & ADDIN_GUID, True)
            If tpKey Is Nothing Then
                tpKey = mainKey.CreateSubKey("Software\Classes\CLSID\" & ADDIN_GUID)
            End If
            If (tpKey IsNot Nothing) Then
                tpKey.SetValue("", DRALEZA_CONNECT, Microsoft.Win32.RegistryValueKind.String)
                guidKey = tpKey.OpenSubKey("InprocServer32", True)
                If (guidKey Is Nothing) Then
                    guidKey = tpKey.CreateSubKey("InprocServer32")
                End If
                If (guidKey IsNot Nothing) Then
                    ' dllName starts with a backslash and sAppPath is the folder of this
                    ' executable, e.g. C:\App plus \DraleZaShim_x64.dll, so the shim must sit
                    ' beside the executable.
                    guidKey.SetValue("", sAppPath & dllName, Microsoft.Win32.RegistryValueKind.String)
                    guidKey.SetValue("ThreadingModel", "Apartment", Microsoft.Win32.RegistryValueKind.String)
                    guidKey.Close()
                End If
                ' CreateSubKey opens the ProgID key when it already exists, so repeated
                ' registration overwrites its value and does not duplicate it.
                Using progIdKey As Microsoft.Win32.RegistryKey = tpKey.CreateSubKey("ProgID")
                    progIdKey.SetValue("", DRALEZA_CONNECT)
                End Using
                tpKey.Close()
            End If

            ' The task pane class is loaded through mscoree.dll, the .NET runtime loader, which
            ' reads Assembly, Class, CodeBase and RuntimeVersion to find and create
            ' PPTAddin.PPTAddinTaskPane.
            tpKey = mainKey.OpenSubKey("Software\Classes\CLSID\" & TASKPANE_GUID, True)
            If tpKey Is Nothing Then
                tpKey = mainKey.CreateSubKey("Software\Classes\CLSID\" & TASKPANE_GUID)
            End If
            If (tpKey IsNot Nothing) Then
                tpKey.SetValue("", DRALEZA_TASKPANE, Microsoft.Win32.RegistryValueKind.String)
                guidKey = tpKey.OpenSubKey("InprocServer32", True)
                If (guidKey Is Nothing) Then
                    guidKey = tpKey.CreateSubKey("InprocServer32")
                End If
                If (guidKey IsNot Nothing) Then
                    guidKey.SetValue("", "mscoree.dll", Microsoft.Win32.RegistryValueKind.String)
                    ' The assembly version is this executable's own version, so the
                    ' DraleZaAddin.dll beside it must carry the same version for the runtime to
                    ' bind to it.
                    guidKey.SetValue("Assembly", "DraleZaAddin, Version=" & My.Application.Info.Version.ToString() & ", Culture=neutral, PublicKeyToken=null")
                    guidKey.SetValue("Class", "PPTAddin.PPTAddinTaskPane")
                    guidKey.SetValue("CodeBase", New Uri(sAppPath & "\DraleZaAddin.dll").AbsoluteUri)
                    guidKey.SetValue("ThreadingModel", "Both", Microsoft.Win32.RegistryValueKind.String)
                    guidKey.SetValue("RuntimeVersion", runtimeVersion, Microsoft.Win32.RegistryValueKind.String)
                    guidKey.Close()
                End If
                Using progIdKey As Microsoft.Win32.RegistryKey = tpKey.CreateSubKey("ProgID")
                    progIdKey.SetValue("", DRALEZA_TASKPANE)
                End Using
                tpKey.Close()
            End If

        Catch mainException As Exception
        Finally
            ' Releases the base key the caller opened, on success or failure alike.
            mainKey.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Removes what RegisterTPtoKey wrote in one hive and view, then closes mainKey, which the
    ''' caller hands over.
    ''' </summary>
    Private Sub ClearTPtoKey(mainKey As Microsoft.Win32.RegistryKey, dllName As String)
        ' With the second argument True, DeleteSubKeyTree throws when the key is absent; the empty
        ' Catch turns a missing key into a no-op.
        Try
            'Legacy Version
            mainKey.DeleteSubKeyTree("Software\Classes\_DraleZa6.Connect", True)
        Catch legacyException As Exception
        End Try

        Try
            'Legacy Version
            mainKey.DeleteSubKeyTree("Software\Classes\_DraleZa6.PPTAddinTaskPane", True)
        Catch legacyException As Exception
        End Try

        Try
            mainKey.DeleteSubKeyTree("Software\Classes\CLSID\" & ADDIN_GUID, True)
            mainKey.DeleteSubKeyTree("Software\Classes\CLSID\" & TASKPANE_GUID, True)
        Catch mainException As Exception
        End Try
        mainKey.Close()
    End Sub

    ''' <summary>
    ''' Unregisters the COM classes from the 64-bit view and then the 32-bit view. It does so in
    ''' HKLM only for administrators and in HKCU for every user. Each view has its own Try, so one
    ''' failing does not block the other.
    ''' </summary>
    Public Sub ClearTP()
        ' The administrator role check decides whether machine-wide keys are touched at all, since
        ' writing HKLM generally needs elevation.
        Dim IsAdministrator As Boolean = (New WindowsPrincipal(WindowsIdentity.GetCurrent())).IsInRole(WindowsBuiltInRole.Administrator)
        Dim dllName As String

        Try
            dllName = "\DraleZaShim_x64.dll"
            If IsAdministrator Then
                'x64 Register both HKCU and HKLM
                ClearTPtoKey(Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64), dllName)
            End If
            ClearTPtoKey(Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.CurrentUser, Microsoft.Win32.RegistryView.Registry64), dllName)
        Catch x64Exception As Exception
        End Try

        Try
            dllName = "\DraleZaShim_x86.dll"
            If IsAdministrator Then
                'x86
                ClearTPtoKey(Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32), dllName)
            End If
            ClearTPtoKey(Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.CurrentUser, Microsoft.Win32.RegistryView.Registry32), dllName)
        Catch x86Exception As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of ClearTP: it registers in the 64-bit view with the x64 shim and in the 32-bit view
    ''' with the x86 shim, so a PowerPoint of either bitness finds an in-process shim matching its
    ''' own.
    ''' </summary>
    Public Sub RegisterTP()
        Dim IsAdministrator As Boolean = (New WindowsPrincipal(WindowsIdentity.GetCurrent())).IsInRole(WindowsBuiltInRole.Administrator)
        Dim dllName As String

        Try
            dllName = "\DraleZaShim_x64.dll"
            If IsAdministrator Then
                'x64 Register both HKCU and HKLM
                RegisterTPtoKey(Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64), dllName)
            End If
            ' HKCU registration is written whether or not the user is an administrator, so a
            ' per-user registration works without elevation.
            RegisterTPtoKey(Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.CurrentUser, Microsoft.Win32.RegistryView.Registry64), dllName)
        Catch x64Exception As Exception
        End Try

        Try
            dllName = "\DraleZaShim_x86.dll"
            If IsAdministrator Then
                'x86
                RegisterTPtoKey(Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32), dllName)
            End If
            RegisterTPtoKey(Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.CurrentUser, Microsoft.Win32.RegistryView.Registry32), dllName)
        Catch x86Exception As Exception
        End Try
    End Sub

    ' Remove the Start Screen so that the main window will highlight
    Private Sub InternalDisableStartScreen(ByVal version As String)
        ' Only an existing Options key is changed; a version with no key is skipped and never
        ' recorded, so RestoreStartScreen leaves it alone later.
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & version & "\PowerPoint\Options", True)
            If (regKey IsNot Nothing) Then
                If rememberedDisableStartScreen.ContainsKey(version) Then
                    ' A version already in the list keeps the value recorded by the earlier call.
                ElseIf (regKey.GetValueNames().Contains("DisableBootToOfficeStart")) Then
                    ' The old value is recorded before it is overwritten so that
                    ' RestoreStartScreen can put it back.
                    rememberedDisableStartScreen.Add(version, CType(regKey.GetValue("DisableBootToOfficeStart"), Integer))
                Else
                    ' Zero is recorded when the value was absent, so a later restore writes 0
                    ' rather than deleting the value.
                    rememberedDisableStartScreen.Add(version, 0)
                End If
                ' Written on every call, even when the version was already recorded, so repeated
                ' calls keep the start screen off.
                regKey.SetValue("DisableBootToOfficeStart", 1, Microsoft.Win32.RegistryValueKind.DWord)
                regKey.Close()
            End If
        Catch exception As Exception
        End Try
    End Sub

    ' Not all installers were allowing DraleZa to run (Dell Venue), so manually clear all of the
    '  DraleZa data from the Disabled Items key (our uninstaller will have already done this!)
    Private Sub InternalClearDisabledState(ByVal version As String)
        ' Each Disabled Items entry checked is a binary value; the loop decodes the bytes after
        ' the first 12 as text and deletes entries whose text ends in the add-in name.
        Try
            Dim branchKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & version & "\PowerPoint\Resiliency\DisabledItems", True)
            If (branchKey IsNot Nothing) Then
                ' Names are captured before the loop, so deleting a value inside it does not
                ' disturb the iteration.
                Dim saValues As String() = branchKey.GetValueNames()
                Dim sValue As String
                For Each sValue In saValues
                    If (branchKey.GetValueKind(sValue) = Microsoft.Win32.RegistryValueKind.Binary) Then
                        Dim regData() As Byte = branchKey.GetValue(sValue)
                        ' Encoding.Unicode is UTF-16 little-endian, two bytes per character, read
                        ' here from the byte right after the first 12 to the end of the data.
                        Dim strData As String = System.Text.Encoding.Unicode.GetString(regData, 12, regData.Length - 12)
                        ' The text is lower-cased first, so names ending in the friendly name in any
                        ' case, followed by a terminating NUL character, are removed.
                        If strData.ToLower().EndsWith("draleza" & ChrW(0)) Then
                            branchKey.DeleteValue(sValue)
                        End If
                    End If
                Next
                branchKey.Close()
            End If
        Catch exception As Exception
        End Try
    End Sub

    ' Restore the Start Screen to the state it was in when DraleZa was first run
    Private Sub InternalRestoreStartScreen(ByVal version As String)
        ' Called only for versions held in rememberedDisableStartScreen, so Item finds the key; a
        ' version whose Options key has since disappeared is skipped.
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & version & "\PowerPoint\Options", True)
            If (regKey IsNot Nothing) Then
                regKey.SetValue("DisableBootToOfficeStart", rememberedDisableStartScreen.Item(version), Microsoft.Win32.RegistryValueKind.DWord)
                regKey.Close()
            End If
        Catch exception As Exception
        End Try
    End Sub

    Public Sub DisableStartScreen()
        ' Versions remembered by an earlier call keep their original value until
        ' RestoreStartScreen clears the list.

        InternalDisableStartScreen("15.0")
        InternalDisableStartScreen("16.0")
    End Sub

    Public Sub RestoreStartScreen()
        ' Restore Start Screen settings to the state they were before DraleZa was installed
        For Each version As String In rememberedDisableStartScreen.Keys
            ' Each value goes back as a DWORD, the same kind InternalDisableStartScreen wrote.
            InternalRestoreStartScreen(version)
        Next

        ' Then clear the sorted list after all keys have been restored
        rememberedDisableStartScreen.Clear()
    End Sub

    ''' <summary>
    ''' Clears Disabled Items entries for Office versions 14.0 through 16.0; versions without the
    ''' key are skipped.
    ''' </summary>
    Public Sub ClearDisabledState()
        InternalClearDisabledState("14.0")
        InternalClearDisabledState("15.0")
        InternalClearDisabledState("16.0")
    End Sub

    ''' <summary>
    ''' Saves the current LoadBehavior of the web add-in and sets it to 0, but only when its key
    ''' exists under HKCU. A second call before RestoreDraleZaWeb saves the 0 written by the first,
    ''' so the two calls must alternate.
    ''' </summary>
    Public Sub BlockDraleZaWeb()
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\" & DRALEZA_WEB_CONNECT, True)
            If (regKey IsNot Nothing) Then
                DraleZaWeb_LoadBehavior = regKey.GetValue("LoadBehavior")
                ' An Integer passed to SetValue is stored as a DWORD.
                regKey.SetValue("LoadBehavior", 0)
                regKey.Close()
            End If
        Catch exception As Exception
        End Try
    End Sub

    Public Sub RestoreDraleZaWeb()
        ' DraleZaWeb_LoadBehavior is an Object compared late-bound. It stays 0 unless
        ' BlockDraleZaWeb found the key, and a missing LoadBehavior value (Nothing) also
        ' compares equal to 0, so nothing is written in those cases.
        If (DraleZaWeb_LoadBehavior <> 0) Then
            ' SetValue picks the registry kind from the boxed saved value, so an original DWORD is
            ' written back as a DWORD.
            Try
                Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\" & DRALEZA_WEB_CONNECT, True)
                If (regKey IsNot Nothing) Then
                    regKey.SetValue("LoadBehavior", DraleZaWeb_LoadBehavior)
                    regKey.Close()
                End If
            Catch exception As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Registers the add-in for the current user in both the 32-bit and 64-bit registry views with
    ''' LoadBehavior 3, the value DisablePreviousAddins treats as enabled and RestorePreviousAddins
    ''' writes back. Each view has its own Try, so one failing does not block the other.
    ''' </summary>
    Public Sub EnableLoadBehavior()
        Dim regKey As Microsoft.Win32.RegistryKey
        Try
            Dim x32 As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.CurrentUser, Microsoft.Win32.RegistryView.Registry32)
            regKey = x32.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\" & DRALEZA_CONNECT, True)
            If (regKey Is Nothing) Then
                regKey = x32.CreateSubKey("Software\Microsoft\Office\PowerPoint\Addins\" & DRALEZA_CONNECT)
            End If
            If regKey IsNot Nothing Then
                regKey.SetValue("Description", "DraleZa")
                regKey.SetValue("FriendlyName", "DraleZa")
                regKey.SetValue("LoadBehavior", 3)
                regKey.Close()
            End If
        Catch x86Exception As Exception
        End Try

        Try
            Dim x64 As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.CurrentUser, Microsoft.Win32.RegistryView.Registry64)
            regKey = x64.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\" & DRALEZA_CONNECT, True)
            If (regKey Is Nothing) Then
                regKey = x64.CreateSubKey("Software\Microsoft\Office\PowerPoint\Addins\" & DRALEZA_CONNECT)
            End If
            If regKey IsNot Nothing Then
                regKey.SetValue("Description", "DraleZa")
                regKey.SetValue("FriendlyName", "DraleZa")
                regKey.SetValue("LoadBehavior", 3)
                regKey.Close()
            End If
        Catch x64Exception As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same as EnableLoadBehavior but in HKLM; without rights to write there, both attempts fail
    ''' silently.
    ''' </summary>
    Public Sub EnableLoadBehaviorForAllUsers()
        Dim regKey As Microsoft.Win32.RegistryKey
        Try
            Dim x32 As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32)
            regKey = x32.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\" & DRALEZA_CONNECT, True)
            If (regKey Is Nothing) Then
                regKey = x32.CreateSubKey("Software\Microsoft\Office\PowerPoint\Addins\" & DRALEZA_CONNECT)
            End If
            If regKey IsNot Nothing Then
                regKey.SetValue("Description", "DraleZa")
                regKey.SetValue("FriendlyName", "DraleZa")
                regKey.SetValue("LoadBehavior", 3)
                regKey.Close()
            End If
        Catch x86Exception As Exception
        End Try

        Try
            Dim x64 As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
            regKey = x64.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\" & DRALEZA_CONNECT, True)
            If (regKey Is Nothing) Then
                regKey = x64.CreateSubKey("Software\Microsoft\Office\PowerPoint\Addins\" & DRALEZA_CONNECT)
            End If
            If regKey IsNot Nothing Then
                regKey.SetValue("Description", "DraleZa")
                regKey.SetValue("FriendlyName", "DraleZa")
                regKey.SetValue("LoadBehavior", 3)
                regKey.Close()
            End If
        Catch x64Exception As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the add-in's Addins entry from both HKCU views. Using closes the keys even on error,
    ''' and a missing entry makes DeleteSubKeyTree throw, which the Catch swallows.
    ''' </summary>
    Public Sub ClearLoadBehavior()
        Try
            Using baseKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.CurrentUser, Microsoft.Win32.RegistryView.Registry32)
                Using regKey As Microsoft.Win32.RegistryKey = baseKey.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\", True)
                    If regKey IsNot Nothing Then
                        regKey.DeleteSubKeyTree(DRALEZA_CONNECT, True)
                    End If
                End Using
            End Using
        Catch x86Exception As Exception
        End Try

        Try
            Using baseKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.CurrentUser, Microsoft.Win32.RegistryView.Registry64)
                Using regKey As Microsoft.Win32.RegistryKey = baseKey.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\", True)
                    If regKey IsNot Nothing Then
                        regKey.DeleteSubKeyTree(DRALEZA_CONNECT, True)
                    End If
                End Using
            End Using
        Catch x64Exception As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Machine-wide counterpart of ClearLoadBehavior, working on HKLM in both views.
    ''' </summary>
    Public Sub ClearLoadBehaviorForAllUsers()
        Try
            Using baseKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32)
                Using regKey As Microsoft.Win32.RegistryKey = baseKey.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\", True)
                    If regKey IsNot Nothing Then
                        regKey.DeleteSubKeyTree(DRALEZA_CONNECT, True)
                    End If
                End Using
            End Using
        Catch x86Exception As Exception
        End Try

        Try
            Using baseKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
                Using regKey As Microsoft.Win32.RegistryKey = baseKey.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\", True)
                    If regKey IsNot Nothing Then
                        regKey.DeleteSubKeyTree(DRALEZA_CONNECT, True)
                    End If
                End Using
            End Using
        Catch x64Exception As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes LoadBehavior 0 in the process's default HKCU view only, unlike EnableLoadBehavior,
    ''' which writes both views; the key is created if missing so the disabled entry exists either
    ''' way.
    ''' </summary>
    Public Sub DisableLoadBehavior()
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\" & DRALEZA_CONNECT, True)
            If (regKey Is Nothing) Then
                regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\PowerPoint\Addins\" & DRALEZA_CONNECT)
            End If
            If regKey IsNot Nothing Then
                regKey.SetValue("Description", "DraleZa")
                regKey.SetValue("FriendlyName", "DraleZa")
                regKey.SetValue("LoadBehavior", 0)
                regKey.Close()
            End If
        Catch exception As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Turns off older add-in entries under HKCU that are enabled with LoadBehavior 3, returning
    ''' the key paths it changed so RestorePreviousAddins can re-enable exactly those. Entries that
    ''' are absent or hold any other value are left alone and not listed.
    ''' </summary>
    Public Function DisablePreviousAddins() As List(Of String)
        Dim addinList As New List(Of String)()

        Try
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\DraleZa.Connect", True)
            If (regKey IsNot Nothing) Then
                ' The comparison is late-bound: a DWORD 3 and a string "3" both compare equal to
                ' "3", while a missing value (Nothing) does not.
                If (regKey.GetValue("LoadBehavior") = "3") Then
                    addinList.Add("Software\Microsoft\Office\PowerPoint\Addins\DraleZa.Connect")
                    regKey.SetValue("LoadBehavior", 0)
                End If
                regKey.Close()
            End If
        Catch Exception As Exception
        End Try

        Try
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\_DraleZa.Connect", True)
            If (regKey IsNot Nothing) Then
                If (regKey.GetValue("LoadBehavior") = "3") Then
                    addinList.Add("Software\Microsoft\Office\PowerPoint\Addins\_DraleZa.Connect")
                    regKey.SetValue("LoadBehavior", 0)
                End If
                regKey.Close()
            End If
        Catch Exception As Exception
        End Try

        Try
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\_DraleZa5.Connect", True)
            If (regKey IsNot Nothing) Then
                If (regKey.GetValue("LoadBehavior") = "3") Then
                    addinList.Add("Software\Microsoft\Office\PowerPoint\Addins\_DraleZa5.Connect")
                    regKey.SetValue("LoadBehavior", 0)
                End If
                regKey.Close()
            End If
        Catch Exception As Exception
        End Try

        Return addinList
    End Function

    ''' <summary>
    ''' Sets LoadBehavior back to 3 for each path that DisablePreviousAddins returned; unlike that
    ''' function it has no Try, so a registry error reaches the caller. An empty list does nothing.
    ''' </summary>
    Public Sub RestorePreviousAddins(ByRef addinList As List(Of String))
        For Count = 0 To addinList.Count - 1
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(addinList.Item(Count), True)
            If (regKey IsNot Nothing) Then
                regKey.SetValue("LoadBehavior", 3)
                regKey.Close()
            End If
        Next Count
    End Sub

    ''' <summary>
    ''' Builds a one-element settings document and saves it as .settings in sRepositoryPath,
    ''' creating the folder first because Save needs it to exist. The file holds a ttsettings root
    ''' with AddInAlwaysLoaded, datatype Boolean and text True, and Save replaces any existing file.
    ''' </summary>
    Public Sub AddAlwaysLoadedSetting()
        Try
            Dim xmlDoc As New XmlDocument
            Dim settingEle As XmlElement = xmlDoc.CreateElement("ttsettings")
            xmlDoc.AppendChild(settingEle)

            Dim alwaysLoadEle As XmlNode = xmlDoc.CreateElement("AddInAlwaysLoaded")
            alwaysLoadEle.InnerText = "True"

            Dim typeAttr As XmlAttribute = xmlDoc.CreateAttribute("datatype")
            typeAttr.Value = "Boolean"

            alwaysLoadEle.Attributes.Append(typeAttr)
            settingEle.AppendChild(alwaysLoadEle)

            If Not Directory.Exists(sRepositoryPath) Then
                Directory.CreateDirectory(sRepositoryPath)
            End If
            xmlDoc.Save(sRepositoryPath & "\.settings")
        Catch exception As Exception
        End Try
    End Sub

    ''' <summary>
    ''' True only when GetBinaryType reports SCS_64BIT_BINARY for the PowerPoint executable; a
    ''' missing path, any other type or an exception yields False. Each read re-runs GetPPTPath,
    ''' passing the previously found path as its fallback and updating powerPointLaunchPath.
    ''' </summary>
    Public ReadOnly Property isPPTx64() As Boolean
        Get
            Dim binaryType As IntPtr
            Try
                GetBinaryType(GetPPTPath(powerPointLaunchPath), binaryType)
                If binaryType = SCS_64BIT_BINARY Then
                    Return True
                End If
            Catch exception As Exception
            End Try

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Runs the full GetPPTPath lookup, so it also updates powerPointLaunchPath; lastPath only
    ''' counts when no registry key exists, and even then it must name an existing file or the
    ''' Program Files default is tried.
    ''' </summary>
    Public ReadOnly Property IsPPTInstalled(ByVal lastPath As String) As Boolean
        Get
            Dim pptPath As String = GetPPTPath(lastPath)
            Return (Not String.IsNullOrEmpty(pptPath))
        End Get
    End Property

    ''' <summary>
    ''' Returns the executable path of the first running POWERPNT process, or Nothing when none runs
    ''' or its module cannot be read; the loop body returns on its first pass.
    ''' </summary>
    Public Function FindPowerPointProcessPath() As String
        Dim proArray() As Process = Process.GetProcessesByName("POWERPNT")
        While (proArray IsNot Nothing AndAlso proArray.Length > 0)
            Try
                Return proArray(0).MainModule.FileName
            Catch ex As Exception
                Return Nothing
            End Try
        End While
        Return Nothing
    End Function

    ''' <summary>
    ''' Prefers the registry lookup, but a result that is empty or not an existing file is replaced
    ''' by the Program Files Office16 location, or by Nothing when that file is missing too. The
    ''' result is also stored in powerPointLaunchPath.
    ''' </summary>
    Public Function GetPPTPath(lastPath As String) As String
        powerPointLaunchPath = GetPPTPathFromRegistery(lastPath)
        If String.IsNullOrEmpty(powerPointLaunchPath) OrElse Not File.Exists(powerPointLaunchPath) Then
            'Might be launched in the 64 bit environment.
            Dim defaultPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Microsoft Office\root\Office16\POWERPNT.exe"
            If File.Exists(defaultPath) Then
                powerPointLaunchPath = defaultPath
            Else
                powerPointLaunchPath = Nothing
            End If
        End If
        Return powerPointLaunchPath
    End Function

    ''' <summary>
    ''' Tries App Paths entries in HKLM and then HKCU, across the default, Wow6432Node and 64-bit
    ''' views, then the shell New command. It returns from the first key that exists, even when that
    ''' yields "" because neither value is set. lastPath comes back only when no key is found at
    ''' all.
    ''' </summary>
    Public Function GetPPTPathFromRegistery(ByVal lastPath As String) As String
        Dim registryKey As Microsoft.Win32.RegistryKey
        Dim powerPointPath As String = ""

        '32-bit HKLM
        Try
            ' Registry.LocalMachine uses the process's own view, so in a 32-bit process on 64-bit
            ' Windows this read is redirected to the Wow6432Node branch.
            registryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\powerpnt.exe\", False)
            If (registryKey IsNot Nothing) Then
                If (registryKey.GetValue("Path") IsNot Nothing) Then
                    ' Path is concatenated directly, so it must end with a backslash; for example,
                    ' C:\Office\ gives C:\Office\POWERPNT.EXE. When Path is absent, the default
                    ' value, which holds the full executable path, is used instead.
                    powerPointPath = registryKey.GetValue("Path") & "POWERPNT.EXE"
                ElseIf (registryKey.GetValue(Nothing) IsNot Nothing) Then
                    powerPointPath = registryKey.GetValue(Nothing)
                End If
                registryKey.Close()
                Return powerPointPath
            End If
        Catch Exception As Exception
        End Try

        'Wow6432 on 64-bit Windows
        Try
            registryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\App Paths\powerpnt.exe\", False)
            If (registryKey IsNot Nothing) Then
                If (registryKey.GetValue("Path") IsNot Nothing) Then
                    powerPointPath = registryKey.GetValue("Path") & "POWERPNT.EXE"
                ElseIf (registryKey.GetValue(Nothing) IsNot Nothing) Then
                    powerPointPath = registryKey.GetValue(Nothing)
                End If
                registryKey.Close()
                Return powerPointPath
            End If
        Catch Exception As Exception
        End Try

        'x64 HKLM, optional for 64-bit Windows
        Try
            ' OpenBaseKey with Registry64 reads the 64-bit view even from a 32-bit process.
            registryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64).OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\powerpnt.exe\", False)
            If (registryKey IsNot Nothing) Then
                If (registryKey.GetValue("Path") IsNot Nothing) Then
                    powerPointPath = registryKey.GetValue("Path") & "POWERPNT.EXE"
                ElseIf (registryKey.GetValue(Nothing) IsNot Nothing) Then
                    powerPointPath = registryKey.GetValue(Nothing)
                End If
                registryKey.Close()
                Return powerPointPath
            End If
        Catch Exception As Exception
        End Try

        '32-bit HKCU
        Try
            registryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\powerpnt.exe\", False)
            If (registryKey IsNot Nothing) Then
                If (registryKey.GetValue("Path") IsNot Nothing) Then
                    powerPointPath = registryKey.GetValue("Path") & "POWERPNT.EXE"
                ElseIf (registryKey.GetValue(Nothing) IsNot Nothing) Then
                    powerPointPath = registryKey.GetValue(Nothing)
                End If
                registryKey.Close()
                Return powerPointPath
            End If
        Catch Exception As Exception
        End Try

        'Wow6432 on 64-bit Windows
        Try
            registryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\App Paths\powerpnt.exe\", False)
            If (registryKey IsNot Nothing) Then
                If (registryKey.GetValue("Path") IsNot Nothing) Then
                    powerPointPath = registryKey.GetValue("Path") & "POWERPNT.EXE"
                ElseIf (registryKey.GetValue(Nothing) IsNot Nothing) Then
                    powerPointPath = registryKey.GetValue(Nothing)
                End If
                registryKey.Close()
                Return powerPointPath
            End If
        Catch Exception As Exception
        End Try

        'x64 HKCU, optional for 64-bit Windows
        Try
            registryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.CurrentUser, Microsoft.Win32.RegistryView.Registry64).OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\powerpnt.exe\", False)
            If (registryKey IsNot Nothing) Then
                If (registryKey.GetValue("Path") IsNot Nothing) Then
                    powerPointPath = registryKey.GetValue("Path") & "POWERPNT.EXE"
                ElseIf (registryKey.GetValue(Nothing) IsNot Nothing) Then
                    powerPointPath = registryKey.GetValue(Nothing)
                End If
                registryKey.Close()
                Return powerPointPath
            End If
        Catch Exception As Exception
        End Try

        ' A command such as "C:\Office\POWERPNT.EXE" /n "%1" loses the /n "%1" suffix and then its
        ' quotes, leaving C:\Office\POWERPNT.EXE; other argument forms survive these replacements.
        Try
            ' Some locations seem to be missing the "New" key value, just use the command direct from the shell
            registryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\Applications\POWERPNT.EXE\shell\New\command\", False)
            If (registryKey IsNot Nothing) Then
                If (registryKey.GetValue(Nothing) IsNot Nothing) Then
                    powerPointPath = registryKey.GetValue(Nothing)
                    powerPointPath = powerPointPath.Replace(" /n ""%1""", "")
                    powerPointPath = powerPointPath.Replace("""", "")
                End If
                registryKey.Close()
                Return powerPointPath
            End If
        Catch Exception As Exception
        End Try

        ' Reached only when none of the keys exist or every read threw.
        Return lastPath
    End Function
End Module
