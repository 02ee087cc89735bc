Imports Microsoft.Win32

''' <summary>The registrar program's three commands, run as the installer runs them, against Mono's registry.</summary>
Public Class RegistrarTests

    ''' <summary>
    ''' Registration is checked at this same subkey in both the current-user and all-users hives.
    ''' </summary>
    Private Const AddinKey As String = "Software\Microsoft\Office\PowerPoint\Addins\_DraleZa6.Connect"

    Private Shared Sub RunRegistrar(ParamArray args As String())
        Dim exe = Path.Combine(Path.GetDirectoryName(GetType(RegistrarTests).Assembly.Location), "RegCom.exe")
        ' The tool runs under mono from next to the test assembly. Arguments are joined with
        ' spaces and are not quoted.
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args)) With {.UseShellExecute = False, .RedirectStandardError = True}
        Using p = Process.Start(psi)
            Assert.True(p.WaitForExit(60000))
            ' A non-zero exit code fails the test and shows the tool's error output.
            Assert.True(p.ExitCode = 0, p.StandardError.ReadToEnd())
        End Using
    End Sub

    Private Shared Function LoadBehavior(hive As RegistryHive) As Object
        ' Reads the 64-bit view. A missing key gives Nothing, which is how a cleared registration
        ' reads.
        Using key = RegistryKey.OpenBaseKey(hive, RegistryView.Registry64).OpenSubKey(AddinKey)
            Return If(key Is Nothing, Nothing, key.GetValue("LoadBehavior"))
        End Using
    End Function

    <Fact>
    Public Sub RegisterThenClearForCurrentUser()
        RunRegistrar()
        ' Registering for the current user writes LoadBehavior as 3 and also creates the add-in's
        ' class key.
        Assert.Equal(3, CInt(LoadBehavior(RegistryHive.CurrentUser)))
        Using key = Registry.CurrentUser.OpenSubKey("Software\Classes\_DraleZa6.Connect")
            Assert.NotNull(key)
        End Using
        ' "-clear" removes the registration, so LoadBehavior can no longer be read.
        RunRegistrar("-clear")
        Assert.Null(LoadBehavior(RegistryHive.CurrentUser))
    End Sub

    <Fact>
    Public Sub RegisterThenClearForAllUsers()
        RunRegistrar("-allusers")
        Assert.Equal(3, CInt(LoadBehavior(RegistryHive.LocalMachine)))
        RunRegistrar("-clear", "-allusers")
        Assert.Null(LoadBehavior(RegistryHive.LocalMachine))
    End Sub

    ''' <summary>The registry library's clean-up of Office's disabled-items list, called directly (no command runs it).</summary>
    <Fact>
    Public Sub ClearDisabledStateRemovesTheAddinsDisabledItemsEntry()
        Const Items As String = "Software\Microsoft\Office\16.0\PowerPoint\Resiliency\DisabledItems"
        ' The value is 12 zero bytes followed by the UTF-16 text of a path and a name, each ending
        ' with a null character.
        Dim entry = New Byte(11) {}.Concat(Text.Encoding.Unicode.GetBytes("C:\DraleZa\DraleZaShim_x64.dll" & ChrW(0) & "DraleZa" & ChrW(0))).ToArray()
        Registry.SetValue("HKEY_CURRENT_USER\" & Items, "1A2B3C", entry, RegistryValueKind.Binary)
        ' After the call, the test expects the "1A2B3C" value to be gone from DisabledItems.
        VallaNor.RegisterAddIn.ClearDisabledState()
        Using key = Registry.CurrentUser.OpenSubKey(Items)
            Assert.Null(key.GetValue("1A2B3C"))
        End Using
    End Sub

End Class
