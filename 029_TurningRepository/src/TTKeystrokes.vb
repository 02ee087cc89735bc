' Shortcut keys: parsing "Ctrl+Shift+Alt+Key" strings and raising a shortcut when its keys are pressed.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Partial Public Module Repository

    ''' <summary>
    ''' The shortcuts in use. Key presses reach it from a form's KeyDown (HandleKeyDown), as a key string
    ''' from another process (ProcessKey), or, on Windows, from a keyboard hook on the thread that adds
    ''' the first shortcut (so keys pressed in another program's windows, such as a slide show, are seen).
    ''' </summary>
    Public Class TTKeystrokes
        Public Shared ReadOnly Property Keystrokes As New TTKeystrokes
        ''' <summary>Shortcut events are raised on this object's thread when set.</summary>
        Public Shared Property SyncObject As ISynchronizeInvoke

        Private ReadOnly _shortcuts As New List(Of TPKeyShortCuts)
        Private _hook As IntPtr = IntPtr.Zero
        Private _hookProc As HookProc

        Private Delegate Function HookProc(ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        Private Declare Auto Function SetWindowsHookEx Lib "user32.dll" (ByVal idHook As Integer, ByVal lpfn As HookProc, ByVal hMod As IntPtr, ByVal dwThreadId As Integer) As IntPtr
        Private Declare Auto Function UnhookWindowsHookEx Lib "user32.dll" (ByVal hhk As IntPtr) As Boolean
        Private Declare Auto Function CallNextHookEx Lib "user32.dll" (ByVal hhk As IntPtr, ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        Private Declare Function GetCurrentThreadId Lib "kernel32.dll" () As Integer
        Private Declare Function GetFocus Lib "user32.dll" () As IntPtr
        Private Const WH_KEYBOARD As Integer = 2

        Public Sub AddShortCut(ByVal oShortcut As TPKeyShortCuts)
            oShortcut.Owner = Me
            _shortcuts.Add(oShortcut)
            HookKeyboard()
        End Sub

        Friend Sub RemoveShortCut(ByVal oShortcut As TPKeyShortCuts)
            _shortcuts.Remove(oShortcut)
        End Sub

        Public Sub Clear()
            _shortcuts.Clear()
        End Sub

        ''' <summary>Raises every shortcut matching the key and modifiers; True when one matched.</summary>
        Public Function Press(ByVal eKey As Keys, ByVal bCtrl As Boolean, ByVal bAlt As Boolean, ByVal bShift As Boolean) As Boolean
            Dim pressed As New TPKeyShortCuts(eKey, bCtrl, bAlt, bShift)
            Dim matches = _shortcuts.Where(Function(s) s.SameShortcutAs(pressed)).ToList
            For Each oShortcut In matches
                If SyncObject IsNot Nothing AndAlso SyncObject.InvokeRequired Then
                    SyncObject.BeginInvoke(New Action(AddressOf oShortcut.RaisePressed), Nothing)
                Else
                    oShortcut.RaisePressed()
                End If
            Next
            Return matches.Count > 0
        End Function

        Public Sub HandleKeyDown(ByVal e As KeyEventArgs)
            If Press(e.KeyCode, e.Control, e.Alt, e.Shift) Then e.Handled = True
        End Sub

        ''' <summary>A key string such as "Ctrl+Alt+T", as another process sends it.</summary>
        Public Sub ProcessKey(ByVal sKey As String)
            Dim oKey As New TPKeyShortCuts(sKey)
            Press(oKey.Key, oKey.CTRL, oKey.ALT, oKey.SHIFT)
        End Sub

        Private Sub HookKeyboard()
            If _hook <> IntPtr.Zero OrElse Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return
            _hookProc = AddressOf KeyboardProc
            _hook = SetWindowsHookEx(WH_KEYBOARD, _hookProc, IntPtr.Zero, GetCurrentThreadId())
        End Sub

        Public Sub UnhookKeyboard()
            If _hook = IntPtr.Zero Then Return
            UnhookWindowsHookEx(_hook)
            _hook = IntPtr.Zero
        End Sub

        Private Function KeyboardProc(ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
            ' Bit 31 of lParam is clear for a key going down. Keys typed into this program's own forms
            ' are left to those forms (HandleKeyDown), so a shortcut is not raised twice.
            If nCode >= 0 AndAlso (lParam.ToInt64 And &H80000000L) = 0 AndAlso Control.FromHandle(GetFocus()) Is Nothing Then
                Dim modifiers As Keys = Control.ModifierKeys
                Press(CType(wParam.ToInt32, Keys), (modifiers And Keys.Control) <> 0, (modifiers And Keys.Alt) <> 0, (modifiers And Keys.Shift) <> 0)
            End If
            Return CallNextHookEx(_hook, nCode, wParam, lParam)
        End Function

        ''' <summary>One shortcut: a key with Ctrl, Alt and Shift states.</summary>
        Public Class TPKeyShortCuts
            Public Event ShortCutPressed(ByVal Sender As TPKeyShortCuts)
            Friend Owner As TTKeystrokes

            Public ReadOnly Property Key As Keys
            Public ReadOnly Property CTRL As Boolean
            Public ReadOnly Property ALT As Boolean
            Public ReadOnly Property SHIFT As Boolean

            Public Sub New(ByVal eKey As Keys, ByVal bCtrl As Boolean, ByVal bAlt As Boolean, ByVal bShift As Boolean)
                Key = eKey
                CTRL = bCtrl
                ALT = bAlt
                SHIFT = bShift
            End Sub

            ''' <summary>From a string such as "Ctrl+Shift+F5", "ALT+L", "N" or "0" (case does not matter).</summary>
            Public Sub New(ByVal sShortcut As String)
                Dim parts As String() = If(sShortcut, "").Split("+"c)
                For Each sPart In parts.Take(parts.Length - 1)
                    Select Case sPart.Trim.ToUpperInvariant
                        Case "CTRL", "CONTROL"
                            CTRL = True
                        Case "ALT"
                            ALT = True
                        Case "SHIFT"
                            SHIFT = True
                    End Select
                Next
                Dim sKey As String = parts(parts.Length - 1).Trim
                If sKey.Length = 1 AndAlso Char.IsDigit(sKey(0)) Then
                    Key = Keys.D0 + (AscW(sKey(0)) - AscW("0"c))
                Else
                    Dim eKey As Keys
                    If [Enum].TryParse(sKey, True, eKey) Then Key = eKey
                End If
            End Sub

            ''' <summary>"Ctrl+Shift+Alt+Key", the form the settings store; digits are written bare.</summary>
            Public ReadOnly Property KeyString As String
                Get
                    Dim sKey As String = If(Key >= Keys.D0 AndAlso Key <= Keys.D9, CStr(Key - Keys.D0), Key.ToString)
                    Return If(CTRL, "Ctrl+", "") & If(SHIFT, "Shift+", "") & If(ALT, "Alt+", "") & sKey
                End Get
            End Property

            ''' <summary>Same key (a keypad digit counts as the digit) and same modifiers.</summary>
            Public Function SameShortcutAs(ByVal other As TPKeyShortCuts) As Boolean
                If other Is Nothing Then Return False
                Return Normal(Key) = Normal(other.Key) AndAlso CTRL = other.CTRL AndAlso ALT = other.ALT AndAlso SHIFT = other.SHIFT
            End Function

            Private Shared Function Normal(ByVal eKey As Keys) As Keys
                If eKey >= Keys.NumPad0 AndAlso eKey <= Keys.NumPad9 Then Return Keys.D0 + (eKey - Keys.NumPad0)
                Return eKey
            End Function

            Friend Sub RaisePressed()
                RaiseEvent ShortCutPressed(Me)
            End Sub

            ''' <summary>Stops this shortcut from being raised.</summary>
            Public Sub Remove()
                If Owner IsNot Nothing Then Owner.RemoveShortCut(Me)
            End Sub

            Public Overrides Function ToString() As String
                Return KeyString
            End Function
        End Class
    End Class

End Module
