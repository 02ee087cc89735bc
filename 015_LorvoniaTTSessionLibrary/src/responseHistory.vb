''' <summary>
''' Keeps the recent responses from one device: ResponseEntry pairs a response string with its
''' timestamp, and ResponseHistory holds at most ten entries in arrival order, oldest first. Entries
''' are added only through the Friend AddResponseEntry, which drops quick repeats and trims the
''' oldest.
''' </summary>
Public Class ResponseEntry
    Friend _response As String
    Friend _time As DateTime

    Public ReadOnly Property Response As String
        Get
            Return _response
        End Get
    End Property

    Public ReadOnly Property TimeStamp As DateTime
        Get
            Return _time
        End Get
    End Property

    Friend Sub New(ByVal response As String, ByVal timeStamp As DateTime)
        _response = response
        _time = timeStamp
    End Sub
End Class

Public Class ResponseHistory
    Friend _deviceID As String = String.Empty
    Friend _responseHistory As List(Of ResponseEntry) = New List(Of ResponseEntry)
    Friend Sub AddResponseEntry(ByVal response As String, ByVal timeStamp As DateTime)
        If _responseHistory Is Nothing Then _responseHistory = New List(Of ResponseEntry)

        ' Only the newest entry is compared. With "B" at 0 ms, a new "B" at 6 ms is dropped and
        ' one at 15 ms is kept; a timestamp earlier than the last gives a negative gap and is also
        ' dropped.
        If _responseHistory.Count > 0 Then
            'check for duplicate responses.
            With _responseHistory(_responseHistory.Count - 1)
                If ._response = response Then
                    'throw away responses that are too close together = discard if less than ten milliseconds apart.
                    If (timeStamp - ._time).TotalMilliseconds < 10 Then
                        Return
                    End If
                End If
            End With
        End If
        _responseHistory.Add(New ResponseEntry(response, timeStamp))
        'ensure only the last ten are kept.
        While _responseHistory.Count > 10
            _responseHistory.RemoveAt(0)
        End While
    End Sub

    ''' <summary>
    ''' Throws on an empty history, because the index becomes -1 before the first add.
    ''' </summary>
    Public ReadOnly Property Last As ResponseEntry
        Get
            Return _responseHistory(_responseHistory.Count - 1)
        End Get
    End Property

    Public ReadOnly Property ar As IEnumerable(Of ResponseEntry)
        Get
            Return _responseHistory
        End Get
    End Property

    Public ReadOnly Property DeviceID As String
        Get
            Return _deviceID
        End Get
    End Property

    Public Sub New(ByVal sDeviceID As String)
        _deviceID = sDeviceID
    End Sub
End Class
