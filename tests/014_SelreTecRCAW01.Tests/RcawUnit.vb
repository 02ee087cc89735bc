' Shared by the tests that read an RCAW unit's stored polls through the FTDI stand-in (linked into 001's and 013's tests).
Imports FTDI

''' <summary>The replies of an RCAW unit (serial AW0042, version 215, channel 41) as the stand-in device gives them.</summary>
Public Module RcawUnit
    Public Function Bytes(ByVal ParamArray b() As Integer) As Byte()
        Return b.Select(Function(x) CByte(x)).ToArray()
    End Function

    ''' <summary>A reply frame of the given length: STX, the parts at their offsets, ETX last.</summary>
    Private Function Frame(ByVal length As Integer, ByVal ParamArray parts() As Object) As Byte()
        Dim f(length - 1) As Byte
        f(0) = 2
        For i As Integer = 0 To parts.Length - 1 Step 2
            Dim b = If(TypeOf parts(i + 1) Is String, Text.Encoding.ASCII.GetBytes(CStr(parts(i + 1))), CType(parts(i + 1), Byte()))
            Array.Copy(b, 0, f, CInt(parts(i)), b.Length)
        Next
        f(length - 1) = 3
        Return f
    End Function

    ''' <summary>The unit's answers to connecting (serial, version, channel) and to the count of its stored polls.</summary>
    Public Sub Introduce(ByVal unit As FTDevice, ByVal polls As Integer)
        unit.Reply(Bytes(2, &H78, &H31, &H21, 3), Frame(26, 1, "w", 10, "AW0042".PadRight(15)))
        unit.Reply(Bytes(2, &H76, &H30, 3), Frame(7, 1, "v", 3, "215"))
        unit.Reply(Bytes(2, &H78, &H31, &H27, 3), Frame(26, 1, "w", 10, "41".PadRight(15)))
        unit.Reply(Bytes(2, &H51, &H31, 3), Frame(7, 1, "Q", 3, polls.ToString("000")))
    End Sub

    ''' <summary>
    ''' Stored poll n as the unit sends it: intro, two 16-byte data packets, closer with the checksum. raw is the session
    ''' number, the ten answers' vote counts and then the voters' 3-byte serials, answer by answer.
    ''' </summary>
    Public Sub StorePoll(ByVal unit As FTDevice, ByVal n As Integer, ByVal raw As Byte())
        raw = raw.Concat(New Byte(31 - raw.Length) {}).ToArray()
        Dim sum = CByte(raw.Sum(Function(x) CInt(x)) Mod 256)
        unit.Reply(Bytes(2, &H52, &H31).Concat(Text.Encoding.ASCII.GetBytes(n.ToString("000"))).Concat({CByte(3)}).ToArray(),
                   Frame(24, 3, "AW0042", 9, Bytes(0, 0), 11, "0020"),
                   Frame(28, 3, "AW0042", 9, Bytes(0, 1), 11, raw.Take(16).ToArray()),
                   Frame(28, 3, "AW0042", 9, Bytes(0, 2), 11, raw.Skip(16).ToArray()),
                   Frame(24, 3, "AW0042", 9, Bytes(&HFF, &HFF), 14, Bytes(sum)))
    End Sub
End Module
