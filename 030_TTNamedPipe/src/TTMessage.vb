''' <summary>One message on the pipe: its kind, a reply ID and named text values.</summary>
Public Class TTMessage
    Implements ICloneable

    Private ReadOnly _values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New(ByVal iKind As Integer, ByVal iID As Integer)
        Kind = iKind
        ID = iID
    End Sub

    ''' <summary>The ClientMessages or ServerMessages value.</summary>
    Friend Property Kind As Integer

    ''' <summary>Nonzero when the sender waits for a reply carrying the same ID.</summary>
    Public Property ID As Integer

    ''' <summary>Keys ignore case, so "Seconds" reads back as "SECONDS"; a missing key reads as "".</summary>
    Public Property Value(ByVal sKey As String) As String
        Get
            Dim s As String = Nothing
            If _values.TryGetValue(sKey, s) Then Return s
            Return ""
        End Get
        Set(ByVal value As String)
            _values(sKey) = If(value, "")
        End Set
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim oCopy As New TTMessage(Kind, ID)
        For Each kv In _values
            oCopy._values.Add(kv.Key, kv.Value)
        Next
        Return oCopy
    End Function

    ''' <summary>Writes the whole message at once, so messages sent from several threads do not interleave.</summary>
    Friend Sub Write(ByVal oPipe As PipeStream)
        Dim oBuffer As New MemoryStream
        Dim w As New BinaryWriter(oBuffer)
        w.Write(Kind)
        w.Write(ID)
        w.Write(_values.Count)
        For Each kv In _values
            w.Write(kv.Key)
            w.Write(kv.Value)
        Next
        SyncLock oPipe
            oPipe.Write(oBuffer.GetBuffer(), 0, CInt(oBuffer.Length))
            oPipe.Flush()
        End SyncLock
    End Sub

    ''' <summary>Blocks until a whole message has arrived; throws once the other end has gone.</summary>
    Friend Shared Function Read(ByVal r As BinaryReader) As TTMessage
        Dim oMsg As New TTMessage(r.ReadInt32(), r.ReadInt32())
        For i As Integer = 1 To r.ReadInt32()
            Dim sKey As String = r.ReadString()
            oMsg._values(sKey) = r.ReadString()
        Next
        Return oMsg
    End Function
End Class
